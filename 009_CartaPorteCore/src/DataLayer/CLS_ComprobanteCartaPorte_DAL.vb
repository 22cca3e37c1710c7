' Reads and writes comprobante records kept in monthly books named with the CP_Cfds prefix plus
' the year and a two-digit month, resolving each book to its header table through the eBOOK
' CLS_MAESTRA and CLS_Conf_Bloq helpers. Lookups either UNION ALL a select over several active CP
' books or query the single book derived from a date. In both cases the first row returned is
' turned into a CLS_ComprobanteInfo by GetComprobante(DataRow), and GetComprobanteFieldList
' supplies the column set that mapper reads. Insert and Update only work out the book name and
' hand the work to CLS_ComprobanteDAO, while the status updates pass field/value lists to
' UpdateinBook. The monthly listing builds one dynamic T-SQL batch and runs it in a single call.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_ComprobanteCartaPorte_DAL
        Inherits LORVAVEX.MINETRA.Satelites.Facturak.CLS_BaseDataObject
        ''' <summary>
        ''' Shared, so every instance of this class reads and writes the same flag through
        ''' CanceloDocumento.
        ''' </summary>
        Private Shared m_CanceloDocumento As Boolean
        Public Function GetComprobantesEmitidosTable33(Anio As Integer, Mes As Integer, BaseDatos As String) As DataTable
            Try
                Dim sql As String
                Dim whBook As String
                Dim cantibloqs As Integer
                Dim conta As Integer
                Dim dtBooks As DataTable
                Dim bookName As String
                Dim CteBloq As eBOOK.DataLayer.CLS_MAESTRA = New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = MyBase.ConnectionString
                }
                ' Header table names are looked up by book name; the client header feeds the left
                ' join in the per-book select below.
                Dim ClienteEncabezado As String = CteBloq.GetHeaderTableName("eClient")
                Dim UserXSucursalEncabezado As String = CteBloq.GetHeaderTableName("eFact_UserSucursal")
                ' WV is an extra WHERE fragment restricting rows to series assigned to the current
                ' login; it stays empty when no series assignment applies.
                Dim WV As String = String.Empty
                Dim UserSerieEncabezado As String = CteBloq.GetHeaderTableName("eFact_UserSerie")
                ' The series filter is only added when the user/series book has a header table and
                ' GetUserSerie returns at least one entry.
                If Not String.IsNullOrEmpty(UserSerieEncabezado) Then

                    Dim oUser As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                    Dim listUser = oUser.GetUserSerie("0=0")
                    If listUser.Count > 0 Then
                        ' The login is written into an outer literal ('... ' inside set @sql) that
                        ' is then executed again, so each quote must survive two rounds of
                        ' unescaping. For example, O'Neil becomes O''''Neil in the batch text,
                        ' O''Neil inside @sql, and the literal O'Neil when exec runs. The ''{1}''
                        ' quotes likewise collapse to single quotes in @sql.
                        WV = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", UserSerieEncabezado, Replace(LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, "'", "''''"))
                    End If
                End If
                ' Format with "0#" pads to at least two digits, so Anio 2024 and Mes 5 give
                ' CP_Cfds202405.
                bookName = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
                ' Both the bare prefix book and the month's book are fetched, so up to two
                ' dbCONF_BLOQ rows come back.
                whBook = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, bookName)
                sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", whBook)

                dtBooks = Me.ExecuteDatatable(sql, Nothing, Nothing)
                sql = String.Empty

                cantibloqs = dtBooks.Rows.Count
                conta = 1

                Dim cursor As String
                Dim cursorf As String
                Dim headerName As String
                ' Header table of the bare prefix book; the second loop skips any book whose
                ' header table has this name.
                Dim headerNameCfds As String = CteBloq.GetHeaderTableName(m_BookNamePrefix)
                cursor = String.Empty
                cursorf = String.Empty
                Dim join As String
                ' Builds two union queries over every book's header table. The first, cursor,
                ' lists each distinct non-null OperationBookId. The second, cursorf, needs at most
                ' one row per table and is used only as a cheap existence probe.
                For Each dxPrincipal As DataRow In dtBooks.Rows
                    headerName = CteBloq.GetHeaderTableName(CInt(dxPrincipal("cve_bloq")))
                    If String.IsNullOrEmpty(cursor) Then
                        cursor = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", headerName)
                        cursorf = String.Format(" select top 1 OperationBookId from {0} where operationbookid is not null", headerName)
                    Else
                        ' cursorf is rebuilt from the accumulated cursor plus a top 1 probe of the
                        ' current table. It is assigned before cursor is extended, so after the
                        ' loop it still returns a row whenever any table holds a non-null
                        ' OperationBookId.
                        cursorf = String.Format(" {0} union select top 1 OperationBookId from {1} where operationbookid is not null ", cursor, headerName)
                        cursor = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", cursor, headerName)
                    End If
                Next

                Dim dtCursor As DataTable

                ' An empty cursorf means dtBooks had no rows, so there is nothing to query.
                If String.IsNullOrEmpty(cursorf) Then Return Nothing
                dtCursor = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(cursorf, MyBase.ConnectionString)
                If dtCursor Is Nothing OrElse Not dtCursor.Rows.Count > 0 Then
                    Return Nothing
                End If

                ' The batch declares its variables and starts @sql as an empty string. It then
                ' walks a local cursor over the OperationBookId union, loading each book's tab_enc
                ' from dbMAESTRA into @tabla. The set @sql statements appended below follow the
                ' cursor block.
                sql = "declare @OperationBookId int  declare @sql as nvarchar(max)  Set @sql = ''  declare @campos as varchar(max)  declare @camposS as varchar(max)  declare @tabla as nvarchar(50)    declare #Cursor cursor local  for " & cursor & " open #Cursor  fetch #Cursor  into @OperationBookId  while @@fetch_status=0  begin  " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId                fetch #Cursor  into @OperationBookId  End close #Cursor  deallocate #Cursor "

                join = ""

                ' Second pass over the same books, this time appending a select fragment to @sql
                ' for each book whose header table differs from the prefix book's.
                For Each row As DataRow In dtBooks.Rows

                    bookName = CteBloq.GetHeaderTableName(CInt(row("cve_bloq")))

                    ' The comparison ignores case, so a header name that differs from the prefix
                    ' book's header only in letter case also counts as equal and is skipped.
                    If String.Compare(bookName, headerNameCfds, True) <> 0 Then
                        If bookName = headerNameCfds Then
                            ' Quotes are doubled ('''') because this text sits inside the set @sql
                            ' literal. In this select, the {2} slot receives WV.
                            sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,
                                             --,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado 
                                             from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", bookName, join, WV)

                        Else
                            ' Each receptor is joined to a single client row. When IDCliente is
                            ' null or 0, it takes the client with the same RFC, num_doc > 0 and
                            ' the highest cvectacontable; otherwise it requires num_doc to equal
                            ' IDCliente as well. The group by lists every selected column, so rows
                            ' repeated by the join collapse back to one. Here {2} is passed empty
                            ' and WV lands in {3}.
                            sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik  from {0} tbl  left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             
                                             
                                               where (tbl.num_doc>0) {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik'", bookName, ClienteEncabezado, "", WV)
                        End If
                        ' conta counts the books whose fragments were appended to the batch.
                        conta = conta + 1
                    End If
                Next

                sql = sql & " set @sql = @sql  "
                ' exec runs the accumulated @sql server-side, after the cursor block, in the same
                ' round trip as the rest of the batch.
                sql = sql & " exec(@sql)"

                ' The whole batch goes through the base class's ExecuteDatatable with no
                ' parameters.
                Return MyBase.ExecuteDatatable(sql, Nothing, Nothing)

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Find and returns a CFD by UUID
        ''' </summary>
        ''' <param name="UUID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            ' Searches every active CP_Cfds book at once. For each one it runs one select per
            ' non-empty header table, joined with union all, and maps the first row returned.
            Try
                Dim RetVal As CLS_ComprobanteInfo = Nothing
                ' An empty or null UUID goes to the Else branch and throws. That exception is
                ' caught below and rethrown with the method-name prefix like any other error.
                If Not String.IsNullOrEmpty(UUID) Then
                    Dim cfds_bloq As String
                    ' The left outer join keeps books with no dbmaestra entry; their tab_enc is
                    ' null and the loop skips them. Newest books (highest cve_bloq) are listed
                    ' first.
                    cfds_bloq = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'CP_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    Dim dtCfdsBooks As DataTable, dtResult As DataTable
                    dtCfdsBooks = SqlHelper.ExecuteDatatable(cfds_bloq, MyBase.ConnectionString)
                    Dim sql As New Text.StringBuilder
                    If dtCfdsBooks IsNot Nothing AndAlso dtCfdsBooks.Rows.Count > 0 Then
                        For Each dxCfd As DataRow In dtCfdsBooks.Rows
                            If Not String.IsNullOrEmpty(dxCfd("tab_enc").ToString) Then
                                ' "union all " is only placed between selects, so the first table
                                ' never gets a leading union.
                                If Not String.IsNullOrEmpty(sql.ToString.Trim) Then sql.AppendLine("union all ")
                                ' The UUID is quote-doubled before being embedded, and num_doc > 0
                                ' excludes rows with a non-positive document number.
                                sql.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), dxCfd("tab_enc").ToString.Trim, "UUID", Replace(UUID, "'", "''")))
                            End If
                        Next
                    End If
                    ' If no book had a header table, sql stays empty and the method returns
                    ' Nothing without querying.
                    If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                        dtResult = SqlHelper.ExecuteDatatable(sql.ToString, MyBase.ConnectionString, 600) 'este txt tirará time out si no se le asigna un time out mayor
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            ' Only the first row is mapped; if several books hold the same UUID,
                            ' the rest are ignored.
                            RetVal = GetComprobante(dtResult.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
                Return RetVal
            Catch ex As Exception
                ' Every failure is logged to the console and rethrown as a new Exception carrying
                ' only the prefixed message.
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Converts a datarow to a ComprobanteInfo instance
        ''' </summary>
        ''' <param name="Row"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobante(ByVal Row As DataRow) As CLS_ComprobanteInfo
            ' Maps a row into a new CLS_ComprobanteInfo. The row must contain every column read
            ' here except the five guarded by Columns.Contains. Columns cast with CInt, CDec,
            ' CDate or CBool and no IsDBNull check must be non-null, otherwise the conversion
            ' throws and the error is rethrown.
            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Try
                ComprobanteInfo = New CLS_ComprobanteInfo()

                ComprobanteInfo.Id = CInt(Row("num_doc"))
                If Not IsDBNull(Row("cve_bloq")) Then
                    ComprobanteInfo.ComprobanteBookId = CInt(Row("cve_bloq"))
                End If
                ' ToString turns DBNull into an empty string, so text columns read this way never
                ' fail on null.
                ComprobanteInfo.Version = Row("version").ToString
                ComprobanteInfo.FolioApprovalNumber = CInt(Row("FolioApprovalNumber"))
                ComprobanteInfo.FolioApprovalYear = CInt(Row("FolioApprovalYear"))
                ComprobanteInfo.FolioSeries = Row("FolioSeries").ToString
                If Not IsDBNull(Row("FolioNumber")) Then
                    ComprobanteInfo.FolioNumber = CStr(Row("FolioNumber"))
                End If
                ComprobanteInfo.CertificateSerialNumber = Row("CertificateSerialNumber").ToString
                ComprobanteInfo.OriginalString = Row("OriginalString").ToString
                ComprobanteInfo.DigitalSeal = Row("DigitalSeal").ToString
                ComprobanteInfo.CFDXML = (Row("CFDXML").ToString).Trim
                'corrección por si no se grabó bien el xml en el proceso de guardar xml
                If ComprobanteInfo.CFDXML.StartsWith("?") Then
                    ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Remove(0, 1)
                End If
                ComprobanteInfo.InvoiceDate = CDate(Row("InvoiceDate"))

                ComprobanteInfo.CreatedOn = CDate(Row("fha_alta"))
                ComprobanteInfo.OperationType = CInt(Row("OperationType"))
                ComprobanteInfo.SerieId = CInt(Row("SerieId"))
                If Not IsDBNull(Row("OperationBookId")) Then
                    ComprobanteInfo.OperationBookId = CInt(Row("OperationBookId"))
                End If
                ComprobanteInfo.OperationId = CInt(Row("OperationId"))
                If Not IsDBNull(Row("IsSent")) Then
                    ComprobanteInfo.IsSent = CBool(Row("IsSent"))
                End If
                ComprobanteInfo.Email = Row("Email").ToString
                ComprobanteInfo.IsCancelled = CBool(Row("IsCancelled"))
                ' IIf evaluates both branches, but only the DBNull check decides which value is
                ' kept: a null column yields Nothing.
                ComprobanteInfo.CancelledOn = IIf(Not IsDBNull(Row("CancelledOn")), Row("CancelledOn"), Nothing)
                If Not IsDBNull(Row("IsCancelledSAT")) Then
                    ComprobanteInfo.isCancelledSAT = CBool(Row("IsCancelledSAT"))
                End If
                ' Dates on or before 1900-01-01, or values that are not dates, are ignored, so
                ' CancelledOnSAT keeps its default. PaidOn below follows the same rule.
                If Not IsDBNull(Row("CancelledOnSAT")) AndAlso IsDate(Row("CancelledOnSAT")) AndAlso Row("CancelledOnSAT") > #1/1/1900# Then
                    ComprobanteInfo.CancelledOnSAT = CDate(Row("CancelledOnSAT"))
                End If
                ' A null flag falls back to False instead of failing a cast.
                ComprobanteInfo.IsProgramado = IIf(Not IsDBNull(Row("IsProgramado")), Row("IsProgramado"), False)
                ComprobanteInfo.IsPaid = IIf(Not IsDBNull(Row("IsPaid")), Row("IsPaid"), False)
                If Not IsDBNull(Row("PaidOn")) AndAlso IsDate(Row("PaidOn")) AndAlso Row("PaidOn") > #1/1/1900# Then
                    ComprobanteInfo.PaidOn = CDate(Row("PaidOn"))
                End If

                ComprobanteInfo.NumeroControl = Row("NoControl").ToString
                ComprobanteInfo.ReceptorRfc = Row("ReceptorRfc").ToString
                ComprobanteInfo.ReceptorName = Row("ReceptorName").ToString
                ComprobanteInfo.SubTotal = CDec(Row("SubTotal"))
                ComprobanteInfo.Iva = CDec(Row("IVA"))
                If Not IsDBNull(Row("IvaRetenido")) Then
                    ComprobanteInfo.IvaRetenido = CDec(Row("IvaRetenido"))
                End If
                If Not IsDBNull(Row("IsrRetenido")) Then
                    ComprobanteInfo.IsrRetenido = CDec(Row("IsrRetenido"))
                End If
                ComprobanteInfo.Total = CDec(Row("Total"))
                ComprobanteInfo.UUID = Row("UUID").ToString.Trim
                If Not IsDBNull(Row("FechaTimbrado")) Then ComprobanteInfo.FechaTimbrado = CDate(Row("FechaTimbrado"))
                ComprobanteInfo.EmisorClave = Row("EmisorClave").ToString.Trim
                ComprobanteInfo.EmisorRFC = Row("EmisorRFC").ToString.Trim
                ComprobanteInfo.EmisorName = Row("EmisorName").ToString.Trim
                ' Currency is normalised: an empty value or "PESOS" becomes "MXN", and anything
                ' else is copied as stored.
                ComprobanteInfo.Moneda = IIf(String.IsNullOrEmpty(Row("Moneda").ToString) OrElse Row("Moneda").ToString = "PESOS", "MXN", Row("Moneda").ToString)
                If Not IsDBNull(Row("Paridad")) Then ComprobanteInfo.Paridad = CDec(Row("Paridad"))
                If Not IsDBNull(Row("Departamento")) Then ComprobanteInfo.Departamento = CStr(Row("Departamento"))
                If Not IsDBNull(Row("IsInZalrevik")) Then ComprobanteInfo.IsInZalrevik = CBool(Row("IsInZalrevik"))
                If Not IsDBNull(Row("IsValid")) Then ComprobanteInfo.IsValid = CBool(Row("IsValid"))
                If Not IsDBNull(Row("IsCancelledInZalrevik")) Then ComprobanteInfo.IsCancelledInZalrevik = CBool(Row("IsCancelledInZalrevik"))
                If Not IsDBNull(Row("PDFFile")) Then ComprobanteInfo.PDFFile = Row("PDFFile")
                If Not IsDBNull(Row("ClaveCliente")) Then ComprobanteInfo.ClaveCliente = Row("ClaveCliente")
                If Not IsDBNull(Row("AcuseCancelado")) Then ComprobanteInfo.AcuseCancelado = Row("AcuseCancelado")
                If Not IsDBNull(Row("PSECFDI")) Then ComprobanteInfo.PSECFDI = Row("PSECFDI").ToString()
                If Not IsDBNull(Row("TotalEnLetras")) Then ComprobanteInfo.TotalEnLetras = Row("TotalEnLetras").ToString()
                If Not IsDBNull(Row("CertificadoSAT")) Then ComprobanteInfo.CertificadoSAT = Row("CertificadoSAT").ToString()
                If Not IsDBNull(Row("TimbreDigital")) Then ComprobanteInfo.TimbreDigital = Row("TimbreDigital").ToString()
                ' These five columns may be absent from the result set, so each is read only when
                ' the table contains it and the value is not null. GetComprobanteFieldList emits
                ' three of them only when recibidas is True.
                If Row.Table.Columns.Contains("FechaActualizacionSAT") AndAlso Not IsDBNull(Row("FechaActualizacionSAT")) Then ComprobanteInfo.FechaActualizacionSAT = CDate(Row("FechaActualizacionSAT"))
                If Row.Table.Columns.Contains("EstatusSAT") AndAlso Not IsDBNull(Row("EstatusSAT")) Then ComprobanteInfo.EstatusSAT = Row("EstatusSAT")
                If Row.Table.Columns.Contains("EstatusRelacion") AndAlso Not IsDBNull(Row("EstatusRelacion")) Then ComprobanteInfo.EstatusRelacion = Row("EstatusRelacion")
                If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then ComprobanteInfo.Sucursal = Row("Sucursal")
                If Row.Table.Columns.Contains("LugarExpedicion") AndAlso Not IsDBNull(Row("LugarExpedicion")) Then ComprobanteInfo.LugarExpedicion = Row("LugarExpedicion")

                If Not IsDBNull(Row("EstadoPagado")) Then ComprobanteInfo.EstadoPagado = CInt(Row("EstadoPagado"))

                If Not IsDBNull(Row("EstatusCancelacion")) Then
                    ' The stored integer is cast directly to the eEstatusCancelacion enum; values
                    ' outside the enum are kept as they are.
                    ComprobanteInfo.EstatusCancelacion = CType(Row("EstatusCancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion)
                End If

                If Not IsDBNull(Row("PSECFDICAN")) Then
                    ComprobanteInfo.PSECFDICAN = CInt(Row("PSECFDICAN"))
                End If

                If Not IsDBNull(Row("FolioCancelacion")) Then
                    ComprobanteInfo.FolioCancelacion = CStr(Row("FolioCancelacion"))
                End If

                If Not IsDBNull(Row("IDCliente")) Then
                    ComprobanteInfo.IDCliente = CInt(Row("IDCliente"))
                End If
                If Not IsDBNull(Row("AgrupacionId")) Then
                    ComprobanteInfo.AgrupacionId = CInt(Row("AgrupacionId"))
                End If


                Return ComprobanteInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Creates and return the SQL field list to get a ComprobanteInfo instance
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobanteFieldList(Optional ByVal recibidas As Boolean = False) As String
            'anteriormente use solo "*" pero la tabla de cfds tiene campos igual a los de la tabla de operaciones por lo que son dificiles de distinguir
            Dim fieldList As New Text.StringBuilder

            ' Each AppendLine adds a line break, which SQL Server treats as whitespace inside the
            ' select list.
            fieldList.AppendLine(String.Format("cve_bloq, {0}, {1}, {2} ", "num_doc", "version", "FolioApprovalNumber"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "FolioApprovalYear", "FolioSeries", "FolioNumber"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "CertificateSerialNumber", "OriginalString", "DigitalSeal"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "CFDXML", "InvoiceDate", "fha_alta"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationType", "SerieId", "OperationBookId"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "OperationId", "IsSent", "Email"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "IsCancelled", "CancelledOn", "ReceptorRFC"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "ReceptorName", "SubTotal", "IVA"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "Descuento", "IvaRetenido", "IsrRetenido"))
            fieldList.AppendLine(String.Format(",{0}, {1} ", "IsCancelledSAT", "CancelledOnSAT"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "Total", "NoControl", "EmisorClave"))
            fieldList.AppendLine(String.Format(",{0}, {1} ", "Moneda", "Paridad"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2} ", "IsProgramado", "IsPaid", "UUID"))
            fieldList.AppendLine(String.Format(",{0} ", "PaidOn"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2}, [FHA_ALTA] ", "FechaTimbrado", "EmisorRFC", "EmisorName"))
            fieldList.AppendLine(String.Format(",{0}, {1}, {2}", "IsValid", "Departamento", "IsInZalrevik"))
            fieldList.AppendLine(String.Format(",{0}", "IsCancelledInZalrevik"))
            fieldList.AppendLine(String.Format(",{0}", "PDFFile"))
            fieldList.AppendLine(String.Format(",{0}", "ClaveCliente"))
            fieldList.AppendLine(String.Format(",{0}", "AcuseCancelado"))
            fieldList.AppendLine(String.Format(",{0}", "PSECFDI"))
            fieldList.AppendLine(String.Format(",{0}", "TotalEnLetras"))
            fieldList.AppendLine(String.Format(",{0}", "CertificadoSAT"))
            fieldList.AppendLine(String.Format(",{0}", "TimbreDigital"))
            'para optimizar se quitan estos campos
            If recibidas Then
                fieldList.AppendLine(String.Format(",{0}", "FechaActualizacionSAT"))
                fieldList.AppendLine(String.Format(",{0}", "EstatusSAT"))
                fieldList.AppendLine(String.Format(",{0}", "Sucursal"))
            End If
            ' EstatusRelacion and LugarExpedicion are always emitted, even though the mapper also
            ' guards them with Columns.Contains.
            fieldList.AppendLine(String.Format(",{0}", "EstatusRelacion"))
            fieldList.AppendLine(String.Format(",{0}", "LugarExpedicion"))

            fieldList.AppendLine(String.Format(",{0}", "EstadoPagado"))
            fieldList.AppendLine(String.Format(",{0}", "EstatusCancelacion"))
            fieldList.AppendLine(String.Format(",{0}", "PSECFDICAN"))
            fieldList.AppendLine(String.Format(",{0}", "FolioCancelacion"))
            fieldList.AppendLine(String.Format(",{0}", "IDCliente"))
            fieldList.AppendLine(String.Format(",{0}", "AgrupacionId"))

            Return fieldList.ToString
        End Function

        ''' <summary>
        ''' Writes the cancellation and SAT status fields of one comprobante back to its book row,
        ''' identified by ComprobanteBookId and Id. It returns whatever UpdateinBook returns.
        ''' </summary>
        Public Function UpdateStatusComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                Dim RetVal As Integer
                Dim FieldList As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With ComprobanteInfo
                    ' Flags are sent as the text "1" or "0" and tagged as eBoolean.
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", CStr(IIf(.IsCancelled, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                    ' CancelledOn goes into the list only when IsCancelled is set, and
                    ' CancelledOnSAT only when isCancelledSAT is set; a cleared flag sends no date
                    ' at all.
                    If .IsCancelled Then
                        FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOn", CStr(.CancelledOn), eBOOK.DataLayer.ModEnums.FieldType.eDate))
                    End If
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledSAT", CStr(IIf(.isCancelledSAT, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                    If .isCancelledSAT Then
                        FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT", CStr(.CancelledOnSAT), eBOOK.DataLayer.ModEnums.FieldType.eDate))
                    End If
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInZalrevik", CStr(IIf(.IsCancelledInZalrevik, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SendToHub", CStr(IIf(.SendToHub, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile, eBOOK.DataLayer.ModEnums.FieldType.eText))
                    ' FechaActualizacionSAT is always stamped with the current local time,
                    ' converted with CStr, and not taken from ComprobanteInfo.
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaActualizacionSAT", CStr(Now), eBOOK.DataLayer.ModEnums.FieldType.eDate))
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusSAT", .EstatusSAT, eBOOK.DataLayer.ModEnums.FieldType.eString))
                    FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", CStr(.EstatusCancelacion), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))

                    ' PSECFDICAN is added only when positive, and FolioCancelacion only when not
                    ' blank, so zero and blank values are never sent.
                    If .PSECFDICAN > 0 Then
                        FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN", CStr(.PSECFDICAN), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                    End If

                    If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                        FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion", .FolioCancelacion, eBOOK.DataLayer.ModEnums.FieldType.eText))
                    End If

                End With
                ' The connection string is passed explicitly, so the update runs against this
                ' object's database.
                RetVal = eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, FieldList, Nothing, ComprobanteInfo.Id, MyBase.ConnectionString)
                Return RetVal
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes only the SAT cancellation flag and date of an operation to the row identified by
        ''' OperacionInfo.BookId and Id.
        ''' </summary>
        Public Function UpdateStatusCanceladoOnSATCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                Dim RetVal As Integer
                Dim FieldList As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledonSAT", CStr(IIf(OperacionInfo.IsCancelledonSAT, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.eBoolean))
                FieldList.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, eBOOK.DataLayer.ModEnums.FieldType.eDate))

                ' No connection string is passed here, unlike in UpdateStatusComprobante.
                RetVal = eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, FieldList, Nothing, OperacionInfo.Id)
                Return RetVal
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks for a comprobante by series and OperationId across the most recent MesesConsulta
        ''' active CP books, none later than the current month. Returns the first match or Nothing.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
            Try
                Dim RetVal As CLS_ComprobanteInfo = Nothing
                ' A Nothing SerieName, or an OperationId of 0 or less, throws. An empty SerieName
                ' is accepted and matches only an empty FolioSeries.
                If Not IsNothing(SerieName) AndAlso OperationId > 0 Then
                    Dim cfds_bloq As String
                    Dim bloqSerie As String
                    ' The upper bound is the current month's book name, for example CP_Cfds202403.
                    bloqSerie = String.Format("{0}{1}{2}", m_BookNamePrefix, Now.Year.ToString("0000"), Now.Month.ToString("00"))
                    ' Names share a fixed width after the prefix, so des_bloq <= bound excludes
                    ' future months by string comparison. The shorter bare CP_Cfds also sorts
                    ' below the bound and can be picked. top(MesesConsulta) with cve_bloq desc
                    ' keeps the newest N books, e.g. MesesConsulta = 3 returns up to three books.
                    cfds_bloq = String.Format("select top({0}) b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq <= '{1}' and b.des_bloq like '{2}%' and b.estatus = 'A' order by b.cve_bloq desc", MesesConsulta, bloqSerie, m_BookNamePrefix)
                    Dim dtCfdsBooks As DataTable, dtResult As DataTable
                    dtCfdsBooks = SqlHelper.ExecuteDatatable(cfds_bloq, MyBase.ConnectionString, 90)
                    Dim sql As New Text.StringBuilder
                    If dtCfdsBooks IsNot Nothing AndAlso dtCfdsBooks.Rows.Count > 0 Then
                        For Each dxCfd As DataRow In dtCfdsBooks.Rows
                            If Not String.IsNullOrEmpty(dxCfd("tab_enc").ToString) Then
                                If Not String.IsNullOrEmpty(sql.ToString.Trim) Then sql.AppendLine("union all ")
                                ' OperationId is an Integer formatted into a quoted literal, so
                                ' only SerieName needs quote doubling.
                                sql.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), dxCfd("tab_enc").ToString.Trim, "FolioSeries", Replace(SerieName, "'", "''"), "OperationId", OperationId))
                            End If
                        Next dxCfd
                    End If
                    If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                        ' Both queries here use a timeout of 90, lower than the 600 used by the
                        ' UUID search.
                        dtResult = SqlHelper.ExecuteDatatable(sql.ToString, MyBase.ConnectionString, 90)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            RetVal = GetComprobante(dtResult.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
                Return RetVal
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Derives the target book from InvoiceDate and delegates the insert to CLS_ComprobanteDAO
        ''' inside the caller's transaction. Returns the DAO's result.
        ''' </summary>
        Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Try

                Dim RetVal As Integer
                Dim bookname As String
                Dim AnioDoc As String, mesDoc As String
                AnioDoc = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                ' Months below 10 get a leading zero, so July 2023 yields "2023" and "07" and the
                ' book CP_Cfds202307.
                mesDoc = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString))
                bookname = String.Format("{0}{1}{2}", m_BookNamePrefix, AnioDoc, mesDoc)

                Dim DBCP As New CLS_ComprobanteDAO
                RetVal = DBCP.Insert(ComprobanteInfo, bookname, Transaction)
                Return RetVal
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Looks up a comprobante by UUID only in the book for its InvoiceDate month. The match is
        ''' mapped and returned with the caller's ComprobanteBookId; Nothing is returned when no row
        ''' matches.
        ''' </summary>
        Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Try
                Dim RetVal As CLS_ComprobanteInfo = Nothing

                Dim AnioDoc As String, mesDoc As String, bookname As String
                AnioDoc = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                mesDoc = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString))
                bookname = String.Format("{0}{1}{2}", m_BookNamePrefix, AnioDoc, mesDoc)

                Dim bk As New eBOOK.DataLayer.CLS_Conf_Bloq With {
                    .ConnectionString = MyBase.ConnectionString
                }
                Dim bookid As Integer = bk.GetBookId(bookname)
                Dim b As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = MyBase.ConnectionString
                }
                ' The book name resolves to its header table; select * is used, so the table must
                ' expose every column GetComprobante(DataRow) reads unguarded.
                Dim TableHeaderName As String = b.GetHeaderTableName(bookname)
                ' ISNULL turns a null UUID into an empty string, so an empty UUID from the caller
                ' matches rows whose UUID is null.
                Dim sql As String = String.Format("select * from {0} where(num_doc>0)and(ISNULL(UUID, '')='{1}')", TableHeaderName, Replace(ComprobanteInfo.UUID, "'", "''"))
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(sql, MyBase.ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    RetVal = GetComprobante(row)
                    ' The book id on the mapped result is replaced by the caller's
                    ' ComprobanteBookId, discarding the cve_bloq read from the row.
                    RetVal.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return RetVal
            Catch ex As Exception
                ' Wraps the error with the method name and keeps the original as InnerException.
                Throw New Exception(String.Format("GetComprobanteByUUID: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Finds one comprobante by series and folio within a single monthly book. That book comes
        ''' from Fechafacturacion when supplied, otherwise from InvoiceDate.
        ''' </summary>
        Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
            Try
                Dim AnioDoc As String, mesDoc As String
                Dim bookname As String
                Dim RetVal As CLS_ComprobanteInfo = Nothing
                ' An omitted Date parameter holds the default Date value, so comparing with
                ' Nothing detects that no date was passed.
                If Fechafacturacion <> Nothing Then
                    AnioDoc = Format(Fechafacturacion.Year, "0#")
                    mesDoc = CStr(IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString))
                Else
                    AnioDoc = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    mesDoc = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString))
                End If
                bookname = String.Format("{0}{1}{2}", m_BookNamePrefix, AnioDoc, mesDoc)
                Dim bk As New eBOOK.DataLayer.CLS_Conf_Bloq With {
                    .ConnectionString = MyBase.ConnectionString
                }
                Dim bookid As Integer = bk.GetBookId(bookname)
                Dim b As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = MyBase.ConnectionString
                }
                Dim TableHeaderName As String = b.GetHeaderTableName(bookname)
                ' FolioSeries is compared through ISNULL so an empty series matches null.
                ' FolioNumber is compared as a quoted string, and top 1 keeps only one match.
                Dim sql As String = String.Format("select top 1 * from {0} where num_doc > 0 and (ISNULL(FolioSeries, '')='{1}') and(FolioNumber='{2}')", TableHeaderName, Replace(ComprobanteInfo.FolioSeries, "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"))
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(sql, MyBase.ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    RetVal = GetComprobante(row)
                    RetVal.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return RetVal
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Updates a comprobante through CLS_ComprobanteDAO in the caller's transaction, choosing
        ''' the book the same way as GetComprobanteBySerieFolio.
        ''' </summary>
        Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As Date = Nothing) As Integer
            Try

                Dim AnioDoc As String, mesDoc As String, bookname As String
                If Fechafacturacion <> Nothing Then
                    AnioDoc = Format(Fechafacturacion.Year, "0#")
                    mesDoc = CStr(IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString))
                Else
                    AnioDoc = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    mesDoc = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString))
                End If
                bookname = String.Format("{0}{1}{2}", m_BookNamePrefix, AnioDoc, mesDoc)
                ' If InvoiceDate's year is before 2010, the bare prefix book is used instead, even
                ' when Fechafacturacion was supplied.
                If ComprobanteInfo.InvoiceDate.Year < 2010 Then bookname = m_BookNamePrefix

                Dim comprobante As New CLS_ComprobanteDAO
                Return comprobante.Update(ComprobanteInfo, bookname, Transaction)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Finds a comprobante by series and folio in every active CP book, without narrowing by
        ''' date. A Nothing SerieName throws; the first row from the union is mapped.
        ''' </summary>
        Public Function GetComprobanteBySerieFolioCP(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
            Try
                Dim RetVal As CLS_ComprobanteInfo = Nothing
                If Not IsNothing(SerieName) Then
                    Dim cfds_bloq As String
                    cfds_bloq = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'CP_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    Dim dtCfdsBooks As DataTable, dtResult As DataTable

                    dtCfdsBooks = SqlHelper.ExecuteDatatable(cfds_bloq, MyBase.ConnectionString)

                    Dim sql As New Text.StringBuilder
                    If dtCfdsBooks IsNot Nothing AndAlso dtCfdsBooks.Rows.Count > 0 Then
                        For Each dxCfd As DataRow In dtCfdsBooks.Rows
                            If Not String.IsNullOrEmpty(dxCfd("tab_enc").ToString) Then
                                If Not String.IsNullOrEmpty(sql.ToString.Trim) Then sql.AppendLine("union all ")
                                'no se puede comparar fecha emision ya que se manda a la serie y folio de un comprobante que se facturo un dia que puede ser anterior
                                sql.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), dxCfd("tab_enc").ToString.Trim, "FolioSeries", Replace(SerieName, "'", "''"), "FolioNumber", Replace(FolioNumber, "'", "''")))

                            End If
                        Next
                    End If
                    If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                        dtResult = SqlHelper.ExecuteDatatable(sql.ToString, MyBase.ConnectionString)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            RetVal = GetComprobante(dtResult.Rows(0))
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
                Return RetVal
            Catch ex As Exception
                ' The logged and rethrown message carries the GetComprobanteBySerieFolio name, not
                ' this method's.
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Every book name in this class starts with this prefix: alone it names the base book, and
        ''' followed by a year and a two-digit month it names a monthly book.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "CP_Cfds"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction

        ''' <summary>
        ''' Exposes the prefix without an instance, for callers that need the base book name.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property
        Public Property Transaction() As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction
            Get
                Return _Transaction
            End Get
            Set(ByVal value As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction)
                _Transaction = value
            End Set
        End Property
        ''' <summary>
        ''' The property is typed String over a Shared Boolean field. Setting "True" or "False"
        ''' converts, other text fails the conversion, and reading returns "True" or "False". The
        ''' value is shared by all instances.
        ''' </summary>
        Public Property CanceloDocumento() As String
            Get
                Return m_CanceloDocumento
            End Get
            Set(ByVal value As String)
                m_CanceloDocumento = value
            End Set
        End Property
    End Class

End Namespace
