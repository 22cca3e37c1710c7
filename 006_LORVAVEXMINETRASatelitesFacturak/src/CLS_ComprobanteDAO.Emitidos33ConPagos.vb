' Reads a client's emitted invoices with their accounting balances and linked payment receipts,
' finds documents related to one invoice UUID, sets a paid flag and checks whether a purchase
' order exists. The two query methods each open their own SqlConnection and send several
' multi-statement T-SQL batches through it. They keep that one connection because a later batch
' reads session temp tables that the earlier batch left behind. Book header tables are found at
' run time and merged with UNION into a temp table, and other table names come from CLS_MAESTRA
' lookups. Results come back as DataSets whose tables are linked by DataRelations created without
' constraints.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml.XPath
Imports LORVAVEX.PROCNASA.EXCEPTIONS
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Mod_Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common.Constancia
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common.Addenda
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common.OperationMain
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.OperationMain
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns DataSet "Comp" with table "Compr" (the client's invoices with SALDO and LIQUIDADO)
    ''' and table "Pag" (payment receipts that settle those invoices). The invoices are staged in
    ''' #Temp_Comprobantes by the first batch, and the second batch reads that table back.
    ''' </summary>
    Public Function GetComprobantesEmitidos33ConPagos(ByVal ClientRFC As String _
                                         , EbookDataBase As String) As DataSet
        ' Both SqlHelper calls below get this one open connection, so they share a session, and
        ' #Temp_Comprobantes from the first batch is still visible to the second.
        Dim ConnectionTmp As New SqlConnection(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
        ConnectionTmp.Open()
        Try

            ' Physical table names are resolved by logical key. The client, folio-series,
            ' operation-type and payment tables below are all looked up the same way.
            Dim ClientTable As Object = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Dim FoliosTable As String = New CLS_MAESTRA().GetHeaderTableName("eFact_Folios")
            Dim OperationTypeTable As String = New CLS_MAESTRA().GetHeaderTableName("eFact_OperType")
            Dim RecepcionPagosPagoTable As String = New CLS_MAESTRA().GetHeaderTableName("RecepcionPagosPago")
            Dim RecepcionPagosDoctoRelacionadoTable As String = New CLS_MAESTRA().GetHeaderTableName("RecepcionPagosDoctoRelacionado")
            Dim GestionTable As String = String.Empty
            If gGeneralConfig.IdSINFProject = 0 Then 'eBook Facturak
                GestionTable = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem
            End If

            Dim sSql As String

            ' Lists active books (estatus 'A') whose description contains m_BookNamePrefix, with
            ' each book's header table name in tab_enc.
            sSql = String.Format("select " _
                                  & "b.cve_bloq, " _
                                  & "b.des_bloq, " _
                                  & "m.tab_enc " _
                                  & "from dbCONF_BLOQ b left outer join dbMaestra m on " _
                                  & "(b.cve_bloq = m.cve_bloq) where " _
                                  & "(b.des_bloq like '%{0}%') and " _
                                  & "(b.estatus = 'A')", m_BookNamePrefix)

            'Obtener libros
            Dim dt As DataTable = ExecuteDatatable(sSql, Nothing, Nothing)

            Dim BookId As Integer
            Dim BookTableHeader As String
            '' Unir los libros
            sSql = ""
            ' LValue is the number of books and Actual is a 1-based position. Together they decide
            ' where INTO and UNION go in the generated SQL.
            Dim sSentUnion As String = "UNION"
            Dim LValue As Integer = dt.Rows.Count
            Dim Actual As Integer = 1

            ' The loop needs at least one book row, otherwise sSql starts with the ORDER BY clause
            ' added after it.
            For Each dr As DataRow In dt.Rows
                BookId = dr("cve_bloq")
                BookTableHeader = dr("tab_enc").ToString.Trim
                ' Only the first SELECT carries "into #Temp", so the whole UNION lands in #Temp.
                ' With books A, B and C this gives "select … into #Temp from A … UNION select …
                ' from B … UNION select … from C". UNION also drops rows that are identical across
                ' books. The RFC is embedded with its single quotes doubled.
                sSql &= String.Format("select " _
                                        & "f.CVE_BLOQ,f.NUM_DOC," _
                                        & "f.USUARIO,f.ULTIMOUSR," _
                                        & "f.Email," _
                                        & "f.FolioSeries," _
                                        & "f.FolioNumber, " _
                                        & "ISNULL(f.UUID,'') AS UUID," _
                                        & "f.InvoiceDate, " _
                                        & "f.FechaTimbrado," _
                                        & "f.ReceptorRFC,f.ReceptorName," _
                                        & "f.SubTotal,f.Descuento,f.IVA,f.Total," _
                                        & "f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled," _
                                        & "f.IsProgramado,f.isPaid,f.PaidOn, " _
                                        & "f.CVE_BLOQ as BookId, " _
                                        & "f.OperationBookId, f.OperationId, " _
                                        & "f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusCancelacion" _
                                        & " {2} from {0} f" _
                                        & " where (f.num_doc>0)and(f.ReceptorRFC='{1}')", BookTableHeader, Replace(ClientRFC, "'", "''"), IIf(Actual = 1, " into #Temp ", String.Empty))

                ' UNION is appended only between SELECTs, not after the last one. With 3 books it
                ' follows positions 1 and 2 (3>1, 3>2) but not 3.
                sSql &= IIf(LValue > Actual, String.Format("{0} {1} {0}", vbCrLf, sSentUnion), "")
                Actual += 1
            Next

            ' This ORDER BY belongs to the whole UNION that fills #Temp.
            sSql &= vbCrLf & Space(1) & "ORDER BY InvoiceDate DESC; " & vbCrLf
            ' #Temp_Cuentas holds the distinct ledger accounts registered for this RFC in the
            ' client table, with its quotes escaped as above.
            sSql &= String.Format("select distinct(CVECTACONTABLE) into #Temp_Cuentas from {0} where NUM_DOC>0 AND RFC = '{1}'", ClientTable, Replace(ClientRFC, "'", "''")) & vbCrLf
            '---Enlazamos los saldos de los libros de comprobantes 
            sSql &= String.Format("select c.CVECTACONTABLE,p.NumReferencia,P.CARGO,P.CREDITO, p.SerieReferencia into #Temp_Saldos from #Temp_Cuentas c " _
                                  & " inner join ePoliza p " _
                                  & " on c.cvectacontable=p.cvectacontable and p.num_doc>0 " _
                                  & "inner join #Temp cc on p.numreferencia = cc.FolioNumber and cc.FolioSeries = p.SerieReferencia") & vbCrLf
            ' Groups each invoice with its matching ledger movements. SALDO is total charges minus
            ' total credits, for example CARGO 1000 and CREDITO 400 give 600 and LIQUIDADO 0. An
            ' invoice with no movements gets SALDO 0 through the left join and ISNULLs, so it is
            ' marked LIQUIDADO 1.
            sSql &= String.Format("select f.CVE_BLOQ,f.NUM_DOC," _
                                        & "f.USUARIO,f.ULTIMOUSR," _
                                        & "f.Email," _
                                        & "f.FolioSeries," _
                                        & "f.FolioNumber, " _
                                        & "UUID," _
                                        & "f.InvoiceDate, " _
                                        & "f.FechaTimbrado," _
                                        & "f.ReceptorRFC," _
                                        & "f.ReceptorName," _
                                        & "f.SubTotal,f.Descuento,f.IVA,f.Total," _
                                        & "f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled," _
                                        & "f.IsProgramado,f.isPaid,f.PaidOn, " _
                                        & "BookId, " _
                                        & "f.OperationBookId, f.OperationId, " _
                                        & "f.Moneda, f.Paridad, f.Departamento, f.OperationType, " _
                                        & "isnull(f.EstatusCancelacion,0) as EstatusCancelacion," _
                                        & "SUM(ISNULL(S.CARGO, 0)) - SUM(ISNULL(S.CREDITO, 0)) AS SALDO , " _
                                        & "CASE WHEN (ISNULL(SUM(ISNULL(S.CARGO, 0)) - SUM(ISNULL(S.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO") & vbCrLf
            ' The left join keeps invoices that have no ledger rows. Movements are matched to
            ' invoices by folio number plus series, as in #Temp_Saldos.
            sSql &= String.Format("into #Temp_Comprobantes from #Temp f " _
                                  & "left outer join #Temp_Saldos s on f.FolioNumber = s.numreferencia and f.FolioSeries = s.SerieReferencia") & vbCrLf
            ' The GROUP BY list must repeat every non-aggregated column of the SELECT above. A
            ' column added there must be added here too.
            sSql &= String.Format("group by " _
                                        & "f.CVE_BLOQ,f.NUM_DOC," _
                                        & "f.USUARIO,f.ULTIMOUSR," _
                                        & "f.Email," _
                                        & "f.FolioSeries," _
                                        & "f.FolioNumber, " _
                                        & "UUID," _
                                        & "f.InvoiceDate, " _
                                        & "f.FechaTimbrado," _
                                        & "f.ReceptorRFC," _
                                        & "f.ReceptorName," _
                                        & "f.SubTotal,f.Descuento,f.IVA,f.Total," _
                                        & "f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled," _
                                        & "f.IsProgramado,f.isPaid,f.PaidOn, " _
                                        & "BookId, " _
                                        & "f.OperationBookId, f.OperationId, " _
                                        & "f.Moneda, f.Paridad, f.Departamento, f.OperationType, " _
                                        & "f.EstatusCancelacion") & vbCrLf
            'Proceso de obtencion de Pagos usando DOCTOS RELACIONADOS
            sSql &= String.Format("SELECT Series,BookId into #Temp_SeriesPagos FROM {0} WHERE Active=1 AND num_doc > 0 AND OperationType=(select NUM_DOC from {1} where TypeDescription = 'PAGOS');", FoliosTable, OperationTypeTable) & vbCrLf
            'Proceso de eliminado de Documento en temp_comprobantes --Los pagos a eliminar
            sSql &= String.Format("DELETE FROM #Temp_Comprobantes FROM #Temp_Comprobantes C INNER JOIN #Temp_SeriesPagos S ON C.FolioSeries = S.Series;") & vbCrLf
            ''este proceso antes colocaba los importes en positivo, pero para el calculo de saldos se multiplicaba negativamente
            sSql &= String.Format("UPDATE #Temp_Comprobantes SET Subtotal=Subtotal * -1, IVA = IVA * -1, Total=Total * -1 WHERE OperationType=2") & vbCrLf
            ' Format "N" gives 32 hex digits with no hyphens, usable inside a table name. The ##
            ' tables below are global to the server, and this suffix keeps concurrent calls from
            ' sharing them.
            Dim sTmpId As String = Guid.NewGuid().ToString("N")
            ' #Temp_DR keeps each related-document line whose IdDocumento equals an invoice UUID,
            ' with the paid amount cast to float and tip and grand total defaulting to 0.
            sSql &= String.Format("SELECT OperacionId, IdDocumento, cast(ImpPagado as float) as ImpPagado , isnull(PropinaPagada,0) as Propina, isnull(GranTotal,0) as GranTotal into #Temp_DR from #Temp_Comprobantes C inner join {0} DR on C.UUID = DR.IdDocumento and DR.Num_Doc>0;", RecepcionPagosDoctoRelacionadoTable) & vbCrLf
            ' Adds the payment header (dates and the payment receipt's own book and record ids, 0
            ' when null) by matching OperacionId to the payment record's Num_Doc.
            sSql &= String.Format("SELECT DR.*,PP.FHA_ALTA,PP.FechaPago, ISNULL(PP.ComprobanteId, 0) AS ComprobanteId, ISNULL(PP.ComprobanteBookId, 0) AS ComprobanteBookId into #Temp_Pagos from #Temp_DR DR inner join {0} PP on DR.OperacionId = PP.Num_Doc  where PP.num_Doc>0;", RecepcionPagosPagoTable) & vbCrLf
            sSql &= String.Format("DECLARE @QUERY NVARCHAR(MAX)") & vbCrLf
            sSql &= String.Format("DECLARE @QUERY_INTO NVARCHAR(100)") & vbCrLf
            sSql &= String.Format("DECLARE @COMPROBANTEBOOKID INTEGER") & vbCrLf
            sSql &= String.Format("DECLARE @CONT INTEGER") & vbCrLf
            ' The whole first cursor block runs only when some payment rows exist. @QUERY is only
            ' assigned inside it, so with no payments the global relation tables are never created
            ' and the later IF blocks are skipped.
            sSql &= String.Format("IF (SELECT COUNT(*) from #Temp_Pagos) > 0 ") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            sSql &= String.Format("SET @CONT=0") & vbCrLf
            sSql &= String.Format("SET @QUERY = N''") & vbCrLf
            ' The SELECT … INTO runs inside EXEC, a child scope, so a #local table made there
            ' would vanish when EXEC returns. A ## global table outlives it and can be read by the
            ' rest of this batch.
            sSql &= String.Format("SET @QUERY_INTO = N' INTO ##Temp_RelacionComprobantes_" & sTmpId & " '") & vbCrLf
            ' Walks each distinct book that holds payment receipts, skipping rows whose
            ' ComprobanteBookId is 0 or null.
            sSql &= String.Format("DECLARE #CURSORCOMPROBANTEBOOKID CURSOR LOCAL FOR SELECT DISTINCT( ComprobanteBookId ) AS ComprobanteBookId FROM #Temp_Pagos WHERE ISNULL(ComprobanteBookId,0 ) <>0") & vbCrLf
            sSql &= String.Format("OPEN #CURSORCOMPROBANTEBOOKID") & vbCrLf
            sSql &= String.Format("FETCH NEXT FROM #CURSORCOMPROBANTEBOOKID INTO @COMPROBANTEBOOKID") & vbCrLf
            sSql &= String.Format("WHILE @@FETCH_STATUS = 0") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            ' On the first book only the counter moves and INTO is kept. From the second book on,
            ' " UNION " is prepended and INTO is cleared, because INTO may appear only in the
            ' first SELECT of a UNION.
            sSql &= String.Format("	IF @CONT = 0 BEGIN	") & vbCrLf
            sSql &= String.Format("		SET @CONT = @CONT + 1;") & vbCrLf
            sSql &= String.Format("	END ELSE BEGIN") & vbCrLf
            sSql &= String.Format("		SET @QUERY = @QUERY + N' UNION ' + CHAR(13)") & vbCrLf
            sSql &= String.Format("		SET @QUERY_INTO = N''") & vbCrLf
            sSql &= String.Format("	END") & vbCrLf
            ' Header tables are named dbENC plus the book id. With books 5 and 9 this builds
            ' "SELECT … INTO ##Temp_RelacionComprobantes_<id> FROM #Temp_Pagos PP INNER JOIN
            ' dbENC5 C … UNION SELECT … FROM #Temp_Pagos PP INNER JOIN dbENC9 C …". The dynamic
            ' SQL can read #Temp_Pagos because child scopes see the caller's local temp tables.
            sSql &= String.Format("	SET @QUERY = @QUERY + N' SELECT PP.*, C.NUM_DOC, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled, C.OperationId, C.OperationBookId '+@QUERY_INTO+' FROM #Temp_Pagos PP INNER JOIN dbENC' + CAST(@COMPROBANTEBOOKID AS NVARCHAR(50)) + ' C ON PP.ComprobanteId = C.NUM_DOC AND PP.ComprobanteBookId = C.CVE_BLOQ'") & vbCrLf
            sSql &= String.Format("FETCH NEXT FROM #CURSORCOMPROBANTEBOOKID INTO @COMPROBANTEBOOKID") & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            sSql &= String.Format("CLOSE #CURSORCOMPROBANTEBOOKID") & vbCrLf
            sSql &= String.Format("DEALLOCATE #CURSORCOMPROBANTEBOOKID") & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            sSql &= String.Format("EXEC(@QUERY)") & vbCrLf
            'RELACION DE  OPERACIONES DE PAGOS CON COMPROBANTES
            sSql &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionComprobantes_" & sTmpId & "') IS NOT NULL") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            sSql &= String.Format("DECLARE @OPERACIONBOOKID INTEGER") & vbCrLf
            sSql &= String.Format("SET @CONT=0") & vbCrLf
            sSql &= String.Format("SET @QUERY = N''") & vbCrLf
            ' The second pass uses the same INTO/UNION pattern, now over the operation books of
            ' the payment receipts.
            sSql &= String.Format("SET @QUERY_INTO = N' INTO ##Temp_RelacionOperaciones_" & sTmpId & " '") & vbCrLf
            sSql &= String.Format("DECLARE #CURSOROPERACIONBOOKID CURSOR LOCAL FOR SELECT DISTINCT( OperationBookId ) AS OperacionBookId FROM ##Temp_RelacionComprobantes_" & sTmpId & " WHERE ISNULL(OperationBookId,0 ) <>0") & vbCrLf
            sSql &= String.Format("OPEN #CURSOROPERACIONBOOKID") & vbCrLf
            sSql &= String.Format("FETCH NEXT FROM #CURSOROPERACIONBOOKID INTO @OPERACIONBOOKID") & vbCrLf
            sSql &= String.Format("WHILE @@FETCH_STATUS = 0") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            sSql &= String.Format("	IF @CONT = 0 BEGIN	") & vbCrLf
            sSql &= String.Format("		SET @CONT = @CONT + 1;") & vbCrLf
            sSql &= String.Format("	END ELSE BEGIN") & vbCrLf
            sSql &= String.Format("		SET @QUERY = @QUERY + N' UNION ' + CHAR(13)") & vbCrLf
            sSql &= String.Format("		SET @QUERY_INTO = N''") & vbCrLf
            sSql &= String.Format("	END") & vbCrLf
            ' Adds the receivable voucher folios (cxcFolioPoliza, cxcFolioPolizaCanc) by matching
            ' series and folio number in each operation book's dbENC table.
            sSql &= String.Format(" SET @QUERY = @QUERY + N' SELECT RC.*, cxcFolioPoliza, cxcFolioPolizaCanc '+@QUERY_INTO+' FROM ##Temp_RelacionComprobantes_" & sTmpId & " RC INNER JOIN dbENC' + CAST(@OPERACIONBOOKID AS NVARCHAR(50)) + ' O ON RC.FolioSeries = O.FolioSerie AND RC.FolioNumber = O.FolioNumber '") & vbCrLf
            sSql &= String.Format(" FETCH NEXT FROM #CURSOROPERACIONBOOKID INTO @OPERACIONBOOKID") & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            sSql &= String.Format("CLOSE #CURSOROPERACIONBOOKID") & vbCrLf
            sSql &= String.Format("DEALLOCATE #CURSOROPERACIONBOOKID") & vbCrLf
            sSql &= String.Format("EXEC(@QUERY)") & vbCrLf
            ' The IF has no BEGIN, so it guards only the SELECT that follows. That SELECT is the
            ' batch's only row-returning statement, and its rows become table "Pag".
            sSql &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionOperaciones_" & sTmpId & "') IS NOT NULL") & vbCrLf
            ' IdDocumento is renamed UUID so that it holds the paid invoice's UUID, which the
            ' DataRelation joins on. The payment receipt's own UUID becomes PUUID.
            sSql &= String.Format("select IdDocumento as [UUID], uuid as [PUUID], FechaPago as [PFecha],InvoiceDate as [TFecha], ImpPagado as [PImporte],FolioSeries, FolioNumber, IsCancelled, ComprobanteBookId as [PBookId],ComprobanteId as [PId],cxcFolioPoliza, cxcFolioPolizaCanc, Propina, GranTotal   from ##Temp_RelacionOperaciones_" & sTmpId) & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            ' Cleanup drops every temp table except #Temp_Comprobantes, which the second batch on
            ' this connection still needs.
            sSql &= String.Format("drop table #Temp_SeriesPagos") & vbCrLf
            sSql &= String.Format("drop table #Temp_DR") & vbCrLf
            sSql &= String.Format("drop table #Temp_Pagos") & vbCrLf
            sSql &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionComprobantes_" & sTmpId & "') IS NOT NULL") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            sSql &= String.Format("drop table ##Temp_RelacionComprobantes_" & sTmpId) & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            sSql &= String.Format("if OBJECT_ID('tempdb..##Temp_RelacionOperaciones_" & sTmpId & "') IS NOT NULL") & vbCrLf
            sSql &= String.Format("BEGIN") & vbCrLf
            sSql &= String.Format("drop table ##Temp_RelacionOperaciones_" & sTmpId) & vbCrLf
            sSql &= String.Format("END") & vbCrLf
            sSql &= String.Format("drop table #Temp") & vbCrLf
            sSql &= String.Format("drop table #Temp_Cuentas") & vbCrLf
            sSql &= String.Format("drop table #Temp_Saldos") & vbCrLf

            ' The first batch runs on the shared open connection so that its session temp tables
            ' remain for the next call.
            Dim SDocumentosPagos As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionTmp, 900)

            ' The second batch reads the staged invoices and then drops #Temp_Comprobantes. It
            ' must run after the first batch on the same connection.
            sSql = "select * from #Temp_Comprobantes;"

            sSql &= String.Format("drop table #Temp_Comprobantes") & vbCrLf

            Dim SComprobantes As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionTmp, 900)
            ' These names identify the parent ("Compr") and child ("Pag") tables in the returned
            ' DataSet.
            SComprobantes.TableName = "Compr"
            SDocumentosPagos.TableName = "Pag"

            Dim ds As New DataSet("Comp")
            ds.Tables.Add(SComprobantes)
            ds.Tables.Add(SDocumentosPagos)

            ' create relationship  if Child have rows   
            If SDocumentosPagos.Rows.Count > 0 Then
                ' The relation runs from Compr.UUID to Pag.UUID and is added only when payment
                ' rows came back. Passing False creates no constraints, so parent UUIDs may repeat
                ' (for example several invoices with an empty UUID) and orphan payment rows are
                ' allowed.
                ds.Relations.Add(New DataRelation("Pagos", SComprobantes.Columns("UUID"), SDocumentosPagos.Columns("UUID"), False))
            End If

            Return ds
        Catch ex As Exception
            ' The Finally block closes the connection on both success and failure.
            Throw ex
        Finally
            ConnectionTmp.Close()
        End Try
    End Function


    ''' <summary>
    ''' Returns the ledger movements for one invoice (folio number and series) on the client's
    ''' accounts, and the documents of operation types 2 and 7 that cite UUID as their related CFDI.
    ''' The two are linked by voucher folio.
    ''' </summary>
    Public Function GetComprobantesDocumentRelation(ByVal ClientRFC As String, UUID As String, FolioNumber As Integer, Serie As String) As DataSet
        Dim ConnectionTmp As New SqlConnection(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
        ConnectionTmp.Open()
        Try
            Dim ClientTable As Object = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Dim FoliosTable As String = New CLS_MAESTRA().GetHeaderTableName("eFact_Folios")
            Dim GestionTable As String = String.Empty
            If gGeneralConfig.IdSINFProject = 0 Then 'eBook Facturak
                GestionTable = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem
            End If

            Dim sSql As String

            ' Header tables are taken from the folio-series table for operation types 2 and 7. A
            ' book that appears in several folio rows yields repeated SELECTs, whose identical
            ' rows UNION removes.
            sSql = String.Format("select " _
                                 & "b.bookid, " _
                                 & "m.tab_enc " _
                                 & "from {0} b left outer join dbMaestra m on " _
                                 & "(b.bookid = m.cve_bloq) where " _
                                 & "(b.Operationtype in (2,7))", FoliosTable)

            'Obtener libros
            Dim dt As DataTable = ExecuteDatatable(sSql, Nothing, Nothing)

            Dim BookTableHeader As String
            '' Unir los libros
            sSql = ""
            Dim sSentUnion As String = "UNION"
            Dim LValue As Integer = dt.Rows.Count
            Dim Actual As Integer = 1

            For Each dr As DataRow In dt.Rows
                BookTableHeader = dr("tab_enc").ToString.Trim
                ' Uses the same INTO-on-first/UNION pattern as the method above, here collecting
                ' into #TempDoc the documents whose UUIDCFDIRelacionado equals the given UUID,
                ' with its quotes doubled.
                sSql &= String.Format("select " _
                                        & "f.FolioSerie,f.FolioNumber, " _
                                        & "ISNULL(f.UUID,'') AS UUID," _
                                        & "f.InvoiceDate, " _
                                        & "f.FechaTimbrado," _
                                        & "f.RFC,f.RazonSocial," _
                                        & "f.TOT_Importe as [SubTotal],f.ivacalculado as [IVA],f.TotalAPagar as [Total]," _
                                        & " f.isCancelled, f.cxcFolioPoliza" _
                                        & " {2} from {0} f " _
                                        & " where (f.num_doc>0)and(f.UUIDCFDIRelacionado='{1}')", BookTableHeader, Replace(UUID, "'", "''"), IIf(Actual = 1, " into #TempDoc ", String.Empty))

                sSql &= IIf(LValue > Actual, String.Format("{0} {1} {0}", vbCrLf, sSentUnion), "")
                Actual += 1
            Next

            sSql &= vbCrLf & Space(1) & "ORDER BY InvoiceDate DESC; " & vbCrLf

            '' inserción 21/02/2018
            sSql &= String.Format("select distinct(CVECTACONTABLE) into #Temp_Cuentas from {0} where NUM_DOC>0 AND RFC = '{1}'", ClientTable, Replace(ClientRFC, "'", "''")) & vbCrLf
            '---Enlazamos los saldos de los libros de comprobantes 
            sSql &= String.Format("select c.CVECTACONTABLE, p.FolioPoliza, p.SerieReferencia, p.uuidxml, p.NumReferencia, p.ReferenciaMovto, P.CARGO,P.CREDITO into #Temp_Saldos from #Temp_Cuentas c " _
                                  & " inner join ePoliza p " _
                                  & " on c.cvectacontable=p.cvectacontable and p.num_doc>0 and p.numreferencia = {0} and p.SerieReferencia = '{1}'", FolioNumber, Replace(Serie, "'", "''")) & vbCrLf


            ' This is the only row-returning statement of the first batch, so its rows become
            ' "MovimientosPoliza".
            sSql &= vbCrLf & "Select * from #Temp_Saldos" & vbCrLf

            Dim dtMovimientos As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionTmp, 900)

            'Eliminar temporales
            sSql = ""
            ' Reads #TempDoc from the first batch, which is possible because the connection and
            ' session are the same.
            sSql &= "Select * from #TempDoc" & vbCrLf
            sSql &= "drop table #Temp_Cuentas" & vbCrLf
            sSql &= "drop table #Temp_Saldos" & vbCrLf


            Dim SComprobantesRelacionados As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionTmp, 900)
            dtMovimientos.TableName = "MovimientosPoliza"
            SComprobantesRelacionados.TableName = "ComprobanteRelacion"
            Dim ds As New DataSet("Comp")
            ds.Tables.Add(dtMovimientos)
            ds.Tables.Add(SComprobantesRelacionados)

            '' Crear la relacion entre movimientos de póliza y comprobantes
            Dim DRmovimientosPoliza As New DataRelation("MovimientoPoliza", dtMovimientos.Columns("FolioPoliza"), SComprobantesRelacionados.Columns("cxcFolioPoliza"), False)
            ds.Relations.Add(DRmovimientosPoliza)


            Return ds
        Catch ex As Exception
            Throw
        Finally
            ConnectionTmp.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes only the EstadoPagado field of one record in its book and returns UpdateinBook's
    ''' integer result. The boolean is passed as the string from CStr ("True"/"False") and tagged as
    ''' a boolean field.
    ''' </summary>
    Public Function UpdateStatusPagado2(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try

            Dim Values As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                Values.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), ModEnums.FieldType.ftBoolean))
            End With

            ' The record is located by its book id plus its Id widened to Long.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Values, Nothing, CType(ComprobanteInfo.Id, Long), ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns 1 when the general document table has at least one row with this purchase order
    ''' number, and 0 otherwise. The order number is an Integer, so it is placed in the SQL text
    ''' directly.
    ''' </summary>
    Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
        Try

            Dim Sql As New StringBuilder
            ' This CLS_MAESTRA instance gets this object's ConnectionString before the table-name
            ' lookup.
            Dim Maestra As New CLS_MAESTRA() With {
        .ConnectionString = ConnectionString
    }
            Dim DocumentoGeneralTable As String = Maestra.GetHeaderTableName("COM_DocumentoGeneral")
            Sql.AppendFormat("Select * from {0} where OrdendeCompra={1}", DocumentoGeneralTable, OrdenCompra)

            Dim result As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, ConnectionString)
            ' With no rows the function reaches its end without a Return and yields the Integer
            ' default 0.
            If result.Rows.Count > 0 Then
                Return 1
            End If

        Catch ex As Exception
            ' Any exception also yields 0, so callers see a failed lookup the same as a missing
            ' purchase order.
            Return 0
        End Try
    End Function

End Class
