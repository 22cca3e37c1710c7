' Ribbon button handlers on this partial form act on the invoice rows checked in the grid, which
' are held by TempGridCheckMarksSelection. Most handlers follow one pattern: return at once if
' bEnableEvents is False, clear the flag, show a wait cursor and a status message, pass the
' selection to an InvoiceFunctions method, and restore the message, flag and cursor in Finally.
' The payment handler calls GetOperations to build one operation per checked row. It checks each
' operation against the client's accounting account and open balance, then picks a payment
' generator from the configured client payment type. FindProjectSinfZalrevik maps the configured
' project ids to a database name or a full connection string.
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Tools
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.GridControl
Imports LORVAVEX.MINETRA.WinForms.SplitControl
Imports DevExpress.XtraEditors
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class xFEC540011
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' This handler neither checks nor clears bEnableEvents, so it can open the find panel while
    ''' another ribbon action has the flag cleared.
    ''' </summary>
    Private Sub FilterBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            Me.InvoicesGridView.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " + ex.Message)
        End Try
    End Sub

    Private Sub CopyOperationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick
        ' bEnableEvents stops re-entry: a click that arrives while another action has the flag
        ' cleared returns here and does nothing. Finally sets the flag back, so an exception
        ' cannot leave every ribbon button disabled.
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando copiar las prefacturas de las facturas seleccionadas...")
            ' Copy gets the form's progress control as well as the selection. The schedule action
            ' also passes that control.
            Me.InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, Me.XtraProgressControl1)
        Catch ex As Exception
            MessageBox.Show($"CopyOperationBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            ' The catch shows its message box before Finally runs, so the status text and wait
            ' cursor stay until the user closes the box.
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub AddAddendaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando modificar los datos de la addenda...")
            ' Same guard pattern as copy, but no progress control is passed to the addenda call.
            Me.InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"AddendaBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExportXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")
            ' Only the checked-row selection is passed. Which rows are exported, and in what form,
            ' is decided inside InvoiceFunctions.
            Me.InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"ExportarXMLBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExportPDFBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
            Me.InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"BarLargeButtonItemExportarPDF_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub PrintBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")
            ' Print uses the same guard pattern, but its Finally also clears the checked rows.
            Me.InvoiceFunctions.PrintPDF(Me.TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"PrintBarButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
            ' This runs whether or not printing threw, so the user must check rows again after any
            ' print attempt. The other export handlers leave the selection as it is.
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub ExportWordBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando a Word las facturas seleccionadas...")
            ' Word export uses the same guard pattern as the XML and PDF exports.
            Me.InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"ExportWordBarButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both the BRIDATO and HEB buttons. It has no bEnableEvents guard and reads
    ''' only the first checked row (index 0), however many rows are checked. With no row checked it
    ''' does nothing.
    ''' </summary>
    Private Sub BarButtonItemBRIDATO_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemBRIDATO.ItemClick, BarButtonItemHEB.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' Each checked row is a DataRowView. Its num_doc, BookId and FolioSeries columns
                ' give the key used to load the comprobante.
                Dim InvoiceId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim InvoiceBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId"))
                Dim FolioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.Id = InvoiceId
                ComprobanteInfo.ComprobanteBookId = InvoiceBookId
                ComprobanteInfo.FolioSeries = FolioSeries

                ' The object returned by GetComprobante replaces the instance that held only the
                ' key fields.
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBal As New CLS_SerieBAL
                ' The lookup chain runs comprobante, then serie by the comprobante's SerieId, then
                ' operation by that serie and the comprobante's operation book and id.
                SerieInfo = SerieBal.GetSerie(ComprobanteInfo.SerieId)

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionBAL As New CLS_OperacionBAL
                OperacionInfo = OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                ' The addenda is chosen by receptor RFC, operation type and order number.
                ' TipoOperacion is turned into its integer value and then into text, so an enum
                ' value of 3 is passed as "3".
                Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, CStr(CInt(OperacionInfo.TipoComprobante.TipoOperacion)), OperacionInfo.NumeroOrden)
                ' If no addenda matches, the handler ends quietly with no message.
                If AddendaInfo Is Nothing Then Exit Sub

                Dim AddendaBAL As New CLS_AddendaBAL
                Dim dt As New DataTable
                ' The document id table is looked up with the addenda's book id and the
                ' operation's id and book id.
                dt = AddendaBAL.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
            End If
        Catch ex As Exception
            MessageBox.Show($"BarButtonItemBRIDATO_ItemClick: {ex.Message}")
        End Try

    End Sub

    Private Sub AgendarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgendarBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The prompt states how many checked rows the schedule call will work on.
            If MessageBox.Show($"¿Confirma que desea agendar las [{Me.TempGridCheckMarksSelection.SelectedCount}] facturas seleccionadas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.SetProgramMessage("Calendarizando factura seleccionada...")
                Me.InvoiceFunctions.SendInvoiceToFacturasFijas(TempGridCheckMarksSelection, Me.XtraProgressControl1)
                ' The success box appears only if the schedule call returned without throwing. Its
                ' text is singular whatever the count was.
                MessageBox.Show("Factura agendada correctamente.",
                                "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show($"AgendarBarButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub VerAcuseBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles VerAcuseBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando visualizar el Acuse de la factura...")
            ' The form itself is passed along with the selection, unlike the export handlers,
            ' which pass only the selection.
            InvoiceFunctions.ShowAcuse(Me.TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show($"VerAcuseBarButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExportarAcuseBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportarAcuseBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.SetProgramMessage("Intentando exportar el Acuse xml de las facturas seleccionadas...")
            ' Uses the same guard pattern. The checked rows go to ExportAcuseCancelado.
            Me.InvoiceFunctions.ExportAcuseCancelado(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show($"ExportarAcuseBarButtonItem_ItemClick: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' There is no bEnableEvents guard. An empty selection shows a message and exits before the
    ''' search refresh at the end.
    ''' </summary>
    Private Sub ValidarVsSATBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ValidarVsSATBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Exit Sub
            End If

            ' Once the zero test has passed, SelectedCount is above zero, so this test always
            ' holds.
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' No arguments are passed to the validation call.
                ValidateEstatusOnSAT()
            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

        ' The search is re-run after validation, even when validation threw and its message was
        ' shown. It is not re-run when nothing was selected.
        SearchSimpleButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Payment handler. When ProcesoPagosGSMfrm returns True, the other payment flow runs instead
    ''' and this handler exits before touching bEnableEvents.
    ''' </summary>
    Private Sub PagoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        If ProcesoPagosGSMfrm() = True Then
            ProcesoPagosGSMfrm_ItemClick()
            Exit Sub
        End If
        Me.bEnableEvents = False
        Try
            ' The wait form is opened only if it is not already visible. GetOperations makes the
            ' same check, so both can call it safely in sequence.
            If Not Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
            Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

            ' The general configuration is loaded only on first use and kept in the shared
            ' gGeneralConfig. The accounting connection string is fetched only while it is still
            ' empty.
            If gGeneralConfig Is Nothing Then
                Dim cls_general As New CLS_GeneralConfigBAL
                gGeneralConfig = cls_general.LoadGeneralConfiguracion
            End If

            If Not gGeneralConfig Is Nothing Then
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    Call GetSinfConnectionString()
                End If
            Else
                ' Throwing here goes to the catch, which shows the message. Finally then closes
                ' the wait form and restores the flag.
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

            ' The payment class is given the form's splash manager and status bar item.
            Dim clsRecepcionPagos As New CLS_RecepcionPagos
            clsRecepcionPagos.SplashScreenManager1 = Me.SplashScreenManager1
            clsRecepcionPagos.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
            Dim Operations As List(Of CLS_OperacionInfo)
            ' GetOperations returns operations in checked-row order, so index i below matches
            ' GetSelectedRow(i) when the grid's Email column is read.
            Operations = GetOperations()
            Dim nextOperation As CLS_OperacionInfo = Nothing
            Dim client = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            For i As Integer = 0 To Operations.Count - 1
                Dim ClienteInfo As New CLS_ClientInfo

                ' An IDCliente of 0 means the client is looked up by RFC alone. Otherwise the RFC
                ' and the id are used together.
                If Operations(i).IDCliente = 0 Then
                    ClienteInfo = client.GetClient(Operations(i).Receptor.Rfc)
                Else
                    ClienteInfo = client.GetClient(Operations(i).Receptor.Rfc, Operations(i).IDCliente)
                End If

                ' Validation is all-or-nothing. The first row that fails throws, and because
                ' payment generation comes after the loop, nothing is generated for any row.
                If ClienteInfo Is Nothing OrElse String.IsNullOrEmpty(ClienteInfo.CveCtaContable) Then
                    Throw New Exception($"El cliente con rfc [{Operations(i).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                End If

                'Revisamos si la cuenta efectivamente tiene saldo de esta factura
                Dim polizaBAL = New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                ' The open balance is read from the accounting connection using the client's
                ' account key and the invoice's folio number.
                Dim saldo As Double = Convert.ToDouble(polizaBAL.GetSaldoFactura(ClienteInfo.CveCtaContable, Operations(i).FolioNumber))
                ' An invoice counts as not posted when cxcFolioPoliza is empty or "0".
                If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then
                    Throw New Exception($"La factura [{Operations(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                End If
                ' A balance of 0 means the invoice is fully paid, and a negative balance is
                ' rejected the same way, so one such row blocks the whole batch.
                If saldo <= 0 Then
                    Throw New Exception($"Se selecciono al menos una factura pagada en su totalidad")
                End If

                'Si el grid de facturas contiene correos validos capturados al timbrar, continuar.
                If TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email").ToString <> "" Then
                    Operations(i).Receptor.Email = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email").ToString
                End If

                'realizamos los pagos con el regimen fiscal del cliente contable
                Operations(i).Receptor.RegimenFiscalReceptor = ClienteInfo.RegimenFiscalReceptor
            Next

            ' GetOperations always returns a list, never Nothing. With no checked rows the list is
            ' empty, so nothing is generated and no message is shown.
            If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
                Dim iPAGO As Boolean = False
                ' Any other payment type, including an unset one, falls back to the same call as
                ' LORVAVEX.
                Select Case gGeneralConfig.TipoPagoClientes
                    Case CLS_GeneralConfigInfo.eTipoClientePago.LORVAVEX
                        ' nextOperation starts as Nothing. The success message below appears only
                        ' if it is no longer Nothing after the chosen call.
                        iPAGO = clsRecepcionPagos.GenerarPago(Operations, nextOperation, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                    Case CLS_GeneralConfigInfo.eTipoClientePago.OASIS
                        iPAGO = clsRecepcionPagos.GenerarPagoOASIS(Operations, nextOperation, False, 0)
                    Case CLS_GeneralConfigInfo.eTipoClientePago.MIDATIA
                        ' The third payment type calls a different generator and passes one more
                        ' False argument.
                        iPAGO = clsRecepcionPagos.GenerarPagoHotelGenerico(Operations, nextOperation, False, 0, False)
                    Case Else
                        iPAGO = clsRecepcionPagos.GenerarPago(Operations, nextOperation, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                End Select

                ' On success the flag is set back to True before the search click, so the grid
                ' refresh runs with events enabled.
                If iPAGO Then
                    Me.bEnableEvents = True
                    SearchSimpleButton.PerformClick()
                    If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
                    Dim sComprobante As String = ""
                    ' If the generator returned True but nextOperation is still Nothing, no
                    ' message is shown. The grid has still been refreshed.
                    If nextOperation IsNot Nothing Then
                        sComprobante = $" y el comprobante [{nextOperation.FolioSerie}-{nextOperation.FolioNumber}]"
                        MessageBox.Show($"Pago generado correctamente con la poliza [{nextOperation.cxcFolioPoliza}]{sComprobante}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            ' Finally closes the wait form on every path, including success and exceptions thrown
            ' from GetOperations.
            If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds one operation per checked row, in selection order, by going from grid row to serie,
    ''' comprobante and operation. It opens the wait form and leaves it open for the caller to
    ''' close.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBAL As New CLS_SerieBAL
        Dim ComprobanteBAL As New CLS_ComprobanteBAL
        Dim OperacionBAL As New CLS_OperacionBAL
        Dim Operations As New List(Of CLS_OperacionInfo)

        If Not Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
        Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        ' With zero checked rows the loop does not run and an empty list is returned.
        For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
            Dim InvoiceId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"))
            Dim InvoiceBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))
            Dim FolioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString

            Dim SerieInfo As New CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo

            ' Here the serie is resolved from the grid's FolioSeries text, while the BRIDATO
            ' handler resolves it from the comprobante's SerieId.
            SerieInfo = SerieBAL.GetSeriesBySerie(FolioSeries)

            ComprobanteInfo.Id = InvoiceId
            ComprobanteInfo.ComprobanteBookId = InvoiceBookId

            ' The comprobante returned by GetComprobante replaces the key-only instance. Its
            ' operation book and id then select the operation.
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

            ' The operation is added at position i, so the list stays aligned with
            ' GetSelectedRow(i).
            Operations.Add(OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next
        Return Operations
    End Function

    ''' <summary>
    ''' Indica el conectionstring
    ''' </summary>
    ''' <param name="Proyecto">recibe un string Sinf o zalrevik para especificar la conexión</param>
    ''' <returns>ConnectionString</returns>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        ' Returns Nothing when no project matches, when the project list is empty, when Proyecto
        ' is neither "Sinf" nor "Zalrevik" (case-sensitive), or when any error occurs. "Sinf"
        ' yields only a database name; "Zalrevik" yields a full connection string.
        Dim result As String = Nothing
        ' Any exception is swallowed, and the caller gets whatever result held at that moment,
        ' usually Nothing.
        Try

            Dim projectBal = New CLS_Project
            Dim projects = projectBal.DeserializeProjects
            ' A Nothing or empty project list skips both branches, so the result stays Nothing.
            If projects IsNot Nothing AndAlso projects.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        ' The loop does not stop at a match. If several projects share the wanted
                        ' id, the last one wins.
                        For Each projectInfo In projects
                            ' An IdSINFProject of 0 means the global ProjectCode is used instead.
                            ' For example, an IdSINFProject of 0 and a ProjectCode of "12" select
                            ' the project whose Id is 12.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If projectInfo.Id = CDbl(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode) Then
                                    result = projectInfo.EbookDatabase
                                End If
                            Else
                                If projectInfo.Id = gGeneralConfig.IdSINFProject Then
                                    result = projectInfo.EbookDatabase
                                End If
                            End If
                        Next

                    Case "Zalrevik"
                        For Each projectInfo In projects
                            ' An IdZalrevikProject of 0 falls back to the global ProjectCode, just
                            ' as the Sinf branch does.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If projectInfo.Id = CDbl(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode) Then
                                    ' The connection string is built from the project's eBook
                                    ' server, user, password and database.
                                    result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
                                End If
                            Else
                                If projectInfo.Id = gGeneralConfig.IdZalrevikProject Then
                                    result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' No bEnableEvents guard. This opens a print preview of the invoice grid as currently shown.
    ''' </summary>
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.InvoicesGridView.ShowPrintPreview()
    End Sub
End Class
