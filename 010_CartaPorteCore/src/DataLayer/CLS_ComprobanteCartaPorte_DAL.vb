' Reads and updates carta porte comprobante records stored in monthly books named "CP_Cfds"
' followed by a four-digit year and a two-digit month, and in a base book named just "CP_Cfds". A
' book name is resolved through dbCONF_BLOQ and dbMAESTRA, either directly or through CLS_MAESTRA
' and CLS_Conf_Bloq, to the header table that holds its rows. Each lookup then builds dynamic SQL
' against those tables. Each single-record lookup turns the first returned row into a
' CLS_ComprobanteInfo through GetComprobante(DataRow), so the selected columns and that mapper
' must stay in step. Inserts and full updates go to CLS_ComprobanteDAO with a book name derived
' from a date, while status changes go through UpdateinBook with a list of field values.
Imports System.Text
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace DataLayer
    Partial Public Class CLS_ComprobanteCartaPorte_DAL
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Base book name and prefix of every monthly book name. For example, March 2024 gives
        ''' "CP_Cfds202403". The lookups below find books with LIKE 'CP_Cfds%' or by comparing these
        ''' names as strings, so the prefix and the yyyyMM suffix format must not change.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "CP_Cfds"

        ''' <summary>
        ''' Holds a transaction for callers. Insert and Update here use the transaction passed as
        ''' their own parameter, not this property.
        ''' </summary>
        Private _Transaction As CLS_SqlCommandWithTransaction
        Public Property Transaction As CLS_SqlCommandWithTransaction
            Get
                Return _Transaction
            End Get
            Set(value As CLS_SqlCommandWithTransaction)
                _Transaction = value
            End Set
        End Property
        ''' <summary>
        ''' Shared, so every instance of the class reads and writes the same flag.
        ''' </summary>
        Private Shared m_CanceloDocumento As Boolean
        ''' <summary>
        ''' Exposes the shared Boolean as text. The getter returns CStr of the flag, which is "True"
        ''' or "False". The setter accepts anything CBool can convert, such as "True", "False" or a
        ''' numeric string, and throws InvalidCastException on other text.
        ''' </summary>
        Public Property CanceloDocumento As String
            Get
                Return CStr(m_CanceloDocumento)
            End Get
            Set(value As String)
                m_CanceloDocumento = CBool(value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the emitted comprobantes for one month by running a single dynamic T-SQL batch
        ''' over the header tables of the base book and that month's book. It returns Nothing when
        ''' neither book exists or when no table has a row with an OperationBookId.
        ''' </summary>
        Public Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As DataTable
            Try

                Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TablaClientes As String = oMaestra.GetHeaderTableName("eClient")
                Dim TablaSucursales As String = oMaestra.GetHeaderTableName("eFact_UserSucursal")
                Dim FiltroSerieUsuario As String = String.Empty
                Dim TablaSerieUsuarios As String = oMaestra.GetHeaderTableName("eFact_UserSerie")
                ' The series filter applies only when the user-series table is configured and
                ' holds at least one assignment. Otherwise FiltroSerieUsuario stays empty and no
                ' series restriction is added.
                If Not String.IsNullOrEmpty(TablaSerieUsuarios) Then
                    If New CLS_UserSerieBAL().GetUserSerie("0=0").Count > 0 Then
                        ' The login is quoted twice because this text ends up inside the @sql
                        ' string literal that exec runs later. For example, the login O'Neil is
                        ' written into the batch as O''''Neil. That becomes O''Neil inside @sql,
                        ' and exec compares it as O'Neil.
                        FiltroSerieUsuario = $" and tbl.FolioSeries in (select us.serie from {TablaSerieUsuarios} us where us.asignadoausuario=''{If(LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, "").Replace("'", "''''")}'')"
                    End If
                End If

                Dim Consulta As String
                ' "0#" pads to at least two digits. Anio 2024 and Mes 3 give "CP_Cfds202403".
                Dim sBook As String = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
                ' Selects both the base book and the requested month's book, so DTBooks has zero,
                ' one or two rows.
                Dim sFiltro As String = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, sBook)
                Consulta = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", sFiltro)
                Dim DTBooks As DataTable = ExecuteDatatable(Consulta, Nothing, Nothing)
                Consulta = String.Empty

                Dim TableName As String

                Dim BooksCount As Integer = DTBooks.Rows.Count
                Dim Contador As Integer = 1

                Dim TableBusquedaMaestra As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
                Dim ConsultaRangosFechas As String = String.Empty
                Dim ConsultaDatosFechas As String = String.Empty
                ' Builds two union queries over the books' header tables. ConsultaRangosFechas
                ' lists each distinct non-null OperationBookId and feeds the cursor.
                ' ConsultaDatosFechas only probes whether any such row exists; from the second
                ' table on, it is the range query so far plus a top 1 from the new table.
                For Each row As DataRow In DTBooks.Rows
                    TableName = oMaestra.GetHeaderTableName(CType(row.Item("cve_bloq"), Integer))
                    If String.IsNullOrEmpty(ConsultaRangosFechas) Then
                        ConsultaRangosFechas = $" select OperationBookId from {TableName} where operationbookid is not null group by OperationBookId "
                        ConsultaDatosFechas = $" select top 1 OperationBookId from {TableName} where operationbookid is not null"
                    Else
                        ConsultaDatosFechas = $" {ConsultaRangosFechas} union select top 1 OperationBookId from {TableName} where operationbookid is not null "
                        ConsultaRangosFechas = $" {ConsultaRangosFechas} union select OperationBookId from {TableName} where operationbookid is not null group by OperationBookId "
                    End If
                Next

                ' No books were found, so there is nothing to query.
                If String.IsNullOrEmpty(ConsultaDatosFechas) Then Return Nothing
                Dim dtFechas As DataTable = SqlHelper.ExecuteDatatable(ConsultaDatosFechas, Me.ConnectionString)
                If (dtFechas Is Nothing OrElse dtFechas.Rows.Count <= 0) Then
                    Return Nothing
                End If

                ' The batch opens a local cursor over the distinct OperationBookIds and reads each
                ' one's header table name from dbMAESTRA into @tabla. The select text for each
                ' book table is then appended to @sql below, and the batch ends by running @sql
                ' with exec.
                Consulta = "declare @OperationBookId int " _
                & " declare @sql as nvarchar(max) " _
                & " Set @sql = '' " _
                & " declare @campos as varchar(max) " _
                & " declare @camposS as varchar(max) " _
                & " declare @tabla as nvarchar(50)  " _
                & "" _
                & "" _
                & "  " _
                & "declare #Cursor cursor local " _
                & " for " & ConsultaRangosFechas _
                & " open #Cursor " _
                & " fetch #Cursor " _
                & " into @OperationBookId " _
                & " while @@fetch_status=0 " _
                & " begin " _
                & " " & vbTab _
                & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " _
                & "              " _
                & " fetch #Cursor " _
                & " into @OperationBookId " _
                & " End " _
                & "close #Cursor " _
                & " deallocate #Cursor "

                'recorre las tablas de los bloques asociados al bloque solicitado, obtiene los campos según el tipo de comprobantes que requiere el usuario en session
                Dim Condicion As String = ""
                ' Walks the same books a second time and appends one select per header table to
                ' @sql. Doubled quotes such as '''' are needed because each select is written
                ' inside a T-SQL string literal.
                For Each row As DataRow In DTBooks.Rows
                    TableName = oMaestra.GetHeaderTableName(CType(row.Item("cve_bloq"), Integer))

                    ' A book whose header table name equals the table of the base prefix book,
                    ' compared case-insensitively, adds nothing to @sql.
                    If String.Compare(TableName, TableBusquedaMaestra, True) <> 0 Then
                        If TableName = TableBusquedaMaestra Then
                            Consulta &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,
                                             --,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado 
                                             from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", TableName, Condicion, FiltroSerieUsuario)

                            Contador += 1
                        Else
                            ' Left-joins the client table on RFC. When IDCliente is null or 0, it
                            ' picks the client with that RFC and the highest cvectacontable;
                            ' otherwise it requires num_doc to equal IDCliente. Grouping by every
                            ' selected column collapses duplicate rows the join might produce. The
                            ' empty third format argument is not referenced; {3} receives the
                            ' user-series filter.
                            Consulta &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik  from {0} tbl  left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             
                                             
                                               where (tbl.num_doc>0) {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik'", TableName, TablaClientes, "", FiltroSerieUsuario)
                            Contador += 1
                        End If
                    End If
                Next
                Consulta &= " set @sql = @sql  "
                Consulta &= " exec(@sql)"
                ' The selected columns here are a list, not the GetComprobanteFieldList set, so
                ' these rows are not meant for GetComprobante(DataRow).
                Return ExecuteDatatable(Consulta, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up one comprobante by UUID across every active CP_Cfds book. An empty or Nothing
        ''' UUID throws. When no book table has the UUID, the method returns Nothing.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Try

                Dim Info As CLS_ComprobanteInfo = Nothing

                If Not String.IsNullOrEmpty(UUID) Then
                    ' Books come newest first (cve_bloq descending). The left join can return a
                    ' null tab_enc for a book with no dbMAESTRA entry; such rows are skipped
                    ' below.
                    Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'CP_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", Me.ConnectionString)
                    Dim qry As StringBuilder = New StringBuilder

                    If (dtBooks IsNot Nothing AndAlso dtBooks.Rows.Count > 0) Then
                        Dim dr As DataRow

                        For Each dr In dtBooks.Rows
                            If Not String.IsNullOrEmpty(dr("tab_enc").ToString()) Then
                                ' "union all" goes only between selects, so the first table's
                                ' select starts the query. A single quote in the UUID is doubled
                                ' so it stays inside the SQL literal.
                                If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                                    qry.AppendLine("union all ")
                                End If
                                qry.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), dr("tab_enc").ToString().Trim(), "UUID", UUID.Replace("'", "''")))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString, 600)

                        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                            ' Only the first row of the combined result is mapped. Other matches,
                            ' for example the same UUID in two books, are ignored.
                            Info = Me.GetComprobante(dt.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

                Return Info
            Catch ex As Exception
                ' The caught error is printed to the console and replaced by a new Exception that
                ' carries only the prefixed message, not the original exception type or stack
                ' trace.
                Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Shared access to the prefix, for callers that have no instance.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

        ''' <summary>
        ''' Maps one row into a CLS_ComprobanteInfo. The row must have the columns listed by
        ''' GetComprobanteFieldList(False), or more. Columns read with plain CType or CDec, such as
        ''' num_doc, FolioApprovalNumber, InvoiceDate, fha_alta, SubTotal or Total, throw on DBNull.
        ''' Columns behind an IsDBNull check keep the object's default when null.
        ''' </summary>
        Public Function GetComprobante(ByVal Row As DataRow) As CLS_ComprobanteInfo
            Try
                Dim nInfo As New CLS_ComprobanteInfo

                nInfo.Id = CType(Row.Item("num_doc"), Integer)
                If Not IsDBNull(Row.Item("cve_bloq")) Then
                    nInfo.ComprobanteBookId = CType(Row.Item("cve_bloq"), Integer)
                End If
                nInfo.Version = Row.Item("version").ToString()

                nInfo.FolioApprovalNumber = CType(Row.Item("FolioApprovalNumber"), Integer)
                nInfo.FolioApprovalYear = CType(Row.Item("FolioApprovalYear"), Integer)
                nInfo.FolioSeries = Row.Item("FolioSeries").ToString()
                If Not IsDBNull(Row.Item("FolioNumber")) Then
                    nInfo.FolioNumber = CType(Row.Item("FolioNumber"), String)
                End If

                nInfo.CertificateSerialNumber = Row.Item("CertificateSerialNumber").ToString()
                nInfo.OriginalString = Row.Item("OriginalString").ToString()
                nInfo.DigitalSeal = Row.Item("DigitalSeal").ToString()
                nInfo.CFDXML = Row.Item("CFDXML").ToString().Trim()
                ' A leading "?" is removed, so the stored XML text starts at the next character.
                If (nInfo.CFDXML.StartsWith("?")) Then
                    nInfo.CFDXML = nInfo.CFDXML.Remove(0, 1)
                End If
                nInfo.InvoiceDate = CType(Row.Item("InvoiceDate"), Date)
                nInfo.CreatedOn = CType(Row.Item("fha_alta"), Date)
                nInfo.OperationType = CType(Row.Item("OperationType"), Integer)
                nInfo.SerieId = CType(Row.Item("SerieId"), Integer)

                If Not IsDBNull(Row.Item("OperationBookId")) Then
                    nInfo.OperationBookId = CType(Row.Item("OperationBookId"), Integer)
                End If

                nInfo.OperationId = CType(Row.Item("OperationId"), Integer)

                If Not IsDBNull(Row.Item("IsSent")) Then
                    nInfo.IsSent = CType(Row.Item("IsSent"), Boolean)
                End If

                nInfo.Email = Row.Item("Email").ToString()
                nInfo.IsCancelled = CType(Row.Item("IsCancelled"), Boolean)
                ' IIf evaluates both branches. For a null CancelledOn, CType(Nothing, Date) gives
                ' Date.MinValue (January 1 of year 1), not an error.
                nInfo.CancelledOn = CType(IIf(Not IsDBNull(Row.Item("CancelledOn")), Row.Item("CancelledOn"), Nothing), Date)
                If Not IsDBNull(Row.Item("IsCancelledSAT")) Then
                    nInfo.isCancelledSAT = CType(Row.Item("IsCancelledSAT"), Boolean)
                End If
                ' Dates on or before January 1, 1900 are treated as unset and leave CancelledOnSAT
                ' at its default. A stored 1900-01-01 is therefore read the same as null.
                If Not IsDBNull(Row.Item("CancelledOnSAT")) AndAlso
                    IsDate(Row.Item("CancelledOnSAT")) AndAlso
                    (Row.Item("CancelledOnSAT") > New Date(1900, 1, 1)) Then
                    nInfo.CancelledOnSAT = CType(Row.Item("CancelledOnSAT"), Date)
                End If
                nInfo.IsProgramado = CType(IIf(Not IsDBNull(Row.Item("IsProgramado")), Row.Item("IsProgramado"), False), Boolean)
                nInfo.IsPaid = CType(IIf(Not IsDBNull(Row.Item("IsPaid")), Row.Item("IsPaid"), False), Boolean)
                If Not IsDBNull(Row.Item("PaidOn")) AndAlso
                    IsDate(Row.Item("PaidOn")) AndAlso
                    (Row.Item("PaidOn") > New Date(1900, 1, 1)) Then
                    nInfo.PaidOn = CType(Row.Item("PaidOn"), Date)
                End If
                nInfo.NumeroControl = Row.Item("NoControl").ToString()
                nInfo.ReceptorRfc = Row.Item("ReceptorRfc").ToString()
                nInfo.ReceptorName = Row.Item("ReceptorName").ToString()
                nInfo.SubTotal = CDec(Row.Item("SubTotal"))
                nInfo.Iva = CDec(Row.Item("IVA"))
                If Not IsDBNull(Row.Item("IvaRetenido")) Then
                    nInfo.IvaRetenido = CDec(Row.Item("IvaRetenido"))
                End If
                If Not IsDBNull(Row.Item("IsrRetenido")) Then
                    nInfo.IsrRetenido = CDec(Row.Item("IsrRetenido"))
                End If
                nInfo.Total = CDec(Row.Item("Total"))
                nInfo.UUID = Row.Item("UUID").ToString().Trim()
                If Not IsDBNull(Row.Item("FechaTimbrado")) Then
                    nInfo.FechaTimbrado = CType(Row.Item("FechaTimbrado"), Date)
                End If

                nInfo.EmisorClave = Row.Item("EmisorClave").ToString().Trim()
                nInfo.EmisorRFC = Row.Item("EmisorRFC").ToString().Trim()
                nInfo.EmisorName = Row.Item("EmisorName").ToString().Trim()
                ' An empty currency or "PESOS" is normalized to "MXN". Any other value, such as
                ' "USD", is copied unchanged.
                nInfo.Moneda = IIf(String.IsNullOrEmpty(Row.Item("Moneda").ToString()) OrElse Row.Item("Moneda").ToString() = "PESOS", "MXN", Row.Item("Moneda").ToString())
                If Not IsDBNull(Row.Item("Paridad")) Then
                    nInfo.Paridad = CDec(Row.Item("Paridad"))
                End If

                If Not IsDBNull(Row.Item("Departamento")) Then
                    nInfo.Departamento = CStr(Row.Item("Departamento"))
                End If

                If Not IsDBNull(Row.Item("IsInZalrevik")) Then
                    nInfo.IsInZalrevik = CBool(Row.Item("IsInZalrevik"))
                End If
                If Not IsDBNull(Row.Item("IsValid")) Then
                    nInfo.IsValid = CBool(Row.Item("IsValid"))
                End If
                If Not IsDBNull(Row.Item("IsCancelledInZalrevik")) Then
                    nInfo.IsCancelledInZalrevik = CBool(Row.Item("IsCancelledInZalrevik"))
                End If

                If Not IsDBNull(Row.Item("PDFFile")) Then
                    nInfo.PDFFile = CStr(Row.Item("PDFFile"))
                End If
                If Not IsDBNull(Row.Item("ClaveCliente")) Then
                    nInfo.ClaveCliente = CStr(Row.Item("ClaveCliente"))
                End If
                If Not IsDBNull(Row.Item("AcuseCancelado")) Then
                    nInfo.AcuseCancelado = CStr(Row.Item("AcuseCancelado"))
                End If

                If Not IsDBNull(Row.Item("PSECFDI")) Then
                    nInfo.PSECFDI = Row.Item("PSECFDI").ToString()
                End If
                'new Nov09
                If Not IsDBNull(Row.Item("TotalEnLetras")) Then
                    nInfo.TotalEnLetras = Row.Item("TotalEnLetras").ToString()
                End If
                If Not IsDBNull(Row.Item("CertificadoSAT")) Then
                    nInfo.CertificadoSAT = Row.Item("CertificadoSAT").ToString()
                End If
                If Not IsDBNull(Row.Item("TimbreDigital")) Then
                    nInfo.TimbreDigital = Row.Item("TimbreDigital").ToString()
                End If

                ' These columns are probed with Columns.Contains because some queries do not
                ' select them. FechaActualizacionSAT, EstatusSAT and Sucursal appear only when the
                ' field list is built with recibidas = True. Rows from select * depend on the
                ' table's own columns.
                If Row.Table.Columns.Contains("FechaActualizacionSAT") Then

                    If Not IsDBNull(Row.Item("FechaActualizacionSAT")) Then
                        nInfo.FechaActualizacionSAT = CDate(Row.Item("FechaActualizacionSAT"))
                    End If

                End If
                If Row.Table.Columns.Contains("EstatusSAT") Then

                    If Not IsDBNull(Row.Item("EstatusSAT")) Then
                        nInfo.EstatusSAT = CStr(Row.Item("EstatusSAT"))
                    End If

                End If
                If Row.Table.Columns.Contains("EstatusRelacion") Then

                    If Not IsDBNull(Row.Item("EstatusRelacion")) Then
                        nInfo.EstatusRelacion = CType(Row.Item("EstatusRelacion"), Boolean)
                    End If

                End If
                If Row.Table.Columns.Contains("Sucursal") Then

                    If Not IsDBNull(Row.Item("Sucursal")) Then
                        nInfo.Sucursal = CStr(Row.Item("Sucursal"))
                    End If

                End If

                If Row.Table.Columns.Contains("LugarExpedicion") Then

                    If Not IsDBNull(Row.Item("LugarExpedicion")) Then
                        nInfo.LugarExpedicion = CStr(Row.Item("LugarExpedicion"))
                    End If

                End If

                ' From here on, the columns are read without a Columns.Contains check, so a row
                ' that lacks any of them throws instead of being skipped.
                If Not IsDBNull(Row.Item("EstadoPagado")) Then
                    nInfo.EstadoPagado = CInt(Row.Item("EstadoPagado"))
                End If

                If Not IsDBNull(Row.Item("EstatusCancelacion")) Then
                    nInfo.EstatusCancelacion = Row.Item("EstatusCancelacion")
                End If

                If Not IsDBNull(Row.Item("PSECFDICAN")) Then
                    nInfo.PSECFDICAN = Row.Item("PSECFDICAN")
                End If

                If Not IsDBNull(Row.Item("FolioCancelacion")) Then
                    nInfo.FolioCancelacion = Row.Item("FolioCancelacion")
                End If

                If Not IsDBNull(Row.Item("IDCliente")) Then
                    nInfo.IDCliente = CInt(Row.Item("IDCliente"))
                End If

                If Not IsDBNull(Row.Item("AgrupacionId")) Then
                    nInfo.AgrupacionId = CInt(Row.Item("AgrupacionId"))
                End If

                Return nInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the column list, with line breaks, for the select statements that feed
        ''' GetComprobante(DataRow). Any column added to the mapper without a Contains guard must
        ''' also be added here. Passing recibidas = True adds FechaActualizacionSAT, EstatusSAT and
        ''' Sucursal in the middle of the list.
        ''' </summary>
        Public Function GetComprobanteFieldList(Optional ByVal recibidas As Boolean = False) As String
            Dim Qry As New StringBuilder
            Qry.AppendLine(String.Format("cve_bloq, {0}, {1}, {2} ", "num_doc", "version", "FolioApprovalNumber"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "FolioApprovalYear", "FolioSeries", "FolioNumber"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "CertificateSerialNumber", "OriginalString", "DigitalSeal"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "CFDXML", "InvoiceDate", "fha_alta"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationType", "SerieId", "OperationBookId"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationId", "IsSent", "Email"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "IsCancelled", "CancelledOn", "ReceptorRFC"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "ReceptorName", "SubTotal", "IVA"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "Descuento", "IvaRetenido", "IsrRetenido"))
            Qry.AppendLine(String.Format(",{0}, {1} ", "IsCancelledSAT", "CancelledOnSAT"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "Total", "NoControl", "EmisorClave"))
            Qry.AppendLine(String.Format(",{0}, {1} ", "Moneda", "Paridad"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2} ", "IsProgramado", "IsPaid", "UUID"))
            Qry.AppendLine(String.Format(",{0} ", "PaidOn"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2}, {3} ", "FechaTimbrado", "EmisorRFC", "EmisorName", "[FHA_ALTA]"))
            Qry.AppendLine(String.Format(",{0}, {1}, {2}", "IsValid", "Departamento", "IsInZalrevik"))
            Qry.AppendLine(String.Format(",{0}", "IsCancelledInZalrevik"))
            Qry.AppendLine(String.Format(",{0}", "PDFFile"))
            Qry.AppendLine(String.Format(",{0}", "ClaveCliente"))
            Qry.AppendLine(String.Format(",{0}", "AcuseCancelado"))
            Qry.AppendLine(String.Format(",{0}", "PSECFDI"))

            'new Nov09
            Qry.AppendLine(String.Format(",{0}", "TotalEnLetras"))
            Qry.AppendLine(String.Format(",{0}", "CertificadoSAT"))
            Qry.AppendLine(String.Format(",{0}", "TimbreDigital"))

            ' Every caller in this class passes False, so these three columns are never selected
            ' here. That is why the mapper guards them.
            If recibidas Then
                Qry.AppendLine(String.Format(",{0}", "FechaActualizacionSAT"))
                Qry.AppendLine(String.Format(",{0}", "EstatusSAT"))
                Qry.AppendLine(String.Format(",{0}", "Sucursal"))
            End If
            Qry.AppendLine(String.Format(",{0}", "EstatusRelacion"))
            Qry.AppendLine(String.Format(",{0}", "LugarExpedicion"))
            Qry.AppendLine(String.Format(",{0}", "EstadoPagado"))
            Qry.AppendLine(String.Format(",{0}", "EstatusCancelacion"))
            Qry.AppendLine(String.Format(",{0}", "PSECFDICAN"))
            Qry.AppendLine(String.Format(",{0}", "FolioCancelacion"))
            Qry.AppendLine(String.Format(",{0}", "IDCliente"))
            Qry.AppendLine(String.Format(",{0}", "AgrupacionId"))
            Return Qry.ToString()
        End Function


        ''' <summary>
        ''' Writes the cancellation, SAT status and PDF fields of one comprobante to row Id of book
        ''' ComprobanteBookId through UpdateinBook. It returns the integer that UpdateinBook
        ''' returns.
        ''' </summary>
        Public Function UpdateStatusComprobante(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                Dim ListOfFields As New List(Of CLS_FieldValues)

                With ComprobanteInfo
                    ListOfFields.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    ' CancelledOn is written only when the comprobante is marked cancelled.
                    ' Clearing IsCancelled therefore leaves the stored date in place.
                    If .IsCancelled Then
                        ListOfFields.Add(New CLS_FieldValues("CancelledOn", .CancelledOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime))
                    End If

                    ListOfFields.Add(New CLS_FieldValues("IsCancelledSAT", IIf(.isCancelledSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    If .isCancelledSAT Then
                        ListOfFields.Add(New CLS_FieldValues("CancelledOnSAT", .CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime))
                    End If
                    ListOfFields.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    ListOfFields.Add(New CLS_FieldValues("SendToHub", IIf(.SendToHub, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))

                    ListOfFields.Add(New CLS_FieldValues("PDFFile", .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))

                    ' FechaActualizacionSAT is always stamped with the local current time, even
                    ' when no status value changed.
                    ListOfFields.Add(New CLS_FieldValues("FechaActualizacionSAT", Now, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime))
                    ListOfFields.Add(New CLS_FieldValues("EstatusSAT", .EstatusSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ListOfFields.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    ' PSECFDICAN is written only when positive, and FolioCancelacion only when not
                    ' blank. A zero or blank value leaves the stored column unchanged rather than
                    ' clearing it.
                    If .PSECFDICAN > 0 Then
                        ListOfFields.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    End If
                    If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                        ListOfFields.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                    End If

                End With

                Dim EventID As Integer = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, ListOfFields, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

                Return EventID
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes the SAT cancellation flag and date from a CLS_OperacionInfo to row Id of book
        ''' BookId. Both fields are always sent, even when the flag is False.
        ''' </summary>
        Public Function UpdateStatusCanceladoOnSATCFDI(OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                Dim ListOfFields As New List(Of CLS_FieldValues)

                With OperacionInfo
                    ListOfFields.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(.IsCancelledonSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
                    ListOfFields.Add(New CLS_FieldValues("CancelledOnSAT", .CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime))
                End With

                Dim EventID As Integer = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, ListOfFields, Nothing, OperacionInfo.Id)

                Return EventID
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a comprobante by series and OperationId in at most MesesConsulta active books,
        ''' newest first, up to the current month. SerieName must not be Nothing, and OperationId
        ''' must be positive, or the call throws.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String, OperationId As Integer, MesesConsulta As Integer) As CLS_ComprobanteInfo
            Try

                Dim Info As CLS_ComprobanteInfo = Nothing

                If Not SerieName Is Nothing AndAlso OperationId > 0 Then
                    ' For March 2024, sBook is "CP_Cfds202403". The string comparison des_bloq <=
                    ' sBook keeps past and current monthly books and drops future ones. The base
                    ' "CP_Cfds" also qualifies, because it sorts before any longer name that
                    ' starts with it.
                    Dim sBook As String = String.Format("{0}{1}{2}", m_BookNamePrefix, Now.Year.ToString("0000"), Now.Month.ToString("00"))
                    ' top(MesesConsulta) counts books, so the base book takes one of the slots
                    ' when it falls within the newest ones. A MesesConsulta of 0 returns no books,
                    ' and the method then returns Nothing.
                    Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable($"select top({MesesConsulta}) b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq <= '{sBook}' and b.des_bloq like '{m_BookNamePrefix}%' and b.estatus = 'A' order by b.cve_bloq desc", Me.ConnectionString, 90)
                    Dim qry As StringBuilder = New StringBuilder

                    If (dtBooks IsNot Nothing AndAlso dtBooks.Rows.Count > 0) Then
                        Dim dr As DataRow

                        For Each dr In dtBooks.Rows
                            If Not String.IsNullOrEmpty(dr("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                                    qry.AppendLine("union all ")
                                End If
                                ' OperationId is an Integer, so it is formatted directly into the
                                ' quoted literal. Only the series needs quote doubling.
                                qry.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), dr("tab_enc").ToString().Trim(), "FolioSeries", SerieName.Replace("'", "''"), "OperationId", OperationId))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString, 90)

                        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                            Info = Me.GetComprobante(dt.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

                Return Info
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Inserts into the monthly book of the invoice date. For example, an InvoiceDate of July
        ''' 5, 2023 targets "CP_Cfds202307". It returns whatever CLS_ComprobanteDAO.Insert returns.
        ''' </summary>
        Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim ANio As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                ' Pads months 1 to 9 with a leading zero, so month 7 becomes "07". This matches
                ' the "0#" format used by GetComprobantesEmitidosTable33.
                Dim AMes As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString())

                Dim sBook As String = String.Format("{0}{1}{2}", m_BookNamePrefix, ANio, AMes)


                Return (New CLS_ComprobanteDAO).Insert(ComprobanteInfo, sBook, Transaction)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the comprobante with the same UUID in the monthly book of
        ''' ComprobanteInfo.InvoiceDate only. It returns Nothing when no row matches.
        ''' </summary>
        Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Dim cb As CLS_ComprobanteInfo = Nothing

            Try

                Dim sBook As String = String.Format("{0}{1}{2}", m_BookNamePrefix, Format(ComprobanteInfo.InvoiceDate.Year, "0#"), IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString()))

                '*** buscar ID del bloque ***
                Dim CB_DAL As New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
                Dim BOOK_ID As Integer = CB_DAL.GetBookId(sBook)
                '*** buscar nombre de la tabla ***
                Dim oMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim TN As String = oMaestra.GetHeaderTableName(sBook)
                Dim dt As DataTable
                Dim dr As DataRow

                ' ISNULL(UUID, '') makes an empty or Nothing UUID on the input match rows whose
                ' UUID is null or empty. select * returns whatever columns the table has, and the
                ' mapper then reads them.
                dt = SqlHelper.ExecuteDatatable($"select * from {TN} where(num_doc>0)and(ISNULL(UUID, '')='{If(ComprobanteInfo.UUID, "").Replace("'", "''")}')", Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    cb = Me.GetComprobante(dr)
                    ' The returned object takes the caller's ComprobanteBookId, replacing the
                    ' cve_bloq read from the row.
                    cb.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If

            Catch ex As Exception
                ' Unlike the other lookups, this one keeps the original exception as the inner
                ' exception.
                Throw New Exception(String.Format("GetComprobanteByUUID: {0}", ex.Message), ex)
            End Try
            Return cb
        End Function

        ''' <summary>
        ''' Finds the first comprobante with the given series and folio in one monthly book. That
        ''' book comes from Fechafacturacion when it is supplied, otherwise from the comprobante's
        ''' InvoiceDate.
        ''' </summary>
        Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
            Dim cb As CLS_ComprobanteInfo = Nothing

            Try
                Dim anio As String
                Dim mes As String

                ' An omitted Fechafacturacion is Nothing, which equals Date.MinValue. Any other
                ' date, for example February 10, 2024, selects "CP_Cfds202402".
                If Not Fechafacturacion = Nothing Then
                    anio = Format(Fechafacturacion.Year, "0#")
                    mes = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString())
                Else
                    anio = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    mes = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString())
                End If

                Dim sBook As String = String.Format("{0}{1}{2}", m_BookNamePrefix, anio, mes)

                '*** buscar ID del bloque ***
                Dim CB_DAL As New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
                Dim BOOK_ID As Integer = CB_DAL.GetBookId(sBook)
                '*** buscar nombre de la tabla ***
                Dim oMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim TN As String = oMaestra.GetHeaderTableName(sBook)
                Dim dt As DataTable
                Dim dr As DataRow

                ' A null FolioSeries in the table is compared as empty, and so is a Nothing series
                ' on the input. top 1 without ORDER BY returns an arbitrary row when several
                ' match.
                dt = SqlHelper.ExecuteDatatable($"select top 1 * from {TN} where num_doc > 0 and (ISNULL(FolioSeries, '')='{If(ComprobanteInfo.FolioSeries, "").Replace("'", "''")}') and(FolioNumber='{ComprobanteInfo.FolioNumber.ToString().Replace("'", "''")}')", Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    cb = Me.GetComprobante(dr)
                    cb.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
            End Try
            Return cb
        End Function

        ''' <summary>
        ''' Rewrites a comprobante through CLS_ComprobanteDAO.Update in the monthly book chosen the
        ''' same way as GetComprobanteBySerieFolio. It returns that call's result.
        ''' </summary>
        Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As Date = Nothing) As Integer
            Try
                Dim ANio As String
                Dim AMes As String

                If Not Fechafacturacion = Nothing Then
                    ANio = Format(Fechafacturacion.Year, "0#")
                    AMes = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString())
                Else
                    ANio = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    AMes = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString())
                End If

                Dim sBook As String = String.Format("{0}{1}{2}", m_BookNamePrefix, ANio, AMes)
                ' The 2010 check looks at InvoiceDate, not at Fechafacturacion. For example, an
                ' InvoiceDate of June 1, 2009 always targets the base "CP_Cfds" book, even when a
                ' later Fechafacturacion is passed.
                If (ComprobanteInfo.InvoiceDate.Year < 2010) Then
                    sBook = m_BookNamePrefix
                End If
                Return New CLS_ComprobanteDAO().Update(ComprobanteInfo, sBook, Transaction)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a comprobante by series and folio across every active CP_Cfds book, newest
        ''' first. A Nothing SerieName throws, while a Nothing FolioNumber is searched as an empty
        ''' string.
        ''' </summary>
        Public Function GetComprobanteBySerieFolioCP(ByVal SerieName As String, FolioNumber As String) As CLS_ComprobanteInfo
            Try

                Dim Info As CLS_ComprobanteInfo = Nothing

                If Not SerieName Is Nothing Then
                    Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'CP_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", Me.ConnectionString)
                    Dim qry As StringBuilder = New StringBuilder

                    If (dtBooks IsNot Nothing AndAlso dtBooks.Rows.Count > 0) Then
                        Dim dr As DataRow

                        For Each dr In dtBooks.Rows
                            If Not String.IsNullOrEmpty(dr("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                                    qry.AppendLine("union all ")
                                End If
                                ' Both sides are normalized in SQL. A null FolioSeries compares as
                                ' '', and FolioNumber is converted to nvarchar with null becoming
                                ' 0. The folio "0" therefore also matches rows whose FolioNumber
                                ' is null.
                                qry.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), dr("tab_enc").ToString().Trim(), "FolioSeries", SerieName.Replace("'", "''"), "FolioNumber", If(FolioNumber, "").Replace("'", "''")))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(qry.ToString().Trim()) Then
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString)

                        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                            ' As in the UUID lookup, only the first row of the union is mapped.
                            ' The catch below reports it under the GetComprobanteBySerieFolio
                            ' name.
                            Info = Me.GetComprobante(dt.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

                Return Info
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
    End Class
End Namespace
