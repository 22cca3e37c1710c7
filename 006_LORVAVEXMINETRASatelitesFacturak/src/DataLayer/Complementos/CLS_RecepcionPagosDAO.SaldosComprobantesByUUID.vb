' Computes paid balances and lists payment documents for fiscal documents identified by UUID, and
' loads payment-complement records by generic id, operation number or operation id. Each query
' runs against header tables whose names are resolved at run time: CLS_MAESTRA.GetHeaderTableName
' maps the m_BookName fields to table names, and CLS_Book.GetBook or a dbENC prefix maps a stored
' book id to a document table. The balance methods first read linked rows, then build a second
' batch of SQL from them, one statement per row or per book, and run it in one ExecuteDatatable
' call. All of this shares the inherited ConnectionString, and two global settings choose which
' queries and columns are used: gSystemConfig.ImportProcess and
' MOD_General.gGeneralConfig.TipoPagoClientes. GetComprobantesByUUIDs loads gGeneralConfig on
' first use if no earlier call has loaded it.
Imports System.Text
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer


Namespace DataLayer.Complementos
    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Sums the TotalAPagar of every credit note linked to the UUID whose document still exists
        ''' and is not cancelled. For example, notes of 40 and 25 with the 25 one cancelled give 40.
        ''' If there are no notes, Result stays Nothing and reading it throws. If every note is
        ''' cancelled, SUM returns NULL and converting its empty text throws. Both cases end in the
        ''' Catch, which returns 0.
        ''' </summary>
        Public Function GetSaldoNotasCreditoByUUID(UUID As String) As Double
            Try

                Dim Result As DataTable
                ' The rows are expected to carry comprobanteBookId, TotalAPagar and ComprobanteId.
                ' The book id picks the document table and ComprobanteId picks the row in it.
                Dim dtNotasCredito As DataTable = GetNotasCreditoByUUUID(UUID)
                If Not dtNotasCredito Is Nothing Then
                    If dtNotasCredito.Rows.Count > 0 Then
                        Dim query As New StringBuilder
                        ' The temporary table gathers one amount per surviving note, so that the
                        ' server can add them all in a single batch.
                        query.AppendLine(String.Format("create table #TMP4 (Saldo float)"))
                        For Each dtRow As DataRow In dtNotasCredito.Rows
                            ' GetBook turns the stored book id into that book's header table, so
                            ' each note is checked in its own document table.
                            Dim BookInfo As CLS_BookInfo = (New CLS_Book With {.ConnectionString = ConnectionString}).GetBook(Convert.ToInt32(dtRow("comprobanteBookId")))
                            ' The amount is written into the SQL as a literal. The select returns
                            ' that constant once for each matching, non-cancelled document, so a
                            ' cancelled or missing document adds nothing.
                            query.AppendLine(String.Format("insert into #TMP4 select {0} from {1} where Num_doc={2} and isnull(IsCancelled,0) = 0", dtRow("TotalAPagar"), BookInfo.HeaderTableName, dtRow("ComprobanteId")))
                        Next
                        query.AppendLine(String.Format("select SUM(Saldo) AS TotalPagado from #TMP4"))
                        query.AppendLine(String.Format("drop table #TMP4"))
                        Result = ExecuteDatatable(query.ToString, Nothing, Nothing)
                    End If
                End If

                ' Conversion goes through ToString, so a NULL sum becomes an empty string and
                ' makes CDbl throw instead of returning a value.
                Return CDbl(Result.Rows(0)("TotalPagado").ToString)
            Catch ex As Exception
                ' Nothing in a Double function is 0.0, so every failure, including a database
                ' error, reads to the caller as a zero balance.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Adds up what has been paid against a document UUID. It reads every payment line that
        ''' names the UUID, keeps the ImpPagado of each line whose payment document is still active,
        ''' and in one import mode adds the total of the first linked credit note. For example,
        ''' lines of 100 and 50 with the 50 one cancelled give 100. A missing or zero total returns
        ''' 0.0, and errors are rethrown.
        ''' </summary>
        Public Function GetSaldoByUUID(UUID As String) As Double
            Try

                Dim Result As DataTable
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' Two header tables are resolved from the m_BookName3 and m_BookName2 fields. If
                ' either name comes back empty, no query runs and the method returns 0.0.
                Dim HeaderDRTableName As String = Maestra.GetHeaderTableName(m_BookName3)
                Dim HeaderPagoTableName As String = Maestra.GetHeaderTableName(m_BookName2)
                Dim dtGetNC As DataTable
                Dim ComprobanteBookId As String
                Dim ComprobanteId As String
                ' Only the first credit note row is used below. Its book id is resolved to a
                ' header table name, so ComprobanteBookId holds a table name, not an id.
                dtGetNC = GetNotasCreditoByUUUID(UUID)
                ComprobanteBookId = If(dtGetNC IsNot Nothing AndAlso dtGetNC.Rows.Count > 0, Maestra.GetHeaderTableName(dtGetNC.Rows(0)("ComprobanteBookId")), String.Empty)
                ComprobanteId = If(dtGetNC IsNot Nothing AndAlso dtGetNC.Rows.Count > 0, dtGetNC.Rows(0)("ComprobanteId"), String.Empty)

                If Not String.IsNullOrEmpty(HeaderDRTableName) AndAlso Not String.IsNullOrEmpty(HeaderPagoTableName) Then
                    Dim query As New StringBuilder
                    ' Amounts are stored as text here and later written back into SQL as literals,
                    ' so a stored "100.5" becomes "select 100.5".
                    query.AppendLine(String.Format("create table #TMPSaldos (ImpPagado nvarchar(50), ComprobanteId nvarchar(50), comprobanteBookId nvarchar(50) )"))
                    ' Each line of the m_BookName3 table is matched to its payment header through
                    ' OperacionID = NUM_DOC. This yields the amount paid plus the book and id of
                    ' the payment's own document.
                    query.AppendLine(String.Format("insert into #TMPSaldos select isnull(doc.ImpPagado,0), pago.ComprobanteId ,pago.ComprobanteBookId from {0} doc inner join {1}  pago on doc.OperacionID = pago.NUM_DOC", HeaderDRTableName, HeaderPagoTableName))
                    ' Single quotes in the UUID are doubled so that the value stays inside the
                    ' string literal.
                    query.AppendLine(String.Format("where doc.num_doc > 0 and doc.IdDocumento='{0}'", Replace(UUID, "'", "''")))
                    query.AppendLine(String.Format("select * from #TMPSaldos"))
                    query.AppendLine(String.Format("drop table #TMPSaldos"))

                    Dim dtSaldos As DataTable
                    dtSaldos = ExecuteDatatable(query.ToString, Nothing, Nothing)
                    If Not dtSaldos Is Nothing Then
                        If dtSaldos.Rows.Count > 0 Then
                            ' A new builder is started so that the second batch does not rerun the
                            ' statements of the first.
                            query = New StringBuilder
                            query.AppendLine(String.Format("create table #TMP2 (Saldo float)"))
                            For Each dtRow As DataRow In dtSaldos.Rows
                                Dim BookInfo As CLS_BookInfo = (New CLS_Book With {.ConnectionString = ConnectionString}).GetBook(Convert.ToInt32(dtRow("comprobanteBookId")))
                                ' As with credit notes, each paid amount counts only if its
                                ' document row exists and is not cancelled in the book's header
                                ' table.
                                query.AppendLine(String.Format("insert into #TMP2 select {0} from {1} where Num_doc={2} and isnull(IsCancelled,0) = 0", dtRow("ImpPagado"), BookInfo.HeaderTableName, dtRow("ComprobanteId")))
                            Next
                            ' In the DraroTro_To_Facturak import mode, the first credit note's
                            ' Total is added to the sum with no cancellation filter. For example,
                            ' payments of 100 plus a note total of 30 give 130. This happens only
                            ' when a credit note was found.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                If Not String.IsNullOrEmpty(ComprobanteBookId) Then
                                    query.AppendLine(String.Format("insert into #TMP2 select Total from {0} where Num_doc = {1}", ComprobanteBookId, ComprobanteId))
                                End If
                            End If
                            query.AppendLine(String.Format("select SUM(Saldo) AS TotalPagado from #TMP2"))
                            query.AppendLine(String.Format("drop table #TMP2"))

                            ' Result is set only when payment lines exist. Otherwise it stays
                            ' Nothing, and the check below skips straight to the zero return.
                            Result = ExecuteDatatable(query.ToString, Nothing, Nothing)
                        End If
                    End If

                    If Not Result Is Nothing AndAlso Result.Rows.Count > 0 Then
                        ' NULL (all lines cancelled) and an exact 0 are both treated as nothing
                        ' paid and fall through to Return Nothing.
                        If Not IsDBNull(Result.Rows(0)("TotalPagado")) AndAlso Not Result.Rows(0)("TotalPagado") = 0 Then
                            Return CDbl(Result.Rows(0)("TotalPagado"))
                        End If
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                ' Throw ex rethrows the same exception, but the stack trace now starts at this
                ' line.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists, as strings, every payment line that names the UUID, with the payment document's
        ''' UUID, folio and cancellation flag when the payment has a linked book. If the header
        ''' table cannot be resolved, no lines match, or the query fails, the result is an empty
        ''' DataTable with no columns.
        ''' </summary>
        Public Function GetComprobantesByUUID(UUID As String) As DataTable
            Try
                Dim dtResult As New DataTable
                Dim Query As String
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = Maestra.GetHeaderTableName(m_BookName2)
                Dim HeaderDRTable As String = Maestra.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(HeaderTable) Then

                    ' The LEFT JOIN is narrowed by the filter on B.IdDocumento, so only payments
                    ' that have a matching line for this UUID come back. ISNULL turns a missing
                    ' book or id into an empty string for the test below.
                    Query = String.Format("select A.NUM_DOC, A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado, A.FechaPago " & _
                                            "from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}' and A.num_doc > 0",
                                            HeaderTable, HeaderDRTable, Replace(UUID, "'", "''"))

                    Dim dt As DataTable
                    Try
                        dt = ExecuteDatatable(Query, Nothing, Nothing)
                    Catch : dt = Nothing : End Try
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            ' Columns are added only once data exists. Callers therefore see a
                            ' table without columns whenever nothing was found.
                            dtResult.Columns.Add("idPago", Type.GetType("System.String"))
                            dtResult.Columns.Add("UUID", Type.GetType("System.String"))
                            dtResult.Columns.Add("PUUID", Type.GetType("System.String"))
                            dtResult.Columns.Add("PFecha", Type.GetType("System.String"))
                            dtResult.Columns.Add("PImporte", Type.GetType("System.String"))
                            dtResult.Columns.Add("FolioSeries", Type.GetType("System.String"))
                            dtResult.Columns.Add("FolioNumber", Type.GetType("System.String"))
                            dtResult.Columns.Add("IsCancelled", Type.GetType("System.String"))
                            For Each dtRow As DataRow In dt.Rows
                                ' A payment linked to a document book gets its details from that
                                ' book's header table. A payment without one is still listed, with
                                ' an empty PUUID.
                                If Not dtRow("ComprobanteBookId").ToString.Trim = "" Then
                                    ' The table name is formed as dbENC plus the book id, so book
                                    ' 12 reads dbENC12.
                                    Query = String.Format("select UUID, InvoiceDate, FolioSeries, FolioNumber, IsCancelled from dbENC{0} where num_doc ={1}", dtRow("ComprobanteBookId"), dtRow("ComprobanteId"))
                                    Dim dtENC As DataTable
                                    dtENC = ExecuteDatatable(Query, Nothing, Nothing)
                                    ' If the linked document row is missing, the payment line is
                                    ' dropped from the result.
                                    If Not dtENC Is Nothing Then
                                        If dtENC.Rows.Count > 0 Then
                                            Dim NewRow As DataRow = dtResult.NewRow
                                            NewRow("idPago") = dtRow("NUM_DOC").ToString.Trim
                                            NewRow("UUID") = UUID
                                            NewRow("PUUID") = dtENC.Rows(0)("UUID").ToString.Trim
                                            ' Linked payments report FechaPago as their date,
                                            ' while unlinked ones use FHA_ALTA.
                                            NewRow("PFecha") = dtRow("FechaPago").ToString.Trim
                                            NewRow("PImporte") = dtRow("ImpPagado").ToString.Trim
                                            NewRow("FolioSeries") = dtENC.Rows(0)("FolioSeries").ToString.Trim
                                            NewRow("FolioNumber") = dtENC.Rows(0)("FolioNumber").ToString.Trim
                                            NewRow("IsCancelled") = dtENC.Rows(0)("IsCancelled").ToString.Trim
                                            dtResult.Rows.Add(NewRow)
                                        End If
                                    End If
                                Else
                                    ' Unlinked rows leave FolioSeries, FolioNumber and IsCancelled
                                    ' unset, so those columns hold DBNull.
                                    Dim NewRow As DataRow = dtResult.NewRow
                                    NewRow("idPago") = dtRow("NUM_DOC").ToString.Trim
                                    NewRow("UUID") = UUID
                                    NewRow("PUUID") = ""
                                    NewRow("PFecha") = dtRow("FHA_ALTA").ToString.Trim
                                    NewRow("PImporte") = dtRow("ImpPagado").ToString.Trim
                                    dtResult.Rows.Add(NewRow)
                                End If
                            Next

                        End If
                    End If
                End If

                Return dtResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Batch form of GetComprobantesByUUID. UUIDs is placed as is inside IN (...), so the
        ''' caller must pass a comma-separated list in which each value is already quoted, such as
        ''' 'a','b'. The result uses typed columns and adds accounting policy folios from a payments
        ''' table chosen by CFDDirection. It queries each book once, using UNION ALL, instead of
        ''' once per row.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(UUIDs As String, CFDDirection As CLS_ComprobanteInfo.eCFDDirection) As DataTable
            Try
                Dim Query As String
                Dim dtResult As New DataTable
                Dim dtPagos As New DataTable
                Dim dtDocPagos = New DataTable
                Dim HeaderPagoTableName As String
                Dim HeaderPagosDRName As String
                Dim HeaderPagosRName As String


                Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderPagoTableName = maestra.GetHeaderTableName(m_BookName2)
                HeaderPagosDRName = maestra.GetHeaderTableName(m_BookName3)

                ' These series rows decide both which books are skipped and how the policy-folio
                ' join table is chosen.
                Dim dtSeriesPag As DataTable = New CLS_SerieDAO().GetSeriesPAG()

                Dim BookComp As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                ' Issued invoices join policy folios from the eFact_SPAG09 header table, and
                ' received invoices join them from eFact_SRECPAG09.
                If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                    Dim TblNameSRPAG09 = maestra.GetHeaderTableName("eFact_SPAG09")
                    HeaderPagosRName = TblNameSRPAG09
                End If
                If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                    Dim TblNameSRRECPAG09 = maestra.GetHeaderTableName("eFact_SRECPAG09")
                    HeaderPagosRName = TblNameSRRECPAG09
                End If
                If Not String.IsNullOrEmpty(HeaderPagoTableName) Then
                    ' The general configuration is loaded only when no earlier call has set it. It
                    ' is then reused below for the query choice, the column list and the row
                    ' filling.
                    If MOD_General.gGeneralConfig Is Nothing Then
                        MOD_General.gGeneralConfig = New CLS_GeneralConfigDAO().GetGeneralConfiguracion()
                    End If
                    ' When TipoPagoClientes is anything other than NoFacturado, tip and grand
                    ' total are also read. The same test at the column list and at row filling
                    ' keeps the three parts in step.
                    If MOD_General.gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoFacturado Then
                        ' Only lines with a non-empty ComprobanteBookId are returned, so every row
                        ' read later has a linked book.
                        Query = String.Format("select B.IdDocumento,A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, cast(B.ImpPagado as float) as ImpPagado, A.FechaPago,B.PropinaPagada as Propina,B.GranTotal " &
                                              " from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento in ({2}) and A.num_doc > 0 and B.num_doc>0 and  isnull(A.ComprobanteBookId,'') <> '' ",
                                              HeaderPagoTableName, HeaderPagosDRName, UUIDs)
                    Else
                        Query = String.Format("select B.IdDocumento,A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, cast(B.ImpPagado as float) as ImpPagado, A.FechaPago " &
                                              "from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento in ({2}) and A.num_doc > 0 and B.num_doc>0 and isnull(A.ComprobanteBookId,'') <> '' ",
                                              HeaderPagoTableName, HeaderPagosDRName, UUIDs)
                    End If


                    Try
                        dtPagos = ExecuteDatatable(Query, Nothing, Nothing)
                    Catch ex As Exception
                        ' A failed query leaves dtPagos Nothing, and the method returns an empty
                        ' table with no columns.
                        dtPagos = Nothing
                    End Try

                    If Not dtPagos Is Nothing Then
                        If dtPagos.Rows.Count > 0 Then
                            dtResult.Columns.Add("UUID", Type.GetType("System.String"))
                            dtResult.Columns.Add("PUUID", Type.GetType("System.String"))
                            dtResult.Columns.Add("PFecha", Type.GetType("System.String"))
                            dtResult.Columns.Add("TFecha", Type.GetType("System.String"))
                            dtResult.Columns.Add("PImporte", Type.GetType("System.Decimal"))
                            dtResult.Columns.Add("FolioSeries", Type.GetType("System.String"))
                            dtResult.Columns.Add("FolioNumber", Type.GetType("System.String"))
                            dtResult.Columns.Add("IsCancelled", Type.GetType("System.Boolean"))
                            dtResult.Columns.Add("PBookId", Type.GetType("System.String"))
                            dtResult.Columns.Add("PId", Type.GetType("System.String"))
                            dtResult.Columns.Add("cxcFolioPoliza", Type.GetType("System.Decimal"))
                            dtResult.Columns.Add("cxcFolioPolizaCanc", Type.GetType("System.Decimal"))
                            If MOD_General.gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoFacturado Then
                                dtResult.Columns.Add("Propina", Type.GetType("System.Decimal"))
                                dtResult.Columns.Add("GranTotal", Type.GetType("System.Decimal"))
                            End If
                            ' Distinct book ids are collected so each book is queried once. For
                            ' example, rows for books 12, 12 and 15 give the list [12, 15].
                            Dim bookIds As New List(Of String)
                            For Each dtRow As DataRow In dtPagos.Rows
                                If Not bookIds.Contains(dtRow("ComprobanteBookId").ToString) Then
                                    bookIds.Add(dtRow("ComprobanteBookId").ToString)
                                End If
                            Next
                            Dim queryPagos As String = String.Empty
                            For Each _BookId As String In bookIds
                                ' Books that have any row in the series table are skipped. Their
                                ' payment lines find no match in the join below and are left out
                                ' of the result.
                                If dtSeriesPag.Select($"BookId={_BookId}").Length <= 0 Then
                                    Dim _dtPagos As DataRow()
                                    _dtPagos = dtPagos.Select($"ComprobanteBookId = '{_BookId}'")
                                    Dim ComprobantesId As String = String.Empty
                                    If Not _dtPagos Is Nothing AndAlso _dtPagos.Length > 0 Then
                                        ' The ids of one book are joined into a comma list. Two
                                        ' rows in book 12 with ids 101 and 102 give "101,102".
                                        For Each _dtRow As DataRow In _dtPagos
                                            If String.IsNullOrEmpty(ComprobantesId) Then
                                                ComprobantesId = _dtRow("ComprobanteId").ToString
                                            Else
                                                ComprobantesId &= $",{_dtRow("ComprobanteId").ToString}"
                                            End If
                                        Next
                                    End If

                                    If Not String.IsNullOrEmpty(ComprobantesId) Then
                                        If Not String.IsNullOrEmpty(queryPagos) Then
                                            ' The per-book selects share one column list, so UNION
                                            ' ALL can combine them into a single result fetched in
                                            ' one round trip.
                                            queryPagos &= " UNION ALL "
                                        End If
                                        ' With at most one series row, policy folios come from the
                                        ' direction's payments table. With more than one, the join
                                        ' table is taken from the OperationBookId of the first
                                        ' document in this book.
                                        If dtSeriesPag.Rows.Count <= 1 Then

                                            If CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas = CFDDirection Then
                                                HeaderPagosRName = maestra.GetHeaderTableName("eFact_SRECPAG09")
                                            End If
                                            ' The LEFT OUTER JOIN keeps documents that have no
                                            ' policy row, which leaves their cxcFolioPoliza values
                                            ' DBNull.
                                            queryPagos &= $"select {_BookId} as BookId, C.num_doc, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled,OP.cxcFolioPoliza,OP.cxcFolioPolizaCanc from dbENC{_BookId} C LEFT OUTER JOIN {HeaderPagosRName} OP ON C.FolioNumber = OP.FolioNumber AND C.FolioSeries= OP.FolioSerie where C.num_doc in ({ComprobantesId})"
                                        Else
                                            Dim _ComprobantesId = ComprobantesId.Split(",")
                                            Dim queryIdPago As String = $"Select num_doc,OperationId,OperationBookId from dbENC{_BookId} where num_doc In ({ComprobantesId})"
                                            ' Only the first returned row is read, so every
                                            ' document of the book is joined to the header table
                                            ' of that row's OperationBookId.
                                            Dim PagoOpBookId As Integer = ExecuteDatatable(queryIdPago, Nothing, Nothing).Rows(0)("OperationBookId")

                                            Dim bookInfo As CLS_BookInfo = BookComp.GetBook(PagoOpBookId)
                                            queryPagos &= $"Select {_BookId} As BookId, C.num_doc, C.UUID, C.InvoiceDate, C.FolioSeries, C.FolioNumber, C.IsCancelled,OP.cxcFolioPoliza,OP.cxcFolioPolizaCanc  from dbENC{_BookId} C LEFT OUTER JOIN {bookInfo.HeaderTableName} OP On C.FolioNumber = OP.FolioNumber And C.FolioSeries= OP.FolioSerie where C.num_doc in ({ComprobantesId})"
                                        End If

                                    End If
                                End If

                            Next

                            Dim dtPagosUnion As DataTable = Nothing
                            If Not String.IsNullOrEmpty(queryPagos) Then
                                dtPagosUnion = ExecuteDatatable(queryPagos, Nothing, Nothing)
                            End If


                            For Each dtRow As DataRow In dtPagos.Rows
                                If Not String.IsNullOrEmpty(dtRow("ComprobanteBookId").ToString.Trim) Then

                                    If Not dtPagosUnion Is Nothing Then
                                        Dim _dtPagd As DataRow()
                                        ' Each payment line is matched to its document by book id
                                        ' and document number. Only the first match is used, and a
                                        ' line without a match is not added.
                                        _dtPagd = dtPagosUnion.Select($"BookId = '{dtRow("ComprobanteBookId")}' and num_doc = '{dtRow("ComprobanteId")}'")
                                        If Not _dtPagd Is Nothing AndAlso _dtPagd.Length > 0 Then
                                            Dim NewRow As DataRow = dtResult.NewRow
                                            NewRow("UUID") = dtRow("IdDocumento").ToString
                                            NewRow("PUUID") = _dtPagd(0)("UUID").ToString.Trim
                                            NewRow("PFecha") = dtRow("FechaPago").ToString.Trim
                                            NewRow("TFecha") = _dtPagd(0)("InvoiceDate").ToString.Trim
                                            ' A NULL amount is stored as 0 so that the Decimal
                                            ' column always holds a number.
                                            NewRow("PImporte") = If(IsDBNull(dtRow("ImpPagado")), CDec(0), CDec(dtRow("ImpPagado")))
                                            NewRow("FolioSeries") = _dtPagd(0)("FolioSeries").ToString.Trim
                                            NewRow("FolioNumber") = _dtPagd(0)("FolioNumber").ToString.Trim
                                            ' IsCancelled is copied only when it has a value, so
                                            ' it stays DBNull rather than False when unknown.
                                            If Not IsDBNull(_dtPagd(0)("IsCancelled")) Then
                                                NewRow("IsCancelled") = _dtPagd(0)("IsCancelled")
                                            End If
                                            NewRow("PBookId") = dtRow("ComprobanteBookId")
                                            NewRow("PId") = dtRow("ComprobanteId")
                                            NewRow("cxcFolioPoliza") = _dtPagd(0)("cxcFolioPoliza")
                                            NewRow("cxcFolioPolizaCanc") = _dtPagd(0)("cxcFolioPolizaCanc")
                                            If MOD_General.gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoFacturado Then
                                                ' Missing tips and grand totals become 0 in the same
                                                ' way as the amount.
                                                NewRow("Propina") = If(IsDBNull(dtRow("Propina")), CDec(0), CDec(dtRow("Propina")))
                                                NewRow("GranTotal") = If(IsDBNull(dtRow("GranTotal")), CDec(0), CDec(dtRow("GranTotal")))
                                            End If

                                            dtResult.Rows.Add(NewRow)
                                        End If
                                    End If

                                Else
                                    ' Fallback for a line without a book. It sets only the date
                                    ' and amount, both written as text.
                                    Dim NewRow As DataRow = dtResult.NewRow

                                    Dim NewIDDoc As String = dtRow("IdDocumento").ToString
                                    NewRow("PFecha") = dtRow("FHA_ALTA").ToString.Trim
                                    NewRow("PImporte") = dtRow("ImpPagado").ToString.Trim
                                    dtResult.Rows.Add(NewRow)
                                End If
                            Next

                        End If
                    End If
                End If

                Return dtResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the first complement record in the m_BookName table whose OperacionGenericId
        ''' matches the given id. It returns Nothing when no row matches.
        ''' </summary>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_RecepcionPagosInfo
            Try
                Dim _Info As CLS_RecepcionPagosInfo = Nothing
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = Maestra.GetHeaderTableName(m_BookName)

                ' The id is an Integer, so it goes into the SQL as a plain number. Only rows with
                ' a positive num_doc count.
                Dim Query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", HeaderTable, GenericOperationId)
                Dim dt As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Extra matching rows are ignored, and GetEntityObject maps just the first
                    ' one.
                    _Info = GetEntityObject(dt.Rows(0))
                End If

                Return _Info
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a payment whose NumOperacion matches and that is marked isGenerated = 1, and
        ''' maps it to CLS_Pago. Because of top(1), the list holds at most one item. It is empty
        ''' when there is no match or the header table cannot be resolved.
        ''' </summary>
        Public Function GetComplementoByNumOperacion2(NumOperacion As String) As List(Of CLS_Pago)
            Try
                Dim datosFinalesPago As New List(Of CLS_Pago)
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = Maestra.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(HeaderTable) Then

                    ' Single quotes in NumOperacion are doubled so the value stays inside its
                    ' string literal.
                    Dim Query As String = String.Format("select top(1) * from {0} where (num_doc > 0) and (NumOperacion='{1}' and isGenerated = 1);", HeaderTable, Replace(NumOperacion, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dtRow As DataRow In dt.Rows
                            datosFinalesPago.Add(GetEntityObject2(dtRow))
                        Next
                    End If

                End If

                Return datosFinalesPago
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the complement record for a given operation id and book id. Unlike
        ''' GetComplementoByGenericId, it returns a new, empty CLS_RecepcionPagosInfo when nothing
        ''' matches or the table name is empty. Callers must therefore check its contents, because
        ''' it is never Nothing.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_RecepcionPagosInfo
            Try
                Dim complemento As New CLS_RecepcionPagosInfo
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTable As String = Maestra.GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(HeaderTable) Then

                    ' Both ids are Integers and are written into the SQL as numbers. Only the
                    ' first matching row with a positive num_doc is mapped.
                    Dim Query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});", HeaderTable, OperationId, OperationBookId)
                    Dim dt As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        complemento = GetEntityObject(dt.Rows(0))
                    End If

                End If

                Return complemento
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
