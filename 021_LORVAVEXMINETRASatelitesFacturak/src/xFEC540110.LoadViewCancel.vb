' Shows the invoices (or receipts) issued in a period in a DevExpress grid with check-mark
' selection, and runs ribbon actions on the checked rows through a shared CLS_Invoices instance
' created during Load. Load sets up the grid, the general configuration, permissions, extra
' columns, the default year and month, and the saved layout. FormClosing saves that layout again.
' Every action handler first checks bEnableEvents and clears it while it works, so a second event
' arriving during the work is ignored; each one restores the flag, cursor and status message in
' its Finally block. The cancel action is the longest path: a payment check, the cancellation
' itself, an optional export of the cancellation to an external project, CxC accounting, resending
' the acknowledgement, and a fresh search.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns

Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.ElectronicInvoicing
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports Locale = LORVAVEX.MINETRA.Satelites.Facturak.Locale
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.InterfazSAT
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MOD_Cancelar
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Class Level Variable Declarations"

#End Region

#Region "Form Events"
    ''' <summary>
    ''' bStart makes the setup run only once per form instance. bEnableEvents is cleared during
    ''' setup, so handlers that check it do nothing meanwhile. The Finally block restores the flag
    ''' and cursor even when a step throws.
    ''' </summary>
    Private Sub xFEC540110_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If (Me.bStart) Then
            Me.bStart = False
            If (Me.bEnableEvents) Then
                Me.bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor
                ' Me Name
                FormNameBarStaticItem.Caption = Me.Name()
                Try
                    Me.InvoicesGridView.ShowFindPanel()
                    ' The ribbon actions read the rows to work on from this check-mark selection
                    ' over InvoicesGridView, not from the focused row, so it has to exist before
                    ' any button handler runs.
                    Me.TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(Me.InvoicesGridView)
                    ' The configuration is loaded only while gGeneralConfig is still Nothing, so a
                    ' value that is already set is reused. The PDF button below and the cancel
                    ' handler both read it.
                    If (gGeneralConfig Is Nothing) Then gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                    Me.LoadUserPermissions()

                    ' The extra columns are configured before the saved layout is restored further
                    ' down, so the restored layout is applied after these column settings.
                    Me.VerifyExtraColumnsAndModulesConfiguration()
                    Me.VerifyExtraColumnsOfOperation()
                    Me.SetCxcColumns()

                    ' Sets the default search period to the current year, with the month name
                    ' taken from the current month number.
                    YearSpinEdit.Value = Now.Year
                    MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                    ' Count - 1 is the last zero-based index. With 10 columns the loop visits
                    ' indexes 0 through 9 and sets each column's auto-filter to "contains"
                    ' matching.
                    Dim total As Integer = Me.InvoicesGridView.Columns.Count() - 1
                    For i As Integer = 0 To total
                        Me.InvoicesGridView.Columns.Item(i).OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains
                    Next

                    ' InvoiceFunctions stays Nothing until this line runs. The button handlers and
                    ' FormClosing all use it, and FormClosing checks it for Nothing.
                    InvoiceFunctions = New CLS_Invoices
                    InvoiceFunctions.RestoreDevexpressLayout(Me, Me.InvoicesGridView)

                    ' m_IsReciboNet = True gives the receipts title; any other value gives the
                    ' invoices title.
                    Text = IIf(m_IsReciboNet = True, "Recibos Emitidos", "Facturas Emitidas")

                    ' The search-by-folio button is shown only when the named subset configuration
                    ' exists; otherwise it keeps its designer visibility.
                    If Not IsNothing(New CLS_SubSet().GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")) Then
                        BuscarXFolioBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End If

                    ' The PDF viewer button is visible only when the configuration says PDFs are
                    ' stored in the database.
                    VerPDFFileBarButtonItem.Visibility = IIf(gGeneralConfig.SavePDFInDB, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)

                Catch ex As Exception
                    ' If a step fails, the steps after it are skipped, and the message carries the
                    ' handler name as a prefix.
                    MessageBox.Show(String.Format("xFEC540110_Load: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub xFEC540010_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' InvoiceFunctions is created during Load, so the layout is saved only when Load has got
        ' that far.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, Me.InvoicesGridView)
    End Sub

    ''' <summary>
    ''' Rows whose isCancelled cell is True get a salmon-to-seashell background. A negative
    ''' RowHandle marks a special row, such as a group row, which has no data cells, so it is
    ''' skipped.
    ''' </summary>
    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle

        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If e.RowHandle >= 0 Then
            Dim isCancelled_ As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If isCancelled_ = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same highlighting for the payments grid, which reads the IsCancelled column instead.
    ''' </summary>
    Private Sub PagosGridView_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle

        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If e.RowHandle >= 0 Then
            Dim isCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled")))
            If isCancelled = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If


    End Sub

#End Region

#Region "BarManager"

    ''' <summary>
    ''' Shared handler pattern: act only while bEnableEvents is True, clear it during the work, show
    ''' any exception with the handler name, and restore the message, flag and cursor in Finally.
    ''' </summary>
    Private Sub ViewBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar la factura...")
                InvoiceFunctions.PrintPreview(Me.TempGridCheckMarksSelection)
            Catch exception As Exception
                MessageBox.Show(String.Format("ViewBarButtonItem_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub XMLViewerBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el XML de la factura...")
                InvoiceFunctions.ShowXML(Me.TempGridCheckMarksSelection, Me)
            Catch exception As Exception
                MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub VerPDFFileBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el PDF de la factura...")
                InvoiceFunctions.ShowPDF(Me.TempGridCheckMarksSelection, Me)
            Catch exception As Exception
                MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ReSendBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReSendBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando reenviar las facturas seleccionadas...")
                ' Moves focus forward to the next control before the selected invoices are
                ' emailed.
                Me.ProcessTabKey(True)
                InvoiceFunctions.ReSendByEmail(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, False)
            Catch exception As Exception
                MessageBox.Show(String.Format("ReSendBarButtonItem_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Cancels exactly one checked invoice. The Finally block always clicks the search button, so
    ''' the grid is reloaded after every outcome, including the early Returns.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then

            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' flag holds the result of InvoiceFunctions.Cancel; the CxC accounting below runs only
            ' when it is True.
            Dim flag As Boolean = False
            Dim cOperacion As String = Nothing
            Dim serieInfo As CLS_SerieInfo = New CLS_SerieInfo
            Dim serieBAL As BusinessLayer.CLS_SerieBAL = New BusinessLayer.CLS_SerieBAL

            ' Becomes True only when the user agrees to cancel an unstamped payment together with
            ' the invoice; it is then passed to Cancel.
            Dim IsDevolucion As Boolean = False

            Try
                ' A Return here still runs Finally, so the flag is restored and the search is
                ' repeated.
                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.",
                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' Checking two or more rows clears the whole selection and cancels nothing, so one
                ' invoice is handled per click.
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}" +
                        "solo se puede Cancelar de una por una.{0}" +
                        "No se realizará ninguna acción.", vbCrLf),
                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Return
                End If
                ' num_doc and BookId from the checked row identify the stored voucher;
                ' GetComprobante reloads it to get its version.
                Dim cId As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim cBookId As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")

                Dim cComprobanteInfo As New CLS_ComprobanteInfo
                Dim cComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL

                cComprobanteInfo.Id = cId
                cComprobanteInfo.ComprobanteBookId = cBookId

                cComprobanteInfo = cComprobanteBAL.GetComprobante(cComprobanteInfo)

                ' The payment check runs only when the configured version is CFDI33, the voucher
                ' version is "3.3", and the row's Total differs from its Saldo. A Saldo that is
                ' DBNull or empty counts as 0. Example: Total 1160 with Saldo 1160 skips the
                ' check; Saldo 500, or a null Saldo (taken as 0), looks up payments by UUID.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And cComprobanteInfo.Version = "3.3" AndAlso CDec(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString()) <> CDec(IIf(Not IsDBNull(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = VariantType.Empty, CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0)) Then
                    Dim pagosInfo As DataTable = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                    ' Only the first returned payment row is examined, and only when its
                    ' IsCancelled text, after trimming, is not "True".
                    If Not pagosInfo Is Nothing AndAlso pagosInfo.Rows.Count > 0 AndAlso pagosInfo.Rows(0)("IsCancelled").ToString().Trim() <> "True" Then

                        ' An empty PUUID means the payment is not stamped. The user may cancel
                        ' that payment along with the invoice, and answering No returns without
                        ' cancelling anything. A stamped payment blocks the cancellation outright.
                        If String.IsNullOrEmpty(pagosInfo.Rows(0)("PUUID").ToString()) Then
                            Dim respuestaCancelarPago As DialogResult = MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
                            If respuestaCancelarPago = DialogResult.Yes Then
                                Dim cInv = New CLS_InvoicesPagos
                                IsDevolucion = True
                                ' The payment cancellation is requested before the invoice
                                ' cancellation below.
                                cInv.CancelarPago(pagosInfo.Rows(0)("idPago").ToString(), False)
                            Else
                                Return
                            End If


                        Else
                            ' The format string has no placeholder, so vbCrLf is not used and the
                            ' text is shown as written.
                            MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbCrLf),
                       "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If


                    End If
                End If


                Me.SetProgramMessage("Intentando cancelar la factura seleccionada...")
                ' Cancel receives the selection, the progress control and IsDevolucion. Its
                ' Boolean result drives the accounting, while GetSeCancelo is read separately for
                ' the export.
                flag = InvoiceFunctions.Cancel(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, IsDevolucion, False)

                ' The export runs only when InvoiceFunctions reports a cancellation, a project id
                ' greater than 0 is configured, and automatic sending is enabled.
                If InvoiceFunctions.GetSeCancelo() AndAlso gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then


                    Dim objZalrevikProyect As CLS_ProjectInfo = New CLS_ProjectInfo
                    Dim strZalrevikConnString As String = Nothing

                    ' The connection string comes from FindProjectSinfZalrevik first. If that is
                    ' blank, the project is read locally by id, then through the license service
                    ' if the local lookup returns Nothing, and the string is built from the
                    ' project's server, user, password and database.
                    strZalrevikConnString = FindProjectSinfZalrevik("Zalrevik")
                    If String.IsNullOrWhiteSpace(strZalrevikConnString) Then
                        Dim licenseService As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy()
                        licenseService.LicenseServiceActive()
                        objZalrevikProyect = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                        If objZalrevikProyect Is Nothing Then
                            objZalrevikProyect = licenseService.GetProject(gGeneralConfig.IdZalrevikProject)
                        End If
                        strZalrevikConnString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(objZalrevikProyect.EbookServer, objZalrevikProyect.EbookUser, objZalrevikProyect.EbookPassword, objZalrevikProyect.EbookDatabase)
                    End If

                    Dim objIoXml As CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                    Dim interface2Zalrevik As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik
                    Dim iTotalClientsExported As Integer = 0
                    Dim iTotalClientsNoTaxid As Object = 0


                    ' Every checked row is visited. A row with an empty UUID is counted in
                    ' iTotalClientsNoTaxid instead of being sent.
                    For iClientIndex As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount() - 1
                        If Not String.IsNullOrEmpty(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(iClientIndex), DataRowView)("UUID").ToString.Trim()) Then
                            Try
                                ' A non-empty hashtable means errors. The Throw leaves the For
                                ' Each at the first key, so the inner Catch shows only that
                                ' entry's text and the row is not marked. A failure on one row
                                ' does not stop the loop over the others.
                                Dim hashResult As Hashtable = interface2Zalrevik.StartCancelacion(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(iClientIndex), DataRowView)("UUID"), strZalrevikConnString, Me.SplashScreenManager1, "Clientes", iTotalClientsExported)
                                If Not hashResult Is Nothing AndAlso hashResult.Keys.Count > 0 Then
                                    For Each key As String In hashResult.Keys
                                        Throw New Exception(hashResult.Item(key))
                                    Next
                                Else
                                    ' An empty or Nothing result marks the row as exported by
                                    ' setting IsInZalrevik to 1.
                                    CType(Me.TempGridCheckMarksSelection.GetSelectedRow(iClientIndex), DataRowView)("IsInZalrevik") = 1
                                    ' DoEvents processes pending window messages, so the form can
                                    ' repaint between rows.
                                    Application.DoEvents()
                                End If
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Try
                        Else
                            iTotalClientsNoTaxid = iTotalClientsNoTaxid + 1
                        End If
                    Next

                End If
                If flag Then
                    Dim cSerie As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                    Dim cLSOperacionBAL As CLS_OperacionBAL = New CLS_OperacionBAL

                    ' The series is resolved from FolioSeries, and the operation is found from
                    ' that series and FolioNumber. Accounting runs only for an operation that is
                    ' neither blank nor "0".
                    serieInfo = serieBAL.GetSeriesBySerie(cSerie)
                    Dim cFolioNumber As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()

                    cOperacion = cLSOperacionBAL.GetOperacionByFolioNumber(serieInfo, CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString())
                    If gGeneralConfig.CxCContabilizaAutomatica Then
                        If Not String.IsNullOrWhiteSpace(cOperacion) And cOperacion <> "0" Then

                            ' idCxCProcesoDeContabilizacion selects the accounting routine. 0 uses
                            ' the standard CLS_ContabilizaBAL, 1 does nothing, 2 uses the
                            ' CLS_ContabilizaBAL in the Procesos sub-namespace, and any other
                            ' value does nothing.
                            If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then ' Standard
                                Dim cMensaje As String = ""
                                Dim cLSContabilizaBAL As Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL = New Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                Dim cLibro As Integer = serieInfo.BookId
                                ' The folio string is converted implicitly to Integer. A
                                ' non-numeric folio throws, and the outer Catch reports it.
                                Dim cfolio As Integer = cFolioNumber
                                ' The series' operation type picks the entry: Ingreso is posted
                                ' with ContabilizaFactura("C", ...), Egreso with
                                ' ContabilizaNotaDeCredito. Any other type posts nothing. Each
                                ' result is shown to the user.
                                Dim nOperacion As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = cLSContabilizaBAL.ObtenInfoFACTURA(serieInfo.Serie, cfolio)
                                'Identificar si es factura o notas de credito
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                    cMensaje = cLSContabilizaBAL.ContabilizaFactura("C", nOperacion)
                                    MessageBox.Show(String.Concat("CxC Contabilización Cancelación Factura: ", cMensaje), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                    cMensaje = cLSContabilizaBAL.ContabilizaNotaDeCredito("C", nOperacion, Nothing, "")
                                    MessageBox.Show(String.Concat("CxC Contabilización Cancelación Nota: ", cMensaje), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If


                            ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 1 Then

                            ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                                Dim cMensaje As String = ""
                                Dim cLSContabilizaBAL As Satelites.Facturak.BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL = New Satelites.Facturak.BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                                Dim cLibro As Integer = serieInfo.BookId
                                Dim cfolio As Integer = cFolioNumber
                                Dim nOperacion As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = cLSContabilizaBAL.ObtenInfoFACTURA(serieInfo.Serie, cfolio)

                                ' Process 2 handles only the Ingreso type; credit notes get no
                                ' entry on this path.
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                    cMensaje = cLSContabilizaBAL.ContabilizaFactura("C", nOperacion)
                                    MessageBox.Show(String.Concat("CxC Contabilización Cancelación Factura: ", cMensaje), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If


                            End If


                        End If

                    End If
                End If
                ' The acknowledgement resend does not depend on flag. It needs IsCancelledSAT on
                ' the checked row to be non-null and True, and IsAutoSendAcuse to be enabled.
                If Not IsDBNull(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) Then
                    If CBool(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) = True AndAlso gGeneralConfig.IsAutoSendAcuse Then
                        Dim cIdCancelado As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim cBookIdCancelado As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim cSerie As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                        Dim cComprobanteCancelado As New CLS_ComprobanteInfo
                        Dim cComprobanteCanceladoBAL As New BusinessLayer.CLS_ComprobanteBAL
                        cComprobanteCancelado.Id = cIdCancelado
                        cComprobanteCancelado.ComprobanteBookId = cBookIdCancelado
                        ' The voucher is reloaded. The invoices are resent only when it is found
                        ' with Id > 0 and a non-empty AcuseCancelado; otherwise a status message
                        ' is set, which Finally then clears.
                        cComprobanteCancelado = cComprobanteCanceladoBAL.GetComprobante(cComprobanteCancelado)
                        If Not cComprobanteCancelado Is Nothing AndAlso cComprobanteCancelado.Id > 0 Then
                            If Not (IsDBNull(cComprobanteCancelado.AcuseCancelado) Or cComprobanteCancelado.AcuseCancelado = "") Then
                                Me.SetProgramMessage("Intentando reenviar las facturas seleccionadas junto con el acuse...")
                                Me.ProcessTabKey(True)
                                InvoiceFunctions.ReSendByEmail(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, False)
                                Me.SetProgramMessage("")
                            Else
                                Me.SetProgramMessage("No se encontró el acuse de cancelación...")
                            End If
                        End If
                    End If

                End If

            Catch exception As Exception
                MessageBox.Show(String.Format("CancelBarButtonItem_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Reloads the grid so that the cancellation state and the IsInZalrevik marks come
                ' from the stored data.
                Me.SearchSimpleButton.PerformClick()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Exports InvoicesGridControl as it is currently shown to an Excel file and opens it; the
    ''' payments grid is not included.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar la vista actual a Excel...")
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.InvoicesGridControl)
            Catch exception As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", exception.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region


End Class
