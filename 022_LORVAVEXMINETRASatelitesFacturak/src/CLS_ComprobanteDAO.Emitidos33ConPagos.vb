' Builds and runs SQL Server batches that list the comprobantes issued to one client RFC, with
' their accounting balance and the payments related to them, and returns them as DataSets joined
' by DataRelations. GetComprobantesEmitidos33ConPagos unions the header tables of the active books
' into #Temp, derives a balance from ePoliza movements on the client's accounts, and then follows
' each related payment through per-book tables using cursors and dynamic SQL.
' GetComprobantesDocumentRelation does a smaller pass for the documents related to one UUID and
' the poliza movements of one folio. Both methods create local temp tables in a first batch and
' read them in a second, so both batches must run on the same open connection. UpdateStatusPagado2
' writes EstadoPagado through Functions.UpdateinBook, and ValidarOC reports whether a purchase
' order number exists.
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CFDIXML16
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.SubClasses
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.SpecificImplementations
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Atributos"

#End Region

#Region "Funciones"
    ''' <summary>
    ''' Funcion que optimiza la consulta de ComprobantesEmitidos con los movimientos a relación de pagos para unicamente
    ''' facturas de egresos expedidas a partir de la versión 3.3
    ''' </summary>
    ''' <param name="ClientRFC"></param>
    ''' <param name="EbookDataBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComprobantesEmitidos33ConPagos(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataSet
        ' A single connection stays open until Finally. Local # temp tables belong to this
        ' session, so #Temp_Comprobantes, created by the first batch, is still there for the
        ' second ExecuteDatatable call only because both calls use this connection.
        Dim connection As New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK) : connection.Open()
        Try
            Dim clientTableName = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Dim SeriesTableName = New CLS_MAESTRA().GetHeaderTableName("eFact_Folios")
            Dim OperationTypeTableName = New CLS_MAESTRA().GetHeaderTableName("eFact_OperType")
            Dim PagosTableName = New CLS_MAESTRA().GetHeaderTableName("RecepcionPagosPago")
            Dim DRTableName = New CLS_MAESTRA().GetHeaderTableName("RecepcionPagosDoctoRelacionado")
            Dim DataBaseName As String = String.Empty
            If gGeneralConfig.IdSINFProject <> 0 Then
                DataBaseName = EbookDataBase
            Else
                DataBaseName = [GLOBAL].CONFIG.DbSystem
            End If
            ' Lists each book whose description contains m_BookNamePrefix and whose estatus is
            ' 'A', with its header table name from dbMaestra. Each row contributes one SELECT to
            ' the union built below.
            Dim Query As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '%{0}%') and (b.estatus = 'A')", m_BookNamePrefix)
            Dim dt_enc = ExecuteDatatable(Query, Nothing, Nothing)
            Query = ""
            Dim union As String = "UNION"
            Dim qty = dt_enc.Rows.Count
            Dim cont = 1
            ' The batch needs at least one book row, because #Temp is created only by the first
            ' SELECT in the loop.
            For Each row As DataRow In dt_enc.Rows
                Dim cve_bloq As Integer = row("cve_bloq")
                Dim tab_enc As String = row("tab_enc").ToString.Trim

                ' Only the first SELECT (cont = 1) gets "into #Temp". SQL Server then fills #Temp
                ' from the whole union. With three books the text is "select … into #Temp from A …
                ' UNION select … from B … UNION select … from C …". The RFC has each quote doubled
                ' so it stays inside the string literal.
                Query &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ as BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusCancelacion {2} from {0} f where (f.num_doc>0)and(f.ReceptorRFC='{1}')", tab_enc, If(ClientRFC, String.Empty).Replace("'", "''"), If(cont = 1, " into #Temp ", String.Empty))

                ' The UNION separator is added only while rows remain. With qty = 3 it follows
                ' rows 1 and 2 but not row 3, so the text never ends with a dangling UNION.
                Query &= IIf(qty > cont, String.Format("{0} {1} {0}", vbCrLf, union), "")
                cont += 1
            Next
            Query &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate DESC; ", vbCrLf)
            ' Collects the distinct accounting accounts registered for the client RFC in the
            ' client header table.
            Query &= String.Format("select distinct(CVECTACONTABLE) into #Temp_Cuentas from {0} where NUM_DOC>0 AND RFC = '{1}'", clientTableName, If(ClientRFC, String.Empty).Replace("'", "''")) & vbCrLf
            ' Keeps the poliza movements on those accounts whose SerieReferencia and NumReferencia
            ' match a folio in #Temp. These rows are the only source of the balance computed next.
            Query &= String.Format("select c.CVECTACONTABLE,p.NumReferencia,P.CARGO,P.CREDITO, p.SerieReferencia into #Temp_Saldos from #Temp_Cuentas c  inner join ePoliza p  on c.cvectacontable=p.cvectacontable and p.num_doc>0 inner join #Temp cc on p.numreferencia = cc.FolioNumber and cc.FolioSeries = p.SerieReferencia") & vbCrLf
            ' SALDO is total cargo minus total credito per comprobante, and LIQUIDADO is 1 when
            ' that difference is 0. For example, cargo 1000 and credito 400 give SALDO 600 and
            ' LIQUIDADO 0, while credito 1000 gives 0 and 1. A comprobante with no movements gets
            ' one left-joined row with nulls, which ISNULL turns into SALDO 0, so it is marked
            ' LIQUIDADO.
            Query &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, isnull(f.EstatusCancelacion,0) as EstatusCancelacion,SUM(ISNULL(S.CARGO, 0)) - SUM(ISNULL(S.CREDITO, 0)) AS SALDO , CASE WHEN (ISNULL(SUM(ISNULL(S.CARGO, 0)) - SUM(ISNULL(S.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO") & vbCrLf
            ' Movements match on series and folio number only, not on book, so two books with the
            ' same series and number share the same movements.
            Query &= String.Format("into #Temp_Comprobantes from #Temp f left outer join #Temp_Saldos s on f.FolioNumber = s.numreferencia and f.FolioSeries = s.SerieReferencia") & vbCrLf
            Query &= String.Format("group by f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusCancelacion") & vbCrLf
            ' Takes the series of active folio ranges whose operation type is described as
            ' 'PAGOS'. The subquery must return a single NUM_DOC for the comparison to work.
            Query &= String.Format("SELECT Series,BookId into #Temp_SeriesPagos FROM {0} WHERE Active=1 AND num_doc > 0 AND OperationType=(select NUM_DOC from {1} where TypeDescription = 'PAGOS');", SeriesTableName, OperationTypeTableName) & vbCrLf
            ' Removes the comprobantes issued under a payment series, so the list keeps only the
            ' documents that payments can refer to.
            Query &= String.Format("DELETE FROM #Temp_Comprobantes FROM #Temp_Comprobantes C INNER JOIN #Temp_SeriesPagos S ON C.FolioSeries = S.Series;") & vbCrLf
            ' For rows with OperationType 2, Subtotal, IVA and Total change sign, so these
            ' documents subtract when the amounts are summed.
            Query &= String.Format("UPDATE #Temp_Comprobantes SET Subtotal=Subtotal * -1, IVA = IVA * -1, Total=Total * -1 WHERE OperationType=2") & vbCrLf
            ' A hyphen-free GUID makes the ## global temp table names unique per call. The tables
            ' are global because they are created inside EXEC(@QUERY), and a local temp table
            ' created there would be dropped when the dynamic batch ends.
            Dim sTmpId As String = Guid.NewGuid().ToString("N")
            ' Links each remaining comprobante to the related-document rows that cite its UUID.
            ' ImpPagado is cast to float, and a missing PropinaPagada or GranTotal becomes 0.
            Query &= String.Format("SELECT OperacionId, IdDocumento, cast(ImpPagado as float) as ImpPagado, isnull(PropinaPagada,0) as Propina, isnull(GranTotal,0) as GranTotal into #Temp_DR from #Temp_Comprobantes C inner join {0} DR on C.UUID = DR.IdDocumento and DR.Num_Doc>0;", DRTableName) & vbCrLf
            ' Adds the payment header for each related document. A missing ComprobanteId or
            ' ComprobanteBookId becomes 0, which the cursor below filters out.
            Query &= String.Format("SELECT DR.*,PP.FHA_ALTA,PP.FechaPago, ISNULL(PP.ComprobanteId, 0) AS ComprobanteId, ISNULL(PP.ComprobanteBookId, 0) AS ComprobanteBookId into #Temp_Pagos from #Temp_DR DR inner join {0} PP on DR.OperacionId = PP.Num_Doc  where PP.num_Doc>0;", PagosTableName) & vbCrLf
            Query &= String.Format("DECLARE @QUERY NVARCHAR(MAX)") & vbCrLf
            Query &= String.Format("DECLARE @QUERY_INTO NVARCHAR(100)") & vbCrLf
            Query &= String.Format("DECLARE @COMPROBANTEBOOKID INTEGER") & vbCrLf
            Query &= String.Format("DECLARE @CONT INTEGER") & vbCrLf
            ' The cursor stage runs only when payments exist. Otherwise @QUERY is never assigned
            ' and stays NULL, so EXEC(@QUERY) runs nothing and the global table is not created.
            Query &= String.Format("IF (SELECT COUNT(*) from #Temp_Pagos) > 0 ") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            Query &= String.Format("SET @CONT=0") & vbCrLf
            Query &= String.Format("SET @QUERY = N''") & vbCrLf
            Query &= String.Format("SET @QUERY_INTO = N' INTO ##Temp_RelacionComprobantes_" & sTmpId & " '") & vbCrLf
            ' Iterates over each distinct non-zero book that holds payment comprobantes, because
            ' each book has its own header table.
            Query &= String.Format("DECLARE #CURSORCOMPROBANTEBOOKID CURSOR LOCAL FOR SELECT DISTINCT( ComprobanteBookId ) AS ComprobanteBookId FROM #Temp_Pagos WHERE ISNULL(ComprobanteBookId,0 ) <>0") & vbCrLf
            Query &= String.Format("OPEN #CURSORCOMPROBANTEBOOKID") & vbCrLf
            Query &= String.Format("FETCH NEXT FROM #CURSORCOMPROBANTEBOOKID INTO @COMPROBANTEBOOKID") & vbCrLf
            Query &= String.Format("WHILE @@FETCH_STATUS = 0") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            ' The first iteration keeps the INTO clause. Later ones prepend UNION and clear
            ' @QUERY_INTO, so only the first SELECT creates the table. For books 5 and 9 this
            ' gives "SELECT … INTO ##Temp_RelacionComprobantes_x FROM #Temp_Pagos PP INNER JOIN
            ' dbENC5 C … UNION SELECT … INNER JOIN dbENC9 C …".
            Query &= String.Format("	IF @CONT = 0 BEGIN	") & vbCrLf
            Query &= String.Format("		SET @CONT = @CONT + 1;") & vbCrLf
            Query &= String.Format("	END ELSE BEGIN") & vbCrLf
            Query &= String.Format("		SET @QUERY = @QUERY + N' UNION ' + CHAR(13)") & vbCrLf
            Query &= String.Format("		SET @QUERY_INTO = N''") & vbCrLf
            Query &= String.Format("	END") & vbCrLf
            ' The header table name is built as 'dbENC' plus the book id. The join adds the
            ' payment comprobante's own UUID, date, folio and cancellation state to each payment
            ' row.
            Query &= String.Format("	SET @QUERY = @QUERY + N' SELECT PP.*, C.NUM_DOC, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled, C.OperationId, C.OperationBookId '+@QUERY_INTO+' FROM #Temp_Pagos PP INNER JOIN dbENC' + CAST(@COMPROBANTEBOOKID AS NVARCHAR(50)) + ' C ON PP.ComprobanteId = C.NUM_DOC AND PP.ComprobanteBookId = C.CVE_BLOQ'") & vbCrLf
            Query &= String.Format("FETCH NEXT FROM #CURSORCOMPROBANTEBOOKID INTO @COMPROBANTEBOOKID") & vbCrLf
            Query &= String.Format("END") & vbCrLf
            Query &= String.Format("CLOSE #CURSORCOMPROBANTEBOOKID") & vbCrLf
            Query &= String.Format("DEALLOCATE #CURSORCOMPROBANTEBOOKID") & vbCrLf
            Query &= String.Format("END") & vbCrLf
            ' The dynamic text runs in a child scope that can still see this session's # temp
            ' tables, such as #Temp_Pagos.
            Query &= String.Format("EXEC(@QUERY)") & vbCrLf
            ' The second stage runs only when the first stage actually produced the
            ' comprobante-relation table.
            Query &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionComprobantes_" & sTmpId & "') IS NOT NULL") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            Query &= String.Format("DECLARE @OPERACIONBOOKID INTEGER") & vbCrLf
            Query &= String.Format("SET @CONT=0") & vbCrLf
            Query &= String.Format("SET @QUERY = N''") & vbCrLf
            Query &= String.Format("SET @QUERY_INTO = N' INTO ##Temp_RelacionOperaciones_" & sTmpId & " '") & vbCrLf
            ' Repeats the same UNION-building pattern, this time over the operation books
            ' referenced by the payment comprobantes.
            Query &= String.Format("DECLARE #CURSOROPERACIONBOOKID CURSOR LOCAL FOR SELECT DISTINCT( OperationBookId ) AS OperacionBookId FROM ##Temp_RelacionComprobantes_" & sTmpId & " WHERE ISNULL(OperationBookId,0 ) <>0") & vbCrLf
            Query &= String.Format("OPEN #CURSOROPERACIONBOOKID") & vbCrLf
            Query &= String.Format("FETCH NEXT FROM #CURSOROPERACIONBOOKID INTO @OPERACIONBOOKID") & vbCrLf
            Query &= String.Format("WHILE @@FETCH_STATUS = 0") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            Query &= String.Format("	IF @CONT = 0 BEGIN	") & vbCrLf
            Query &= String.Format("		SET @CONT = @CONT + 1;") & vbCrLf
            Query &= String.Format("	END ELSE BEGIN") & vbCrLf
            Query &= String.Format("		SET @QUERY = @QUERY + N' UNION ' + CHAR(13)") & vbCrLf
            Query &= String.Format("		SET @QUERY_INTO = N''") & vbCrLf
            Query &= String.Format("	END") & vbCrLf
            ' Matches each payment comprobante to its operation by FolioSeries = FolioSerie and
            ' FolioNumber, to bring in cxcFolioPoliza and cxcFolioPolizaCanc.
            Query &= String.Format(" SET @QUERY = @QUERY + N' SELECT RC.*, cxcFolioPoliza, cxcFolioPolizaCanc '+@QUERY_INTO+' FROM ##Temp_RelacionComprobantes_" & sTmpId & " RC INNER JOIN dbENC' + CAST(@OPERACIONBOOKID AS NVARCHAR(50)) + ' O ON RC.FolioSeries = O.FolioSerie AND RC.FolioNumber = O.FolioNumber '") & vbCrLf
            Query &= String.Format(" FETCH NEXT FROM #CURSOROPERACIONBOOKID INTO @OPERACIONBOOKID") & vbCrLf
            Query &= String.Format("END") & vbCrLf
            Query &= String.Format("CLOSE #CURSOROPERACIONBOOKID") & vbCrLf
            Query &= String.Format("DEALLOCATE #CURSOROPERACIONBOOKID") & vbCrLf
            Query &= String.Format("EXEC(@QUERY)") & vbCrLf
            ' This IF controls only the following SELECT, which is the result set that becomes the
            ' Pag table.
            Query &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionOperaciones_" & sTmpId & "') IS NOT NULL") & vbCrLf
            ' IdDocumento is returned as UUID, so each row keys to the invoice it pays in the
            ' Compr table. The payment comprobante's own UUID becomes PUUID.
            Query &= String.Format("select IdDocumento as [UUID], uuid as [PUUID], FechaPago as [PFecha],InvoiceDate as [TFecha], ImpPagado as [PImporte],FolioSeries, FolioNumber, IsCancelled, ComprobanteBookId as [PBookId],ComprobanteId as [PId],cxcFolioPoliza, cxcFolioPolizaCanc, Propina, GranTotal   from ##Temp_RelacionOperaciones_" & sTmpId) & vbCrLf
            Query &= String.Format("END") & vbCrLf
            ' The work tables are dropped here, but #Temp_Comprobantes is kept for the second
            ' batch. The global tables are dropped only if they exist, because each stage may not
            ' have created one.
            Query &= String.Format("drop table #Temp_SeriesPagos") & vbCrLf
            Query &= String.Format("drop table #Temp_DR") & vbCrLf
            Query &= String.Format("drop table #Temp_Pagos") & vbCrLf
            Query &= String.Format("IF OBJECT_ID('tempdb..##Temp_RelacionComprobantes_" & sTmpId & "') IS NOT NULL") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            Query &= String.Format("drop table ##Temp_RelacionComprobantes_" & sTmpId) & vbCrLf
            Query &= String.Format("END") & vbCrLf
            Query &= String.Format("if OBJECT_ID('tempdb..##Temp_RelacionOperaciones_" & sTmpId & "') IS NOT NULL") & vbCrLf
            Query &= String.Format("BEGIN") & vbCrLf
            Query &= String.Format("drop table ##Temp_RelacionOperaciones_" & sTmpId) & vbCrLf
            Query &= String.Format("END") & vbCrLf
            Query &= String.Format("drop table #Temp") & vbCrLf
            Query &= String.Format("drop table #Temp_Cuentas") & vbCrLf
            Query &= String.Format("drop table #Temp_Saldos") & vbCrLf
            ' Runs the whole batch in one round trip. The table returned holds the payment
            ' relation rows.
            Dim tblResult = SqlHelper.ExecuteDatatable(Query, connection, 900)
            ' Second batch on the same session: it reads the prepared comprobantes, then drops the
            ' last temp table.
            Query = "select * from #Temp_Comprobantes;"
            Query &= String.Format("drop table #Temp_Comprobantes") & vbCrLf
            Dim tblCompr = SqlHelper.ExecuteDatatable(Query, connection, 900)
            tblCompr.TableName = "Compr"
            tblResult.TableName = "Pag"
            Dim DS = New DataSet("Comp")
            DS.Tables.Add(tblCompr)
            DS.Tables.Add(tblResult)
            ' The relation is added only when payments exist. Passing False as the last argument
            ' creates no unique or foreign-key constraints, so repeated UUIDs in Compr, such as
            ' empty ones, do not throw.
            If tblResult.Rows.Count > 0 Then
                Dim relacion = New DataRelation("Pagos", tblCompr.Columns("UUID"), tblResult.Columns("UUID"), False)
                DS.Relations.Add(relacion)
            End If
            Return DS
        Catch ex As Exception
            Throw ex
        Finally
            ' Closing the connection ends the session, so any remaining # temp tables are released
            ' even after an exception.
            connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Funcion que optimiza la consulta de ComprobantesEmitidos con los movimientos a relación de pagos para unicamente
    ''' facturas de egresos expedidas a partir de la versión 3.3 ó 4.0
    ''' </summary>
    ''' <param name="ClientRFC"></param>
    ''' <param name="UUID"></param>
    ''' <param name="Serie"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComprobantesDocumentRelation(ByVal ClientRFC As String, ByVal UUID As String, ByVal FolioNumber As Integer, ByVal Serie As String) As DataSet
        ' As in the method above, #TempDoc is created in the first batch and read in the second,
        ' so both batches share this one open connection.
        Dim connection As New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK) : connection.Open()
        Try
            Dim clientTableName = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Dim SeriesTableName = New CLS_MAESTRA().GetHeaderTableName("eFact_Folios")
            Dim DataBaseName As String = String.Empty
            If gGeneralConfig.IdSINFProject = 0 Then
                DataBaseName = [GLOBAL].CONFIG.DbSystem
            End If
            ' Finds the books whose folio series have OperationType 2 or 7. A book with several
            ' such series appears once per series, and the UNION below removes the duplicate rows
            ' this produces.
            Dim Query As String = String.Format("select b.bookid, m.tab_enc from {0} b left outer join dbMaestra m on (b.bookid = m.cve_bloq) where (b.Operationtype in (2,7))", SeriesTableName)
            Dim dt_enc = ExecuteDatatable(Query, Nothing, Nothing)
            Query = ""
            Dim union As String = "UNION"
            Dim qty = dt_enc.Rows.Count
            Dim cont = 1
            For Each row As DataRow In dt_enc.Rows
                Dim tab_enc As String = row("tab_enc").ToString.Trim

                ' Selects the documents whose UUIDCFDIRelacionado equals the given UUID, with the
                ' quotes in it doubled. The amount columns are aliased to SubTotal, IVA and Total.
                ' Only the first SELECT carries "into #TempDoc".
                Query &= String.Format("select f.FolioSerie,f.FolioNumber, ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.RFC,f.RazonSocial,f.TOT_Importe as [SubTotal],f.ivacalculado as [IVA],f.TotalAPagar as [Total], f.isCancelled, f.cxcFolioPoliza {2} from {0} f  where (f.num_doc>0)and(f.UUIDCFDIRelacionado='{1}')", tab_enc, If(UUID, String.Empty).Replace("'", "''"), If(cont = 1, " into #TempDoc ", String.Empty))
                Query &= IIf(qty > cont, String.Format("{0} {1} {0}", vbCrLf, union), "")
                cont += 1
            Next
            Query &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate DESC; ", vbCrLf)
            Query &= String.Format("select distinct(CVECTACONTABLE) into #Temp_Cuentas from {0} where NUM_DOC>0 AND RFC = '{1}'", clientTableName, If(ClientRFC, String.Empty).Replace("'", "''")) & vbCrLf
            ' Limits the movements to the one folio given by FolioNumber and Serie on the client's
            ' accounts. FolioNumber is an Integer, so it is formatted directly, while Serie has
            ' its quotes doubled.
            Query &= String.Format("select c.CVECTACONTABLE, p.FolioPoliza, p.SerieReferencia, p.uuidxml, p.NumReferencia, p.ReferenciaMovto, P.CARGO,P.CREDITO into #Temp_Saldos from #Temp_Cuentas c  inner join ePoliza p  on c.cvectacontable=p.cvectacontable and p.num_doc>0 and p.numreferencia = {0} and p.SerieReferencia = '{1}'", FolioNumber, If(Serie, String.Empty).Replace("'", "''")) & vbCrLf
            ' The first batch returns the movement rows, which become the MovimientosPoliza table.
            Query &= vbCrLf & "Select * from #Temp_Saldos" & vbCrLf
            Dim tblSaldos = SqlHelper.ExecuteDatatable(Query, connection, 900)
            Query = ""
            ' The second batch returns the related documents and drops the two movement work
            ' tables. #TempDoc is left for the connection close to release.
            Query &= "Select * from #TempDoc" & vbCrLf
            Query &= "drop table #Temp_Cuentas" & vbCrLf
            Query &= "drop table #Temp_Saldos" & vbCrLf
            Dim tblResult = SqlHelper.ExecuteDatatable(Query, connection, 900)
            tblSaldos.TableName = "MovimientosPoliza"
            tblResult.TableName = "ComprobanteRelacion"
            Dim DS = New DataSet("Comp")
            DS.Tables.Add(tblSaldos)
            DS.Tables.Add(tblResult)
            ' Each movement's FolioPoliza is the parent of the related documents whose
            ' cxcFolioPoliza matches it. No constraints are created, so a poliza with several
            ' movement rows is accepted. Both columns must have the same data type, or the
            ' DataRelation constructor throws.
            Dim relacion1 = New DataRelation("MovimientoPoliza", tblSaldos.Columns("FolioPoliza"), tblResult.Columns("cxcFolioPoliza"), False)
            DS.Relations.Add(relacion1)
            Return DS
        Catch ex As Exception
            Throw ex
        Finally
            connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Función que actualiza el estado pagado del comprobante
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateStatusPagado2(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Sends one field, EstadoPagado, as CHAR text, and updates only the record identified by
        ' ComprobanteBookId and Id. The result is whatever Functions.UpdateinBook returns.
        Try
            Dim result As Integer
            Dim listOfValues As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                listOfValues.Add(New CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), ModEnums.FieldType.fldCHAR))
            End With
            result = Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, listOfValues, Nothing, ComprobanteInfo.Id, ConnectionString)
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Funcion que valida si existe o no en el ebook de origen de dst, la OC (dato proporcionado), retorna 1 si existe 0 si no
    ''' </summary>
    ''' <param name="OrdenCompra"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
        ' Searches the header table of COM_DocumentoGeneral for the order number. OrdenCompra is
        ' an Integer, so formatting it into the SQL adds no quotes.
        Try
            Dim stamentSql As New Text.StringBuilder
            Dim dtrecep As DataTable
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim OCTableName = maestra.GetHeaderTableName("COM_DocumentoGeneral")

            stamentSql.AppendFormat("Select * from {0} where OrdendeCompra={1}", OCTableName, OrdenCompra)
            dtrecep = SqlHelper.ExecuteDatatable(stamentSql.ToString, ConnectionString)

            ' Returns 1 when a row is found. When no row is found, the function ends without a
            ' Return and yields the Integer default of 0.
            If dtrecep.Rows.Count > 0 Then
                Return 1
            End If
        Catch ex As Exception
            ' A failed query also returns 0, so the caller cannot tell an error apart from an
            ' order number that does not exist.
            Return 0
        End Try
    End Function

#End Region

End Class
