' Reads and updates invoice records kept in per-book header tables, whose physical names
' CLS_MAESTRA.GetHeaderTableName resolves from a book name or numeric book key before each query.
' The single-book methods build one SQL statement with String.Format and run it through SqlHelper.
' The cancelled-invoice methods first list the active books in dbCONF_BLOQ whose description
' starts with m_BookNamePrefix, then join one SELECT per book with UNION. Series and branch
' filters apply only when the eFact_UserSerie and eFact_UserSucursal mappings resolve to tables
' that hold rows, and they compare against gUsuario.Login. Text values placed in SQL have their
' single quotes doubled first.
Imports System.Data.SqlTypes
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Partial Public Class CLS_ComprobanteDAO
	Inherits CLS_BaseDataObject

#Region " GetComprobantesTable2 "

    Public Function GetComprobantesTable2(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable
        Try

            '-- Obtener mapeo de tablas 
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' The resolved table name goes into FROM verbatim, while the three filter values get
            ' their quotes doubled.
            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)

            ' TypeDescription is sliced from the CFDXML text: with p the start of
            ' TipoDeComprobante=" (19 characters), RIGHT keeps the LEN - p - 18 characters after
            ' its quote, and SUBSTRING from 0 keeps those before the next quote, so
            ' TipoDeComprobante="I" gives I. MetodoPago is blank for type T. Otherwise it slices
            ' after FORMAPAGO= (10 characters, where offset 10 also skips the opening quote) for
            ' Version 3.3 or 4.0, or after METODODEPAGO=" (14 characters, offset 13) for other
            ' versions, up to a quote followed by a space.
            Return SqlHelper.ExecuteDatatable( _
                String.Format("SELECT NUM_DOC,FHA_ALTA,SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) AS TypeDescription,FolioSeries,FolioNumber,InvoiceDate,UUID,EmisorRFC,EmisorName," & _
                  "CASE WHEN SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) = 'T' THEN '' ELSE " & _
                  "SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN 10 ELSE 13 END)),0," & _
                         " PATINDEX('%"" %',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN 10 ELSE 13 END)))) " & _
                  "END AS MetodoPago ,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,Moneda,DocSap,MonSap,ImporteSap,CASE WHEN (ISNULL(ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,EstatusSat,FechaActualizacionSat,FhaInicialXML,EstatusIniSat,ListaNegra,USUARIO,Version,CVE_BLOQ as BookId, Email, EmisorClave, Referencia, IsInZalrevik ,(cast(0 as bit)) as Complementos" &
                  " FROM {0} A where num_doc>0 and InvoiceDate>=CONVERT(DATETIME,'{1}',103) and InvoiceDate<=CONVERT(DATETIME,'{2}',103) and USUARIO = (CASE WHEN '{3}' = 'Todos' THEN USUARIO ELSE '{3}' END) and SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) <> 'P' ORDER BY InvoiceDate ", header, Replace(fini, "'", "''"), Replace(ffin, "'", "''"), Replace(usr, "'", "''")),
                  ConnectionString, 9999
            )
        Catch ex As Exception
        End Try
        ' Reached only when the query throws, so callers get Nothing instead of a table.
        Return Nothing
    End Function

    ''' <summary>
    ''' Flips ValInterna for the row with num_doc Id. A NULL value becomes 1, since NULL = 1
    ''' is unknown and the ELSE branch is taken.
    ''' </summary>
    Public Function UpdateValInterna(ByVal Book_Name As String, ByVal Id As Integer) As Boolean
        Try
            '-- Obtener mapeo de tablas 
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)

            ' Matches on num_doc only, so every row with that number is flipped. Calling twice
            ' brings 1 and 0 back to where they started, but a NULL becomes 1 and then 0.
            SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET ValInterna = (CASE WHEN ValInterna = 1 THEN 0 ELSE 1 END) where num_doc={1}", header, Id),
                  ConnectionString
            )
            Return True
        Catch ex As Exception
        End Try
        ' Nothing converts to False for a Boolean result, so any error reaches the caller as
        ' False.
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the three SAP values as quoted text into every row whose UUID equals the given one.
    ''' When no row matches, nothing changes and True is still returned; errors give False.
    ''' </summary>
    Public Function UpdateSAP(ByVal Book_Name As String, ByVal UUID As String, ByVal DocSAP As String, ByVal MonSAP As String, ByVal ImporteSAP As String) As Boolean
        Try
            '-- Obtener mapeo de tablas 
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)

            ' Placeholder numbers differ from argument order: {1} is UUID and {2} to {4} are
            ' DocSAP, MonSAP and ImporteSAP.
            SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET DocSAP = '{2}', MonSAP = '{3}', ImporteSAP = '{4}' where UUID='{1}'", header, Replace(UUID, "'", "''"), Replace(DocSAP, "'", "''"), Replace(MonSAP, "'", "''"), Replace(ImporteSAP, "'", "''")),
                  ConnectionString
            )
            Return True
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores Comment in the Observaciones column of the row with num_doc Id. True means the
    ''' statement ran, not that a row matched; any error yields False.
    ''' </summary>
    Public Function UpdateComentario(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Try
            '-- Obtener mapeo de tablas 
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)

            SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET Observaciones = '{1}' where num_doc={2}", header, Replace(Comment, "'", "''"), Id),
                  ConnectionString
            )
            Return True
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the UpdateComentario pattern, but the Comment text goes into the Referencia column.
    ''' </summary>
    Public Function UpdateReferencia(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Try
            '-- Obtener mapeo de tablas 
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)

            SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET Referencia = '{1}' where num_doc={2}", header, Replace(Comment, "'", "''"), Id),
                  ConnectionString
            )
            Return True
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Lists a book's rows with num_doc above zero for one calendar month, compared through YEAR
    ''' and MONTH of InvoiceDate. Unlike the region above, errors reach the caller.
    ''' </summary>
    Public Function GetComprobantesTableEx(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
            .ConnectionString = ConnectionString
        }
        Try


            Dim header As String = MaestraDAO.GetHeaderTableName(Book_Name)
            ' A non-empty name for Digital_Documentos switches to the query from
            ' GetSpecialQueryForDigitalizer. An empty name keeps the plain column list below.
            Dim dheader As String = MaestraDAO.GetHeaderTableName("Digital_Documentos")


            Dim sqlstr As String
            If dheader = String.Empty Then
                sqlstr = String.Format("select CVE_BLOQ, NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,EmisorClave, EmisorRFC, EmisorName, ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled, NoControl,CVE_BLOQ as BookId, Moneda, Paridad" & _
                                          " from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", header, Anio.ToString, Mes.ToString)
            Else
                ' Arguments are passed by position as header table, digital table, year, month, so
                ' that order must be kept.
                sqlstr = GetSpecialQueryForDigitalizer(New String() {header, dheader, Anio.ToString, Mes.ToString})
            End If
            Return SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads every column of the monthly book named m_BookNamePrefix plus the year digits and the
    ''' zero-padded month, so Mes = 7 appends 07. BookId repeats CVE_BLOQ under that alias.
    ''' </summary>
    Public Function GetComprobantesEmitidosByMesTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            Dim MaestraDAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim header As String = MaestraDAO.GetHeaderTableName(m_BookNamePrefix & Format(Anio, "####") & Format(Mes, "0#"))

            Return SqlHelper.ExecuteDatatable(
                String.Format("select *,CVE_BLOQ as BookId from {0} where (num_doc>0);", header),
                ConnectionString
            )
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns rows with isCancelled = 1 and num_doc above zero from every active prefixed book,
    ''' combined with UNION, which also removes duplicate rows. Errors are written to the console
    ''' and rethrown as a new exception whose message starts with the method name.
    ''' </summary>
    Public Function GetComprobantesCanceladosTable() As DataTable
        Dim str As String, sf As String, t_bloq As Int32, c_bloq As Integer, count_bloq As Integer
        Dim cancel_bloqs_original As DataTable
        Try
            Dim gntrBAL As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' Se usarán para saber si se filtra por Sucursal.
            Dim useSucursales As Boolean = False
            ' Branch filtering is turned on only when eFact_UserSucursal maps to a table and the
            ' branch listing under the always-true condition 0=0 returns at least one row. The
            ' series check below uses the same rule.
            Dim tbl_UserSucursal As String = gntrBAL.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(tbl_UserSucursal) Then
                useSucursales = (New BusinessLayer.CLS_UserSucursalBAL).GetUserSucursal("0=0").Count > 0
            End If
            ' Se usarán para saber si se filtra por Serie.
            Dim useSeries As Boolean = False
            Dim tbl_UserSerie As String = gntrBAL.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(tbl_UserSerie) Then
                useSeries = (New BusinessLayer.CLS_UserSerieBAL).GetUserSerie("0=0").Count > 0
            End If

            ' Only books with estatus 'A' are read. LIKE with a trailing % includes any book whose
            ' description merely begins with the prefix.
            str = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            cancel_bloqs_original = SqlHelper.ExecuteDatatable(str, ConnectionString)

            str = ""
            sf = "UNION"
            c_bloq = cancel_bloqs_original.Rows.Count
            count_bloq = 1
            For Each row As DataRow In cancel_bloqs_original.Rows
                t_bloq = CType(row("cve_bloq"), Integer)
                ' GetHeaderTableName is given the numeric book key here rather than a book name.
                Dim header As String = gntrBAL.GetHeaderTableName(t_bloq)

                ' UNION pairs columns by position, so all four branches must list the same columns
                ' in the same order; a column added to one must be added to all. The series filter
                ' keeps FolioSeries values assigned to the login, and the branch filter keeps
                ' EmisorName values that are the login's branches.
                If useSeries Then
                    If useSucursales Then
                        str &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber,tbl.UUID,tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, tbl.NoControl, tbl.CVE_BLOQ as BookId, tbl.OperationType, tbl.Moneda, tbl.Paridad, tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}') and tbl.EmisorName in (select Sucursal from {3} where AsignadoAUsuario='{2}')", _
                                                header, tbl_UserSerie, Replace(gUsuario.Login, "'", "''"), tbl_UserSucursal)

                    Else
                        str &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber,tbl.UUID,tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, tbl.NoControl, tbl.CVE_BLOQ as BookId, tbl.OperationType, tbl.Moneda, tbl.Paridad, tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}')", _
                                                header, tbl_UserSerie, Replace(gUsuario.Login, "'", "''"))
                    End If
                Else
                    If useSucursales Then
                        str &= String.Format("select tbl.CVE_BLOQ, tbl.NUM_DOC, tbl.FHA_ALTA, tbl.USUARIO, tbl.ULTIMOUSR, tbl.Email, tbl.FolioSeries, tbl.FolioNumber,  tbl.UUID, tbl.FechaTimbrado, tbl.FolioApprovalYear, tbl.FolioApprovalNumber, tbl.InvoiceDate, tbl.ReceptorRFC, tbl.ReceptorName, tbl.SubTotal, tbl.Descuento, tbl.IVA, tbl.IvaRetenido, tbl.IsrRetenido, tbl.Total, tbl.isSent, tbl.isCancelled, tbl.CancelledOn,  tbl.NoControl,  tbl.CVE_BLOQ as BookId,  tbl.OperationType,  tbl.Moneda,  tbl.Paridad,  tbl.CancelledOnSAT, IsNull( tbl.IsCancelledSAT,0) As IsCancelledSAT,  tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.EmisorName in (select Sucursal from {1} where AsignadoAUsuario='{2}')", _
                                                header, tbl_UserSucursal, Replace(gUsuario.Login, "'", "''"))
                    Else
                        str &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID, tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, tbl.NoControl, tbl.CVE_BLOQ as BookId, tbl.OperationType, tbl.Moneda, tbl.Paridad, tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, tbl.Departamento, tbl.MotivoSAT,tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1)", _
                                                header)

                    End If
                End If

                ' UNION goes after every block except the last. With three books, count_bloq runs
                ' 1, 2, 3, and the test 3 > count_bloq holds only for the first two.
                str &= IIf(c_bloq > count_bloq, String.Format("{0} {1} {0}", vbCrLf, sf), "")
                count_bloq += 1
            Next

            Return SqlHelper.ExecuteDatatable(str, ConnectionString, 999)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesCanceladosTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns cancelled rows from every active book together with the ExpedidoEn value of the
    ''' operation each row points to through OperationBookId and OperationId. It also adds MotivoSAT
    ''' and FolioSustitucion from the eFactCancelacion table, matched by UUID. A cursor in one T-SQL
    ''' batch gathers the referenced operations into #FE_Operation, then each book's SELECT is
    ''' appended to the same dynamic string, which runs once.
    ''' </summary>
    Public Function GetComprobantesCanceladosTableSS() As DataTable
        Dim str As String, sf As String
        Dim t_bloq As Int32, c_bloq As Integer, count_bloq As Integer
        Dim res As DataTable = Nothing
        Dim sett As String
        Try
            Dim gntrBAL As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' Se usarán para saber si se filtra por Sucursal.
            Dim useSucursales As Boolean = False
            Dim tbl_UserSucursal As String = gntrBAL.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(tbl_UserSucursal) Then
                useSucursales = (New BusinessLayer.CLS_UserSucursalBAL).GetUserSucursal("0=0").Count > 0
            End If
            ' Se usarán para saber si se filtra por Serie.
            Dim useSeries As Boolean = False
            Dim tbl_UserSerie As String = gntrBAL.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(tbl_UserSerie) Then
                useSeries = (New BusinessLayer.CLS_UserSerieBAL).GetUserSerie("0=0").Count > 0
            End If

            Dim tbl As Object = "eFactCancelacion"
            ' The cancellation table name is resolved once and reused in every book's join.
            Dim tbl_Canc As String = gntrBAL.GetHeaderTableName(tbl)

            str = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            Dim cancel_bloq As DataTable = ExecuteDatatable(str, Nothing, Nothing)

            str = ""
            sf = "UNION"
            c_bloq = cancel_bloq.Rows.Count
            count_bloq = 1
            Dim campos As String = ""
            For Each row As DataRow In cancel_bloq.Rows
                t_bloq = CType(row("cve_bloq"), Integer)
                Dim header As String = gntrBAL.GetHeaderTableName(t_bloq)

                ' campos becomes one query of the distinct non-null OperationBookId values across
                ' all books. The union keeps a key that several books reference to a single row,
                ' and the query feeds the cursor declared below.
                If campos = "" Then
                    campos = String.Format(" select OperationBookId from {0} where operationbookid is not null  group by OperationBookId ", header)
                Else
                    campos = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null  group by OperationBookId ", campos, header)
                End If

            Next
            ' Everything touching #FE_Operation is added to @sql and run by one exec at the end,
            ' because a temporary table created inside dynamic SQL is dropped when that exec
            ' finishes.
            str = "declare @OperationBookId int "
            str &= " declare @sql as nvarchar(max) "
            str &= " Set @sql = '' "
            str &= " declare @campos as varchar(max) "
            str &= " declare @tabla as nvarchar(50) "
            ' Only ExpedidoEn is copied from each operation table besides the two keys.
            str &= " set @campos = ' ExpedidoEn ' "
            str &= " declare #Cursor cursor local "
            str &= " for "
            str &= campos
            str &= " open #Cursor "
            str &= " fetch #Cursor "
            str &= " into @OperationBookId "
            str &= " while @@fetch_status=0 "
            str &= " begin "
            ' dbMAESTRA supplies the table name in tab_enc for each referenced book key.
            str &= " select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            ' The first operation table creates #FE_Operation with SELECT INTO, and later ones
            ' append with INSERT, so every operation table must yield the same columns.
            str &= " if @sql = '' "
            str &= "     begin "
            If useSucursales Then
                ' The login is quoted twice over: each ' becomes '''' here, which is read as ''
                ' when the batch literal fills @sql and as ' when @sql runs. A login a'b therefore
                ' reaches the final query as 'a''b'.
                str &= " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 " & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", tbl_UserSucursal, Replace(gUsuario.Login, "'", "''''")) & "'"

            Else
                str &= " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 '"

            End If
            str &= "     End"
            str &= "   Else begin "
            If useSucursales Then
                str &= "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 " & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", tbl_UserSucursal, Replace(gUsuario.Login, "'", "''''")) & "'"

            Else
                str &= "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 '"

            End If

            str &= " End"
            str &= " fetch #Cursor "
            str &= " into @OperationBookId "
            str &= " End"
            str &= " close #Cursor "
            str &= " deallocate #Cursor "
            For Each row As DataRow In cancel_bloq.Rows
                t_bloq = CType(row("cve_bloq"), Integer)
                Dim header As String = gntrBAL.GetHeaderTableName(t_bloq)
                ' Inner-joining on both operation keys drops any cancelled row whose operation is
                ' not in #FE_Operation. The left join to the cancellation table leaves MotivoSAT
                ' and FolioSustitucion NULL when no UUID matches.
                sett = String.Format(" INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId LEFT OUTER JOIN {0} efact On efact.UUID = tbl.UUID" & vbCrLf & vbCrLf, tbl_Canc)


                ' Both branches must keep the same columns because the per-book SELECTs are
                ' combined with UNION. FE_Operation.* adds the temporary table's columns to each
                ' one, and the series filter uses the doubly quoted login as above.
                If useSeries Then
                    str &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* ,efact.MotivoSAT, efact.FolioSustitucion from {0} tbl {3} where (tbl.num_doc>0) and tbl.iscancelled=1 and tbl.FolioSeries in (select us.serie from {1} us where us.asignadoausuario=''{2}'') ' ", header, tbl_UserSerie, Replace(gUsuario.Login, "'", "''''"), sett)
                Else
                    str &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,efact.MotivoSAT, efact.FolioSustitucion from {0} tbl {1} where (tbl.num_doc>0) and tbl.iscancelled=1 ' ", header, sett)
                End If
                ' The UNION separator is added inside @sql between blocks, using the same counter
                ' test as GetComprobantesCanceladosTable.
                str &= IIf(c_bloq > count_bloq, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, sf), "")
                count_bloq += 1
            Next
            str &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            str &= " exec(@sql)"
            Try
                ' A failure here is rethrown as a new exception that carries only the database
                ' message.
                res = ExecuteDatatable(str, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format(" {0}", ex.Message))
            End Try

            Return res

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns rows from every active prefixed book that are cancelled and have a non-empty UUID
    ''' but are not yet marked cancelled at SAT. Errors are written to the console and rethrown with
    ''' a prefixed message.
    ''' </summary>
    Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable
        Dim str As String, sf As String, t_bloq As Int32, c_bloq As Integer, count_bloq As Integer
        Dim cancel_bloqs_original As DataTable
        Try

            str = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            cancel_bloqs_original = SqlHelper.ExecuteDatatable(str, ConnectionString)

            str = ""
            sf = "UNION"
            c_bloq = cancel_bloqs_original.Rows.Count
            count_bloq = 1
            For Each row As DataRow In cancel_bloqs_original.Rows
                t_bloq = CType(row("cve_bloq"), Integer)
                ' A new CLS_MAESTRA is built for each book here; it only supplies that book's
                ' table name.
                Dim gntrBAL As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim header As String = gntrBAL.GetHeaderTableName(t_bloq)

                ' The explicit IS NULL test is needed because NULL <> 1 is unknown and would drop
                ' rows never checked with SAT. UUID <> '' also excludes NULL UUIDs, since that
                ' comparison is unknown too.
                str &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, FechaTimbrado,FolioApprovalYear,FolioApprovalNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled,CancelledOn, IsCancelledSAT, CancelledOnSAT, NoControl, CVE_BLOQ as BookId, OperationType, Moneda, Paridad, Departamento FROM {0} WHERE (num_doc>0) AND (isCancelled=1) AND (UUID <> '') AND (isCancelledSAT Is Null or isCancelledSAT <> 1)", header)


                ' The separator rule matches the other UNION builders: every block but the last is
                ' followed by UNION.
                str &= IIf(c_bloq > count_bloq, String.Format("{0} {1} {0}", vbCrLf, sf), "")
                count_bloq += 1
            Next

            Return SqlHelper.ExecuteDatatable(str, ConnectionString, 999)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesCanceladosTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
