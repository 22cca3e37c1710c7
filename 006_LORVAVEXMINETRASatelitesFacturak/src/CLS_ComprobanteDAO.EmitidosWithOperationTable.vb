' Builds and runs dynamic T-SQL that lists the issued invoices of one month across the books found
' in dbCONF_BLOQ, each joined to caller-chosen columns of its operation row. Each public method
' first asks CLS_MAESTRA for header table names. It then builds optional branch and series filters
' from the current user's login, and reads dbCONF_BLOQ for the books named by the prefix alone or
' by the prefix plus year and month. A server-side cursor copies the month's generated operation
' rows into #FE_Operation, and per-book selects joined to it are appended to that same @sql batch,
' which drops the temp table and runs in a single exec. The 33 variants add client matching, a
' balance from a policy table in another database and a paid flag.
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.DataAccess.Foundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common
Imports LORVAVEX.PROCNASA

Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports CFDI40
Imports LORVAVEX.CRYPTOGRAPHY.Seguridad.Cryptography
Imports System.Net.Mail


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    Private Shared Function QuoteDatabaseName(ByVal name As String) As String
        If name Is Nothing Then name = String.Empty
        Return "[" & name.Replace("]", "]]").Replace("'", "''") & "]"
    End Function

    ''' <summary>
    ''' Returns one table with the month's issued invoices from all matching books. Each row carries
    ''' the FieldOperation columns of the operation row linked to it. FieldOperation is pasted
    ''' verbatim into the generated select list, so it must be a comma-separated column list that is
    ''' valid in every operation header table. Anio and Mes filter InvoiceDate of the operation
    ''' rows; invoice rows are then kept through the join to them.
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTable(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String) As DataTable
        Dim dtResultado As DataTable

        Try
            Dim strSQL1exceptacions As String
            Dim strSqlRawEnc As String
            Dim numBloques As Integer
            Dim DTS_Result As DataTable
            Dim Bloq As CLS_MAESTRA
            Dim filtroSerieMult As String

            Bloq = New CLS_MAESTRA
            Bloq.ConnectionString = ConnectionString

            ' The branch filter is only built when an eFact_UserSucursal table name is registered
            ' and the list read from it is not empty; only the count of that list is checked.
            ' Otherwise filtroSerieMult stays empty and no branch restriction is added.
            filtroSerieMult = String.Empty
            Dim _bookOperationUserSucursal As String = Bloq.GetHeaderTableName("eFact_UserSucursal")
            If (Not String.IsNullOrEmpty(_bookOperationUserSucursal)) Then
                Dim _UserSucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL()
                Dim l_oUserSucursal As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSucursalInfo) = _UserSucursalBAL.GetUserSucursal("0=0")
                If (l_oUserSucursal.Count > 0) Then
                    ' Every quote is doubled because this text is concatenated into a literal of
                    ' the outer batch. The login is quadrupled because it sits two literals deep:
                    ' O'Neil becomes O''''Neil here, O''Neil inside @sql and O'Neil in the
                    ' executed query. Both REPLACE forms are needed: for "Matriz, SA DE CV",
                    ' removing "SA DE CV" leaves "Matriz, ", while removing ", SA DE CV" leaves
                    ' "Matriz". Rows with no ExpedidoEn pass the filter.
                    filtroSerieMult = String.Format(" and (isNull(REPLACE(ExpedidoEn, ''SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR isNull(REPLACE(ExpedidoEn, '', SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR ExpedidoEn is null OR ExpedidoEn = '''') ", _bookOperationUserSucursal, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            Dim filtroSerieNoAsignadas As String = String.Empty
            ' Same pattern as the branch filter. When any series assignment exists, only invoices
            ' whose FolioSeries is assigned to the current login are kept. Under SQL IN rules,
            ' rows with a null FolioSeries are then excluded.
            Dim _bookOperationUserSerieNoAsign As String = Bloq.GetHeaderTableName("eFact_UserSerie")
            If (Not String.IsNullOrEmpty(_bookOperationUserSerieNoAsign)) Then
                Dim _UserSerieBALNoAsign As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                Dim USeriesNoAsign As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSerieInfo) = _UserSerieBALNoAsign.GetUserSerie("0=0")
                If (USeriesNoAsign.Count > 0) Then
                    filtroSerieNoAsignadas = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", _bookOperationUserSerieNoAsign, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            ' Format with "0#" pads to at least two digits. With prefix P, Anio 2024 and Mes 3,
            ' this gives P202403. The query then matches both the base book P and the monthly book
            ' P202403.
            strSqlRawEnc = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            ' Only books with estatus 'A' take part here.
            strSqlRawEnc = String.Format("where estatus = 'A' AND ((des_bloq='{0}')or(des_bloq='{1}'))", m_BookNamePrefix, strSqlRawEnc)
            strSQL1exceptacions = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", strSqlRawEnc)

            ' Each returned row is one book. Both loops below turn its cve_bloq into a header
            ' table name through CLS_MAESTRA.
            DTS_Result = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)

            strSQL1exceptacions = String.Empty
            numBloques = DTS_Result.Rows.Count
            Dim Contador As Integer = 1

            Dim subQ As String = String.Empty

            ' Builds the cursor source as a UNION over all books, for example " select
            ' OperationBookId from T1 ... union select OperationBookId from T2 ...". UNION removes
            ' duplicates, so each operation book is visited once even when several invoice books
            ' point to it. With no book rows, subQ stays empty and the cursor's FOR clause has no
            ' query.
            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))
                If String.IsNullOrEmpty(subQ) Then
                    subQ = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", strSqlRawEnc)
                Else
                    subQ = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", subQ, strSqlRawEnc)
                End If
            Next

            ' The cursor looks up each operation book's table in dbMAESTRA. The first one creates
            ' #FE_Operation through SELECT INTO, and later ones INSERT into it, so the @campos
            ' columns must line up across every operation table. The statements are only
            ' accumulated in @sql, not run. Because #FE_Operation is created inside exec(@sql), it
            ' exists only in that scope, so the readers and the drop must be appended to the same
            ' @sql. Mes and Anio are integers and are concatenated directly.
            strSQL1exceptacions = "declare @OperationBookId int " _
            & " declare @sql as nvarchar(max) " _
            & " Set @sql = '' " _
            & " declare @campos as varchar(max) " _
            & " declare @tabla as nvarchar(50) " _
            & " set @campos = '" & FieldOperation & "' " _
            & " declare #Cursor cursor local " _
            & " for " & subQ _
            & " open #Cursor " _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " while @@fetch_status=0 " _
            & " begin " _
            & " " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " _
            & " " & vbTab & "if @sql = '' " _
            & "     begin " _
            & " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "'  " _
            & "   End " _
            & "  Else" _
            & " begin " _
            & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "' End" _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " End" _
            & " close #Cursor " _
            & " deallocate #Cursor "

            ' The INNER JOIN keeps only invoices whose OperationBookId and OperationId match a
            ' copied operation row. Invoices with no link, or whose operation falls outside the
            ' month or the branch filter, drop out.
            Dim Joins As String = " INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))

                ' Every book gets the identical column list plus FE_Operation.*, so the UNION ALL
                ' branches have matching column counts. A null UUID is returned as an empty
                ' string.
                strSQL1exceptacions += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, ISNULL(tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) {2}' ", strSqlRawEnc, Joins, filtroSerieNoAsignadas)

                ' UNION ALL goes between selects only. With 3 books, Contador is 1 and 2 on the
                ' first two passes (3 > Contador), so the operator is added twice; on the third
                ' pass 3 > 3 is false, so nothing is added.
                strSQL1exceptacions &= IIf(numBloques > Contador, String.Format("set @sql = @sql + '{0} UNION ALL {0}' ", Chr(13) + Chr(10)), "")
                Contador += 1
            Next row
            ' The drop is part of the same dynamic batch, so the temp table disappears when exec
            ' finishes, whether or not any rows were read.
            strSQL1exceptacions += " set @sql = @sql + ' Drop Table #FE_Operation' "
            strSQL1exceptacions += " exec(@sql)"

            ' The whole script goes to the server in one call, and the union of the per-book
            ' selects comes back as a single table.
            dtResultado = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try

        Return dtResultado
    End Function


    Public Function GetComprobantesEmitidosWithOperationTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Dim dtResultado As DataTable

        Try
            Dim strSQL1exceptacions As String
            Dim strSqlRawEnc As String
            Dim numBloques As Integer
            Dim DTS_Result As DataTable
            Dim Bloq As CLS_MAESTRA
            Dim poliza As String

            Bloq = New CLS_MAESTRA
            Bloq.ConnectionString = ConnectionString

            ' These header table names fill the {2} (policy) and {1} (client) placeholders of the
            ' per-book select.
            poliza = Bloq.GetHeaderTableName("ePoliza")

            Dim cliente = Bloq.GetHeaderTableName("eClient")

            Dim _SerieBal7 As New CLS_SerieBAL
            Dim series As String = _SerieBal7.GetSeriesNotasCreditoQueryPart()
            ' The extra text from GetSeriesNotasCreditoQueryPart is inserted inside the
            ' parentheses, next to the two SerieReferencia alternatives. Quotes are doubled
            ' because this text ends up inside @sql.
            Dim filtroSeriesNotaCredito As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", series)

            Dim filtroSerieMult As String = String.Empty
            Dim _bookOperationUserSucursal As String = Bloq.GetHeaderTableName("eFact_UserSucursal")
            If (Not String.IsNullOrEmpty(_bookOperationUserSucursal)) Then
                Dim _UserSucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL()
                Dim l_oUserSucursal As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSucursalInfo) = _UserSucursalBAL.GetUserSucursal("0=0")
                If (l_oUserSucursal.Count > 0) Then
                    filtroSerieMult = String.Format(" and (isNull(REPLACE(ExpedidoEn, ''SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR isNull(REPLACE(ExpedidoEn, '', SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR ExpedidoEn is null OR ExpedidoEn = '''') ", _bookOperationUserSucursal, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            Dim filtroSerieNoAsignadas As String = String.Empty
            Dim _bookOperationUserSerieNoAsign As String = Bloq.GetHeaderTableName("eFact_UserSerie")
            If (Not String.IsNullOrEmpty(_bookOperationUserSerieNoAsign)) Then
                Dim _UserSerieBALNoAsign As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                Dim USeriesNoAsign As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSerieInfo) = _UserSerieBALNoAsign.GetUserSerie("0=0")
                If (USeriesNoAsign.Count > 0) Then
                    filtroSerieNoAsignadas = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", _bookOperationUserSerieNoAsign, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            strSqlRawEnc = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            strSqlRawEnc = String.Format("where estatus = 'A' AND ((des_bloq='{0}')or(des_bloq='{1}'))", m_BookNamePrefix, strSqlRawEnc)
            strSQL1exceptacions = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", strSqlRawEnc)

            DTS_Result = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)

            strSQL1exceptacions = String.Empty
            numBloques = DTS_Result.Rows.Count
            Dim Contador As Integer = 1
            ' This is the header table of the base book. Books resolving to it, compared ignoring
            ' case, are skipped in the select loop, so only the other books produce invoice rows.
            Dim _maestraMaster As String = Bloq.GetHeaderTableName(m_BookNamePrefix)
            ' This table is left-joined by UUID to add MotivoSAT and FolioSustitucion.
            Dim supercustomBookPolizaCanc As String = Bloq.GetHeaderTableName("eFactCancelacion")

            Dim subQ As String = String.Empty

            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))
                If String.IsNullOrEmpty(subQ) Then
                    subQ = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", strSqlRawEnc)
                Else
                    subQ = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", subQ, strSqlRawEnc)
                End If
            Next

            ' Besides the fixed policy columns, FolioNumber is also copied into #FE_Operation.
            ' @camposS holds the FE_Operation column list that the grouped select needs in its
            ' GROUP BY.
            strSQL1exceptacions = "declare @OperationBookId int " _
            & " declare @sql as nvarchar(max) " _
            & " Set @sql = '' " _
            & " declare @campos as varchar(max) " _
            & " declare @camposS as varchar(max) " _
            & " declare @tabla as nvarchar(50) " _
            & " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, cxcFolioPolizaCanc as cxcFolioPolizaCanc," & FieldOperation & "' " _
            & " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc" & CamposSimples & "' " _
            & " declare #Cursor cursor local " _
            & " for " & subQ _
            & " open #Cursor " _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " while @@fetch_status=0 " _
            & " begin " _
            & " " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " _
            & " " & vbTab & "if @sql = '' " _
            & "     begin " _
            & " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "'  " _
            & "   End " _
            & "  Else" _
            & " begin " _
            & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "' End" _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " End" _
            & " close #Cursor " _
            & " deallocate #Cursor "

            ' Wraps the readers and the drop in IF OBJECT_ID(...) ... END (closed at the end of
            ' the batch). They only run when the cursor actually created #FE_Operation.
            strSQL1exceptacions += " set @sql = @sql + ' IF OBJECT_ID(''tempdb..#FE_Operation'') IS NOT NULL BEGIN'  "


            Dim Joins As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))

                ' String.Compare with ignoreCase True returns 0 for names that differ only in
                ' letter case, so the base book's header table is left out regardless of casing.
                If String.Compare(strSqlRawEnc, _maestraMaster, True) <> 0 Then

                    If strSqlRawEnc = _maestraMaster Then
                        strSQL1exceptacions += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT, tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", strSqlRawEnc, Joins, filtroSerieNoAsignadas)
                    Else

                        ' Picks the client by RFC. When IDCliente is null or 0, it takes the
                        ' matching client with the highest cvectacontable; otherwise, the one
                        ' whose num_doc equals IDCliente. Policy lines of that account whose
                        ' numreferencia equals the invoice FolioNumber are summed: cargo 1000 and
                        ' credito 400+600 give Saldo 0, so Liquidado is 1. GROUP BY lists every
                        ' returned non-aggregate column, including each FE_Operation column
                        ' through @CamposS. Missing any of them makes the dynamic query fail.
                        strSQL1exceptacions += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*, isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as Liquidado, efact.MotivoSAT, efact.FolioSustitucion " _
                        & " from {0} tbl " _
                        & " left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and " _
                        & " cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) " & vbCrLf & _
                                            "                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end ) " _
                        & " LEFT OUTER JOIN " & QuoteDatabaseName(BaseDatos) & ".[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  tbl.FolioNumber=ep.numreferencia and ep.num_doc > 0 " & filtroSeriesNotaCredito _
                        & "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId ) " _
                        & "LEFT OUTER JOIN {4} efact  On efact.UUID = tbl.UUID " _
                        & "where (tbl.num_doc>0) {3} " _
                        & "group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent," _
                        & " tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," _
                        & "FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ',FE_Operation.FolioNumber, eFact.MotivoSAT, eFact.FolioSustitucion'",
                        strSqlRawEnc, cliente, poliza, filtroSerieNoAsignadas, supercustomBookPolizaCanc)
                    End If

                    Contador += 1

                End If

            Next row
            ' The drop and the END closing the IF are appended in this order so that the drop
            ' stays inside the guarded block.
            strSQL1exceptacions += " set @sql = @sql + ' Drop Table #FE_Operation' "
            strSQL1exceptacions += " set @sql = @sql + ' END' "
            strSQL1exceptacions += " exec(@sql)"

            dtResultado = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)

        Catch ex As Exception
            ' Rethrows the caught exception without changing its stack trace.
            Throw
        End Try

        Return dtResultado
    End Function

    ''' <summary>
    ''' Same result shape as the 33 method, with these differences. dbCONF_BLOQ is read without the
    ''' status filter, and no cancellation table is joined. Liquidado is tested on the balance
    ''' rounded to two decimals, and the selects are not guarded by the OBJECT_ID check. The query
    ''' only runs when the last book's header table has rows; otherwise the method returns Nothing.
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTable33NC(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Dim dtResultado As DataTable = Nothing

        Try
            Dim strSQL1exceptacions As String
            Dim strSqlRawEnc As String
            Dim numBloques As Integer
            Dim DTS_Result As DataTable
            Dim Bloq As CLS_MAESTRA
            Dim poliza As String

            Bloq = New CLS_MAESTRA
            Bloq.ConnectionString = ConnectionString

            poliza = Bloq.GetHeaderTableName("ePoliza")

            Dim cliente = Bloq.GetHeaderTableName("eClient")

            Dim _SerieBal7 As New CLS_SerieBAL
            Dim series As String = _SerieBal7.GetSeriesNotasCreditoQueryPart()
            Dim filtroSeriesNotaCredito As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", series)

            Dim filtroSerieMult As String = String.Empty
            Dim _bookOperationUserSucursal As String = Bloq.GetHeaderTableName("eFact_UserSucursal")
            If (Not String.IsNullOrEmpty(_bookOperationUserSucursal)) Then
                Dim _UserSucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL()
                Dim l_oUserSucursal As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSucursalInfo) = _UserSucursalBAL.GetUserSucursal("0=0")
                If (l_oUserSucursal.Count > 0) Then
                    filtroSerieMult = String.Format(" and (isNull(REPLACE(ExpedidoEn, ''SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR isNull(REPLACE(ExpedidoEn, '', SA DE CV'',''''),'''') in (select sucursal from {0} where AsignadoAUsuario=''{1}'') OR ExpedidoEn is null OR ExpedidoEn = '''') ", _bookOperationUserSucursal, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            Dim filtroSerieNoAsignadas As String = String.Empty
            Dim _bookOperationUserSerieNoAsign As String = Bloq.GetHeaderTableName("eFact_UserSerie")
            If (Not String.IsNullOrEmpty(_bookOperationUserSerieNoAsign)) Then
                Dim _UserSerieBALNoAsign As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                Dim USeriesNoAsign As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSerieInfo) = _UserSerieBALNoAsign.GetUserSerie("0=0")
                If (USeriesNoAsign.Count > 0) Then
                    filtroSerieNoAsignadas = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", _bookOperationUserSerieNoAsign, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            strSqlRawEnc = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            ' Without the estatus = 'A' condition, books of any status take part here.
            strSqlRawEnc = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, strSqlRawEnc)
            strSQL1exceptacions = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", strSqlRawEnc)

            DTS_Result = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)

            strSQL1exceptacions = String.Empty
            numBloques = DTS_Result.Rows.Count
            Dim Contador As Integer = 1
            Dim _maestraMaster As String = Bloq.GetHeaderTableName(m_BookNamePrefix)

            Dim subQ As String = String.Empty

            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))
                If String.IsNullOrEmpty(subQ) Then
                    subQ = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", strSqlRawEnc)
                Else
                    subQ = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", subQ, strSqlRawEnc)
                End If
            Next

            strSQL1exceptacions = "declare @OperationBookId int " _
            & " declare @sql as nvarchar(max) " _
            & " Set @sql = '' " _
            & " declare @campos as varchar(max) " _
            & " declare @camposS as varchar(max) " _
            & " declare @tabla as nvarchar(50) " _
            & " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, cxcFolioPolizaCanc as cxcFolioPolizaCanc," & FieldOperation & "' " _
            & " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc" & CamposSimples & "' " _
            & " declare #Cursor cursor local " _
            & " for " & subQ _
            & " open #Cursor " _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " while @@fetch_status=0 " _
            & " begin " _
            & " " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " _
            & " " & vbTab & "if @sql = '' " _
            & "     begin " _
            & " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "'  " _
            & "   End " _
            & "  Else" _
            & " begin " _
            & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla " _
            & " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & filtroSerieMult & "' End" _
            & " fetch #Cursor " _
            & " into @OperationBookId " _
            & " End" _
            & " close #Cursor " _
            & " deallocate #Cursor "

            Dim Joins As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each row As DataRow In DTS_Result.Rows

                strSqlRawEnc = Bloq.GetHeaderTableName(CInt(row("cve_bloq")))

                If String.Compare(strSqlRawEnc, _maestraMaster, True) <> 0 Then

                    If strSqlRawEnc = _maestraMaster Then
                        strSQL1exceptacions += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT, tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", strSqlRawEnc, Joins, filtroSerieNoAsignadas)
                    Else
                        ' Liquidado tests the balance rounded to 2 decimals while Saldo keeps the
                        ' exact value. A residual of 0.004 rounds to 0.00, so Liquidado is 1 and
                        ' Saldo still shows 0.004. A residual of 0.006 rounds to 0.01, so
                        ' Liquidado is 0.
                        strSQL1exceptacions += String.Format(
"set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull( round(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)),2), 0)=0 then 1 else 0 end) as bit) as Liquidado from {0} tbl " _
& " left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and " _
& " cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) " & vbCrLf & _
                        "                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end ) " _
& " LEFT OUTER JOIN " & QuoteDatabaseName(BaseDatos) & ".[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  tbl.FolioNumber=ep.numreferencia and ep.num_doc > 0 " & filtroSeriesNotaCredito _
& "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId ) " _
& "where (tbl.num_doc>0) {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent," _
& " tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," _
& "FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ',FE_Operation.FolioNumber'",
                        strSqlRawEnc, cliente, poliza, filtroSerieNoAsignadas)
                    End If

                    Contador += 1
                End If
            Next row
            strSQL1exceptacions += " set @sql = @sql + ' Drop Table #FE_Operation' "
            strSQL1exceptacions += " exec(@sql)"

            ' After the loop, strSqlRawEnc holds the header table name of the last book row
            ' visited. The main query only runs when that table has at least one row; otherwise
            ' dtResultado keeps its initial Nothing.
            Dim queryRawEnc = "select * from " & strSqlRawEnc & ""
            Dim resu = ExecuteDatatable(queryRawEnc, Nothing, Nothing)
            If resu.Rows.Count > 0 Then
                dtResultado = ExecuteDatatable(strSQL1exceptacions, Nothing, Nothing)
            End If

        Catch ex As Exception
            Throw
        End Try

        Return dtResultado
    End Function
End Class
