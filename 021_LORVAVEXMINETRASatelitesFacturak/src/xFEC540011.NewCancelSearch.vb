' Handles three actions on a grid of issued invoices for a chosen month: cancelling one checked
' invoice, exporting the grid to Excel, and reloading the grid. Each handler is guarded by the
' shared bEnableEvents flag, which it clears on entry and restores in Finally, so a click that
' arrives while another handler is running is ignored. Cancellation reads the checked row from
' TempGridCheckMarksSelection, checks the stored record and its remote status, cancels pending
' payments, calls InvoiceFunctions.Cancel, and then runs optional follow-up steps chosen by
' gGeneralConfig. Its Finally block ends by clicking SearchSimpleButton, so the grid reloads after
' every cancel attempt, whether it succeeded, failed or stopped early. The search handler then
' relates each invoice row to its payment rows by UUID.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports BlobStorage.Enums
Imports BlobStorage.EntityObjects
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports DevExpress.Utils.Drawing
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Reportes

Partial Public Class xFEC540011
    Inherits WinForms.eBookGeneralRibbonForm

#Region "DECLARATION"

    ''' <summary>
    ''' Cancels exactly one checked invoice. Every Return or Exit Sub inside the Try still runs the
    ''' Finally block, which restores the cursor and the event flag and then reloads the grid. Steps
    ''' run in a fixed order: selection checks, remote status checks, payment checks, the cancel
    ''' call, a reload of the record, the CancelarEnZalrevik step, accounting, sending the receipt,
    ''' and finally a notice when the receiver must accept.
    ''' </summary>
    Private Sub NewCancelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            ' bResultCancel holds the result of InvoiceFunctions.Cancel. bPagoCancel becomes True
            ' once any pending payment has been cancelled, and it is passed on to that same call.
            Dim bResultCancel As Boolean = False
            Dim bPagoCancel As Boolean = False

            ' A local wait-form manager, separate from the form's SplashScreenManager1 field. It
            ' is shown and closed around each slow step and disposed in Finally.
            Dim SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), False, False)

            Dim SearchMessage As String = Nothing
            Dim gSerie As New CLS_SerieInfo
            Dim SerieBAL As New CLS_SerieBAL

            Try

                ' With no rows checked, the handler returns at once. The Finally block still
                ' refreshes the grid.
                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' Cancelling two or more invoices is refused as a whole. The checks are cleared so
                ' the user has to select one row again.
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Return
                End If

                ' num_doc and BookId from the checked row form the key for GetComprobante, which
                ' returns the full stored record that the later steps use.
                Dim idCFD As Integer = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim idBook As Integer = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                Dim bal As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                comprobante.Id = idCFD
                comprobante.ComprobanteBookId = idBook
                comprobante = bal.GetComprobante(comprobante)
                Dim dTotal As Decimal = comprobante.Total
                Dim infoCFDI As CLS_CfdiStatusInfo
                ' The comparison ignores case, so "mxn" also counts as the local currency. For any
                ' other currency with a nonzero Paridad, the total sent to the status lookup is
                ' Total divided by Paridad, e.g. 1000 / 20 = 50. A zero Paridad leaves the total
                ' unchanged and avoids dividing by zero.
                If String.Compare(comprobante.Moneda, "MXN", True) <> 0 AndAlso comprobante.Paridad <> 0 Then
                    dTotal = (comprobante.Total / comprobante.Paridad)
                End If
                infoCFDI = (CLS_ComprobanteBAL.GetCfdiStatus(comprobante.EmisorRFC, comprobante.ReceptorRfc, dTotal, comprobante.UUID))
                ' The status strings returned by GetCfdiStatus are turned into enums.
                ' eEsCancelable is tested below by its numeric value 3.
                Dim EstatusCancelacionEnum As CLS_ComprobanteInfo.eEstatusCancelacion = CLS_CancelacionCFDI.GetEnumEstatusCancelacion(infoCFDI.EstatusCancelacion)
                Dim eEsCancelable As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(infoCFDI.EsCancelable)
                ' A document the remote lookup cannot find blocks cancellation only when
                ' CFDIEnProduccion is set. In any other configuration the handler goes on.
                If infoCFDI.Estado = "No Encontrado" AndAlso gGeneralConfig.CFDIEnProduccion Then
                    MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} no se Puede Cancelar, porque no se encuenta en el SAT.", comprobante.FolioSeries, comprobante.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                'Facturas no cancelables
                If eEsCancelable = 3 Then
                    ' For an invoice marked not cancelable, the user must answer Yes to continue.
                    ' Any other answer ends the handler before anything is changed.
                    If (MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} solo se puede Cancelar por un motivo 01 'Comprobantes emitidos con errores con relación' relacionando el UUID que sustituye (nuevo), esto al tener un estatus de No Cancelable.¿Desea continuar?", comprobante.FolioSeries, comprobante.FolioNumber), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> vbYes) Then
                        Exit Sub
                    End If
                End If
                ' This test uses the status stored in the local record, not the remote status. An
                ' invoice already waiting for the receiver's acceptance is not sent again.
                If (comprobante.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso) Then
                    MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} ya se encuentra en proceso de cancelación.", comprobante.FolioSeries, comprobante.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Payment checks run only for CFDI 3.3 and 4.0. Other versions go straight to the
                ' cancel call.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 OrElse gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    ' A DBNull or empty Saldo counts as 0. The row's Total and Saldo are then
                    ' compared as decimals.
                    Dim saldoCFDI As Decimal = CDec(IIf(Not IsDBNull(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not (TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = vbEmpty), TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0))
                    Dim totalCFDI As Decimal = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString()
                    ' When the balance differs from the total, some amount has been applied, so
                    ' the payment records linked to the invoice's UUID are loaded. Example: Total
                    ' 1160 with Saldo 1160 skips this block, while Total 1160 with Saldo 0 enters
                    ' it.
                    If totalCFDI <> saldoCFDI Then
                        Dim dtrecepcionpagos As DataTable = (New Complementos.CLS_RecepcionPagosBAL()).GetComprobantesByUUID(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                        Dim pagosPorCancelar As New List(Of String)
                        For Each drNew As DataRow In dtrecepcionpagos.Rows
                            If dtrecepcionpagos IsNot Nothing Then
                                If dtrecepcionpagos.Rows.Count > 0 Then
                                    ' Payment rows already cancelled are ignored. Only active
                                    ' payments can stop the invoice from being cancelled or be
                                    ' queued for cancellation.
                                    If drNew("IsCancelled").ToString.Trim <> "True" Then
                                        ' An empty PUUID marks a payment that has not been
                                        ' stamped. The user may queue it to be cancelled together
                                        ' with the invoice; answering No ends the handler.
                                        If String.IsNullOrEmpty(drNew("PUUID").ToString()) Then
                                            Dim result As DialogResult = MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                            If (result = Windows.Forms.DialogResult.Yes) Then
                                                pagosPorCancelar.Add(drNew("idPago").ToString())
                                                Continue For
                                            Else
                                                Exit Sub
                                            End If
                                        Else
                                            ' A stamped payment always blocks cancellation, even
                                            ' if earlier unstamped payments were already queued in
                                            ' this loop.
                                            MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Queued payments are cancelled only after every payment row has passed
                        ' the loop. An exit inside the loop therefore leaves them untouched.
                        For Each idPago As String In pagosPorCancelar
                            Dim pago As New CLS_InvoicesPagos
                            bPagoCancel = True
                            pago.CancelarPago(idPago, False)
                        Next
                    End If
                End If
                Me.SetProgramMessage("Intentando cancelar la factura seleccionada...")
                ' The cancel call works on the grid selection itself and reports progress on
                ' XtraProgressControl1. bPagoCancel tells it whether payments were just cancelled.
                bResultCancel = InvoiceFunctions.Cancel(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, bPagoCancel, False)
                ' The record is reloaded so that EstatusCancelacion and the other fields reflect
                ' the state after cancelling. The receipt and the final in-process check read this
                ' fresh copy.
                comprobante = bal.GetComprobante(comprobante)
                ' SeCancelo drives the Zalrevik step, while bResultCancel drives the accounting
                ' entries and the receipt email. The two flags can differ.
                Dim SeCancelo As Boolean = InvoiceFunctions.GetSeCancelo()
                ' One CLS_CancelacionCFDI instance serves both the CancelarEnZalrevik step and the
                ' receipt step further down.
                Dim cls_cancel As New CLS_CancelacionCFDI
                If SeCancelo AndAlso Not gGeneralConfig Is Nothing Then
                    If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                        SplashScreenManager1.ShowWaitForm()
                        SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                        SplashScreenManager1.SetWaitFormDescription("Cancelando en Zalrevik.")
                        Dim mensaje As String = String.Empty
                        Dim IsFound As Boolean = False
                        Dim IsCancel As Boolean = False
                        Try
                            cls_cancel.Interface2Zalrevik = New CLS_Interface2Zalrevik
                            If Not gGeneralConfig Is Nothing Then
                                If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                    ' CancelarEnZalrevik reports through two ByRef flags whether
                                    ' the document was found and whether it was cancelled there.
                                    cls_cancel.CancelarEnZalrevik(comprobante.UUID, gGeneralConfig.IdZalrevikProject, IsFound, IsCancel)
                                End If
                            End If
                            ' The Zalrevik result is written back into the selected grid row. An
                            ' exception here is only shown to the user and does not stop the
                            ' accounting or receipt steps.
                            TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("IsInZalrevik") = IsFound
                            TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("IsCancelledInZalrevik") = IsCancel
                        Catch ex As Exception
                            mensaje = ex.Message
                        End Try
                        ' The wait form is closed before any message is shown, so the message box
                        ' is not hidden behind it.
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        If Not String.IsNullOrWhiteSpace(mensaje) Then
                            MessageBox.Show(mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
                ' Accounting runs only when the cancel call succeeded. It also needs automatic
                ' posting to be enabled and a book_id that is neither blank nor "0".
                If bResultCancel Then
                    Dim sFolioSeries As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                    Dim operacionBal As New CLS_OperacionBAL
                    ' The series record is looked up by the row's FolioSeries. Its BookId, Serie
                    ' and OperationType choose the document to post and how to post it.
                    gSerie = SerieBAL.GetSeriesBySerie(sFolioSeries)
                    Dim sFolioNumber As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()
                    ' book_id comes from the operation recorded for this series and folio number.
                    ' A blank or "0" value means nothing is posted.
                    Dim book_id As String = operacionBal.GetOperacionByFolioNumber(gSerie, TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString())
                    'Validar si el folio es diferente de vacio y es diferente de cero Contabilizamos
                    If gGeneralConfig.CxCContabilizaAutomatica AndAlso (Not String.IsNullOrWhiteSpace(book_id) And Not book_id = "0") Then
                        ' idCxCProcesoDeContabilizacion picks the posting route. 0 posts invoices
                        ' and credit notes, 1 posts nothing, and 2 uses the DorlaTix posting class
                        ' for invoices only.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Recibo Nuevo
                            Dim sResponse As String = ""
                            Dim biz As New CLS_ContabilizaBAL
                            Dim id_Serie As Integer = gSerie.BookId
                            ' CInt throws on a non-numeric folio number. The outer Catch then
                            ' reports the error, and the receipt and in-process steps are skipped.
                            Dim _sFolioNumber As Integer = CInt(sFolioNumber)
                            Dim documento As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = biz.ObtenInfoFACTURA(gSerie.Serie, _sFolioNumber)
                            ' The voucher type of the series decides the posting: Ingreso posts an
                            ' invoice cancellation ("C") and Egreso posts a credit note
                            ' cancellation. Any other type posts nothing.
                            If (New CLS_TipoComprobanteBAL).GetTipoComprobante(gSerie.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                sResponse = biz.ContabilizaFactura("C", documento)
                                MessageBox.Show(String.Concat("CxC Contabilización Cancelación Factura: ", sResponse), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            If (New CLS_TipoComprobanteBAL).GetTipoComprobante(gSerie.OperationType).TipoCfd = TypeCFD.Egreso Then
                                sResponse = biz.ContabilizaNotaDeCredito("C", documento, Nothing, "")
                                MessageBox.Show(String.Concat("CxC Contabilización Cancelación Nota: ", sResponse), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 1 Then
                        ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                            ' This route gets the document and posts through the
                            ' DorlaTix.CLS_ContabilizaBAL class. It handles only Ingreso series;
                            ' credit notes are not posted here.
                            Dim sResponse As String = ""
                            Dim biz As New DorlaTix.CLS_ContabilizaBAL
                            Dim id_Serie As Integer = gSerie.BookId
                            Dim _sFolioNumber As Integer = CInt(sFolioNumber)
                            Dim documento As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = biz.ObtenInfoFACTURA(gSerie.Serie, _sFolioNumber)
                            Dim cls_tipo_comprobante As New CLS_TipoComprobanteBAL
                            Dim tipo_cfd = cls_tipo_comprobante.GetTipoComprobante(gSerie.OperationType)
                            If tipo_cfd.TipoCfd = TypeCFD.Ingreso Then
                                sResponse = biz.ContabilizaFactura("C", documento)
                                MessageBox.Show(String.Concat("CxC Contabilización Cancelación Factura: ", sResponse), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
                ' The cancellation receipt is sent only after a successful cancel and only when
                ' IsAutoSendAcuse is on.
                If bResultCancel AndAlso Not gGeneralConfig Is Nothing Then
                    If gGeneralConfig.IsAutoSendAcuse Then
                        SplashScreenManager1.ShowWaitForm()
                        SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                        SplashScreenManager1.SetWaitFormDescription("Enviando acuse de cancelación.")
                        Dim mensaje As String = String.Empty
                        Try
                            ' EnviarAcuse receives the form's InvoiceFunctions and the reloaded
                            ' record. The record's Email is replaced with the address shown in the
                            ' grid row.
                            cls_cancel.InvoiceFunctions = InvoiceFunctions
                            comprobante.Email = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Email").ToString()
                            ' EnviarAcuse returns a text that is shown only when it is not blank.
                            ' An exception message is shown the same way, without stopping the
                            ' handler.
                            mensaje = cls_cancel.EnviarAcuse(comprobante)
                        Catch ex As Exception
                            mensaje = ex.Message
                        End Try
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        If Not String.IsNullOrWhiteSpace(mensaje) Then
                            MessageBox.Show(mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
                ' This reads the reloaded record. The check before the cancel call exits for
                ' invoices already in process, so this branch is reached when this cancel put the
                ' invoice in process and the receiver must accept it.
                If (comprobante.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso) Then
                    SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                    SplashScreenManager1.SetWaitFormDescription("Notificando solicitud cancelación.")
                    Dim cls As New CLS_Invoices
                    ' The notice that the receiver's acceptance is pending is sent by mail.
                    cls.SendByMailSelectorRequestForCancellation(comprobante)
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    MessageBox.Show(String.Format("La cancelación de la factura Serie: {0} Folio: {1} requiere la aceptación del receptor.", comprobante.FolioSeries, comprobante.FolioNumber), "Cancelación en Proceso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Return
            Catch ex As Exception
                ' The wait form is closed before the error box so the error stays visible. Finally
                ' checks again, so a form already closed is not closed twice.
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                MessageBox.Show(String.Format("NewCancelBarButtonItem_ItemClick: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                ' The local manager is disposed on every path, because it is created anew on each
                ' click.
                If SplashScreenManager1 IsNot Nothing Then
                    SplashScreenManager1.Dispose()
                End If

                Me.SetProgramMessage(String.Empty)
                ' The flag must be set True before the click below. Otherwise
                ' SearchSimpleButton_Click would see it False and do nothing.
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Reloads the grid so it shows the new cancellation status. It also clears the
                ' checked rows.
                SearchSimpleButton.PerformClick()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Exports the grid as it is currently shown to an Excel file and opens it. The same flag guard
    ''' and Finally reset as the other handlers apply.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Intentando exportar la vista actual a Excel...")

                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.InvoicesGridControl)

                Return
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the invoices issued in the selected month into InvoicesGridControl. Credit-note
    ''' amounts are turned negative, rows from payment series are dropped, a text column for
    ''' cancellation status is added, and a relation to each invoice's payments is attached.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' The wait form may already be visible, so it is shown only when needed. It is
                ' then reused for the status texts.
                If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.ShowWaitForm()
                End If
                Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")

                Dim bllCFD As New CLS_ComprobanteBAL
                Dim iYear As Integer = Me.YearSpinEdit.Value
                ' GetMesNumber turns the month name in the combo box into the month value passed
                ' to every query.
                Dim sMes As String = GetMesNumber(Me.MonthComboBoxEdit.Text)

                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), Me.MonthComboBoxEdit.Text)

                ' Years 2008 and earlier are rejected. The Return still runs Finally, which closes
                ' the wait form and clears the check marks.
                If iYear <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                If sMes <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                ' The old data is cleared first, so a failed query leaves the grid empty instead
                ' of showing another month.
                Me.InvoicesGridControl.DataSource = Nothing

                ' The general configuration is loaded on first use and kept in the shared
                ' gGeneralConfig.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If
                'Obtenemos la información de la base de datos
                Dim project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                ' The project is looked up only when FindProjectSinfZalrevik returns a blank name.
                ' It defaults to ProjectCode when IdSINFProject is 0, and falls back from
                ' GetProjectFromSys to the license service.
                Dim sDatabase As String = FindProjectSinfZalrevik("Sinf")
                If String.IsNullOrWhiteSpace(sDatabase) Then
                    If gGeneralConfig.IdSINFProject = 0 Then
                        gGeneralConfig.IdSINFProject = CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                    End If
                    Dim bal As New CLS_LicenseServiceProxy
                    ' LicenseServiceActive is called on the proxy before the same proxy is asked
                    ' for the project.
                    bal.LicenseServiceActive()
                    Dim project2 As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    project = project2.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If project Is Nothing Then
                        project = bal.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If
                ' A blank Campos selects the plain query. Otherwise the WithOperation query also
                ' returns the fields listed in Campos.
                If String.IsNullOrEmpty(Campos.Trim()) Then
                    If (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Or gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
                        ' For CFDI 3.3 and 4.0, the database to query is chosen in order: the
                        ' project's EbookDatabase when its Id is positive, then sDatabase, then
                        ' the default query with no database.
                        If Not project Is Nothing AndAlso project.Id > 0 Then
                            Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosTable33(iYear, sMes, project.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(sDatabase) Then
                                Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosTable33(iYear, sMes, sDatabase)
                            Else
                                Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosTable(iYear, sMes)
                            End If
                        End If
                    Else
                        Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosTable(iYear, sMes)
                    End If
                Else
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Or gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If Not project Is Nothing AndAlso project.Id > 0 Then
                            Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosWithOperationTable33(iYear, sMes, Campos, CamposSimples, project.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(sDatabase) Then
                                Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosWithOperationTable33(iYear, sMes, Campos, CamposSimples, sDatabase)
                            Else
                                Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosWithOperationTable(iYear, sMes, Campos)
                            End If
                        End If
                    Else
                        Me.InvoicesGridControl.DataSource = bllCFD.GetComprobantesEmitidosWithOperationTable(iYear, sMes, Campos)
                    End If
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
                Dim isRevertir As Boolean = False

                If Not Me.InvoicesGridControl.DataSource Is Nothing Then
                    ' seriesPAG lists the payment series. The credit-note series arrive as a query
                    ' fragment, and their quoted names are pulled out below.
                    Dim seriesPAG As DataTable = (New CLS_SerieBAL).GetSeriesPAG()
                    Dim QueryPartNotasCredito As String = (New CLS_SerieBAL).GetSeriesNotasCreditoQueryPart()
                    Dim listaSeries As List(Of String) = New List(Of String)()
                    ' Each quoted word becomes one series name once its quotes are removed, e.g.
                    ' "'NC','NCA'" yields NC and NCA. Names containing characters other than
                    ' letters, digits or underscores are not matched.
                    Dim matchesNotasCredito As MatchCollection = Regex.Matches(QueryPartNotasCredito, "'(\w+)'")
                    For i As Integer = 0 To matchesNotasCredito.Count() - 1
                        listaSeries.Add(matchesNotasCredito(i).Value.Replace("'", ""))
                    Next
                    Dim ListaRevertir As List(Of DataRow) = New List(Of DataRow)()
                    Dim query As String = String.Empty
                    For Each row As DataRow In CType(Me.InvoicesGridControl.DataSource, DataTable).Rows
                        If Not IsDBNull(row("FolioSeries")) AndAlso Not String.IsNullOrEmpty(row("FolioSeries")) Then
                            If listaSeries.Count > 0 Then
                                If listaSeries.Contains(row("FolioSeries").ToString()) Then
                                    ' Rows of credit-note series are shown with negative amounts,
                                    ' e.g. a Total of 1160 becomes -1160. Subtotal and IVA are
                                    ' negated the same way.
                                    row("Total") = Convert.ToDouble(row("Total").ToString()) * -1
                                    row("Subtotal") = Convert.ToDouble(row("Subtotal").ToString()) * -1
                                    row("IVA") = Convert.ToDouble(row("IVA").ToString()) * -1
                                End If
                            End If
                        End If
                        ' A row whose series matches a payment series is queued for removal,
                        ' and its UUID stays out of the payment query.
                        For Each RowPAG As DataRow In seriesPAG.Rows
                            ' Exit For keeps isRevertir True on a match. With no match, the last
                            ' comparison leaves it False.
                            If row("FolioSeries").ToString() = RowPAG("Series").ToString() Then
                                ListaRevertir.Add(row)
                                isRevertir = True
                                Exit For
                            Else
                                isRevertir = False
                            End If
                        Next
                        If Not isRevertir Then
                            ' The UUIDs of the rows that are kept are joined as a quoted,
                            ' comma-separated list, e.g. 'A','B', for the payment lookup.
                            If String.IsNullOrEmpty(query) Then
                                query = String.Format("'{0}'", row("UUID").ToString())
                            Else
                                query += String.Format(",'{0}'", row("UUID").ToString())
                            End If
                        End If
                    Next
                    ' GetComprobantesByUUIDs returns the payment rows for those UUIDs. They become
                    ' the child table of the relation below.
                    Dim relacionComprobantes As DataTable = (New Complementos.CLS_RecepcionPagosBAL).GetComprobantesByUUIDs(query, 0)
                    ' Rows are removed only after the loop over Rows has finished, because
                    ' changing a DataRowCollection while it is being enumerated throws.
                    For Each rowRevertir As DataRow In ListaRevertir
                        CType(Me.InvoicesGridControl.DataSource, DataTable).Rows.Remove(rowRevertir)
                    Next
                    ' An empty result with no columns gets a UUID column, so the relation below
                    ' can still be created.
                    If relacionComprobantes.Columns.Count = 0 Then
                        relacionComprobantes.Columns.Add("UUID", Type.GetType("System.String"))
                    End If
                    ' Where the query returns EstatusCancelacion, an eCancelacion column holds its
                    ' text. Rows with a DBNull status keep an empty value.
                    If CType(Me.InvoicesGridControl.DataSource, DataTable).Columns.Contains("EstatusCancelacion") Then
                        If Not CType(Me.InvoicesGridControl.DataSource, DataTable).Columns.Contains("eCancelacion") Then
                            CType(Me.InvoicesGridControl.DataSource, DataTable).Columns.Add("eCancelacion", GetType(String))
                        End If
                        For Each row As DataRow In CType(Me.InvoicesGridControl.DataSource, DataTable).Rows
                            If Not IsDBNull(row("EstatusCancelacion")) Then
                                row("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(CInt(row("EstatusCancelacion")))
                            End If
                        Next
                    End If
                    CType(Me.InvoicesGridControl.DataSource, DataTable).TableName = "Compr"
                    relacionComprobantes.TableName = "Pag"

                    ' Both tables go into one DataSet, joined by the relation "Pagos" on UUID so
                    ' the grid can show each invoice's payments under it. Passing False creates no
                    ' constraints, so a payment row needs no matching invoice row.
                    Dim ds As DataSet = New DataSet("Comp")
                    ds.Tables.Add(CType(Me.InvoicesGridControl.DataSource, DataTable))
                    ds.Tables.Add(relacionComprobantes)
                    Dim Relacion = New DataRelation("Pagos", CType(Me.InvoicesGridControl.DataSource, DataTable).Columns("UUID"), relacionComprobantes.Columns("UUID"), False)
                    ds.Relations.Add(Relacion)
                    Me.InvoicesGridControl.DataSource = ds.Tables("Compr")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                ' The check marks are cleared on every path, because the rows they pointed to have
                ' been replaced.
                Me.TempGridCheckMarksSelection.ClearSelection()
                Me.SetProgramMessage("")

                If (Me.SplashScreenManager1.IsSplashFormVisible) Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

End Class
