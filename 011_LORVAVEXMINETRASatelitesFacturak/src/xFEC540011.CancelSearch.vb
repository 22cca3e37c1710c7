' Cancels one emitted invoice chosen by check mark, then reloads the month's invoice list into a
' master-detail grid, and can export that grid to Excel. Every handler uses the shared
' bEnableEvents flag as a re-entry guard: it is cleared on entry and set back in Finally.
' Cancellation works in stages. It validates the row and its status, voids any unstamped payments,
' and calls InvoiceFunctions.Cancel. Depending on configuration it then runs the
' CancelarEnZalrevik call, posts the accounting, sends the acuse and notifies a pending request.
' The cancel handler always ends by clicking the search button, so the grid reflects the new
' state.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CFDLib
Imports CFDLib.CLS_CFDv3_3
Imports CFDLib.CLS_CFDv4_0
Imports CFDLib.CLS_CFDv3_3.CLS_Pagos
Imports CFDLib.CLS_CFDv4_0.CLS_Pagos10
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Text
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Partial Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub NewCancelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ' Ignores the click while another handler is running; without this guard a double click
        ' could start two cancellations of the same row.
        If Not bEnableEvents Then Exit Sub

        ' Cleared here and set back to True in Finally, so even the early Exit Sub paths below
        ' restore it.
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Dim success As Boolean = False
        Dim esCancelacionPagoConFactura As Boolean = False

        ' A per-click wait form, shown only around the slow remote steps and disposed in Finally.
        Dim splashScreenManager As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, True)
        Dim operacionesNamesString As String = Nothing
        Dim serieInfo As New CLS_SerieInfo
        Dim serieBAL As New BusinessLayer.CLS_SerieBAL

        Try
            ' An Exit Sub inside this Try still runs Finally, so each early exit also resets the
            ' cursor and refreshes the grid.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Cancellation is one invoice at a time; with two or more checks the selection is
                ' cleared and nothing is cancelled.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                Else
                    ' num_doc and BookId from the single selected row together key the database
                    ' lookup of the full comprobante.
                    Dim id As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim bookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim comprobanteInfo As New CLS_ComprobanteInfo
                    Dim comprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL

                    comprobanteInfo.Id = id
                    comprobanteInfo.ComprobanteBookId = bookId
                    comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo)

                    ' Fetches the live status using emisor RFC, receptor RFC, total and UUID, as
                    ' opposed to the stored EstatusCancelacion checked further down.
                    Dim cfdiStatusInfo As EntityObjects.CLS_CfdiStatusInfo = BusinessLayer.CLS_ComprobanteBAL.GetCfdiStatus(comprobanteInfo.EmisorRFC, comprobanteInfo.ReceptorRfc, comprobanteInfo.Total, comprobanteInfo.UUID)

                    Dim estatusCancelacionEnum As CLS_ComprobanteInfo.eEstatusCancelacion = BusinessLayer.CLS_CancelacionCFDI.GetEnumEstatusCancelacion(CType(cfdiStatusInfo.EstatusCancelacion, String))
                    Dim esCancelableEnum As CLS_ComprobanteInfo.eEsCancelable = BusinessLayer.CLS_CancelacionCFDI.GetEnumEsCancelable(CType(cfdiStatusInfo.EsCancelable, String))

                    ' The "No Encontrado" check blocks only when CFDIEnProduccion is set;
                    ' otherwise an invoice missing from the status service can still go on to
                    ' cancellation.
                    If cfdiStatusInfo.Estado = "No Encontrado" AndAlso gGeneralConfig.CFDIEnProduccion Then
                        MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} no se Puede Cancelar, porque no se encuenta en el SAT.", comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' An invoice that may only be cancelled with a relation needs an explicit Yes;
                    ' any other answer aborts before anything is changed.
                    If esCancelableEnum = CLS_ComprobanteInfo.eEsCancelable.CanceladoConRelacion Then
                        Dim resultadoDialog As DialogResult = MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} solo se puede Cancelar por un motivo 01 'Comprobantes emitidos con errores con relación' relacionando el UUID que sustituye (nuevo), esto al tener un estatus de No Cancelable.¿Desea continuar?", comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If resultadoDialog <> Windows.Forms.DialogResult.Yes Then Exit Sub
                    End If

                    ' This checks the status stored with the comprobante, not the live one, so a
                    ' request already sent is not submitted twice.
                    If comprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Solicitada Then
                        MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} ya se encuentra en proceso de cancelación.", comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' The payment check runs only when both the configuration and the invoice are
                    ' CFDI 3.3.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And comprobanteInfo.Version = "3.3" Then
                        ' Total different from Saldo means some of the invoice is covered; a null
                        ' or empty Saldo counts as 0. Example: Total 1160, Saldo 1160 skips the
                        ' check; Saldo 400 or missing runs it.
                        If CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString <> CType(IIf(Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not CType(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo"), VariantType) = VariantType.Empty, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString, 0), Decimal) Then
                            Dim resultado As DataTable = (New BusinessLayer.Complementos.CLS_RecepcionPagosBAL).GetComprobantesByUUID(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString)
                            Dim pagosPorCancelar As New List(Of String)

                            ' Each payment not already cancelled is judged here, and pagos are
                            ' only collected, not cancelled, during this loop. A stamped payment
                            ' or a No answer therefore aborts with nothing voided yet.
                            For Each rPago As DataRow In resultado.Rows
                                If Not resultado Is Nothing AndAlso resultado.Rows.Count > 0 AndAlso rPago("IsCancelled").ToString.Trim <> "True" Then
                                    ' An empty PUUID marks a payment without a stamp; only such
                                    ' payments may be voided together with the invoice.
                                    If String.IsNullOrEmpty(rPago("PUUID").ToString()) Then
                                        If MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                            pagosPorCancelar.Add(rPago("idPago").ToString)
                                        Else
                                            Exit Sub
                                        End If
                                    Else
                                        ' A stamped payment blocks the whole cancellation.
                                        MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Runs only after every payment passed the loop above; each collected
                            ' idPago is voided through CancelarPago.
                            For Each idPago As String In pagosPorCancelar
                                Dim pago As New CLS_InvoicesPagos
                                ' Tells InvoiceFunctions.Cancel that payments were voided as part
                                ' of this cancellation.
                                esCancelacionPagoConFactura = True
                                pago.CancelarPago(idPago, False)
                            Next
                        End If
                    End If

                    SetProgramMessage("Intentando cancelar la factura seleccionada...")
                    ' Cancel works from the selection control itself and reports progress on
                    ' XtraProgressControl1.
                    success = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, esCancelacionPagoConFactura, False)
                    ' Reloaded so the steps below see the UUID and the EstatusCancelacion produced
                    ' by the cancellation.
                    comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo)

                    ' GetSeCancelo, not success, decides the CancelarEnZalrevik call; success
                    ' drives accounting and the acuse.
                    Dim SeCancelo As Boolean = InvoiceFunctions.GetSeCancelo
                    Dim cancelacionBAL As New BusinessLayer.CLS_CancelacionCFDI
                    If SeCancelo AndAlso gGeneralConfig IsNot Nothing Then
                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                            splashScreenManager.ShowWaitForm()
                            splashScreenManager.SetWaitFormCaption("Espere un momento...")
                            splashScreenManager.SetWaitFormDescription("Cancelando en Zalrevik.")
                            Dim message As String = String.Empty

                            Dim IsInZalrevik As Boolean
                            Dim IsCancelledInZalrevik As Boolean

                            ' Errors are captured into message rather than rethrown, so a failure
                            ' here does not stop the accounting and acuse steps that follow.
                            Try
                                cancelacionBAL.Interface2Zalrevik = New CLS_Interface2Zalrevik
                                If gGeneralConfig IsNot Nothing Then
                                    If gGeneralConfig.IsAutomaticSending2Zalrevik Then cancelacionBAL.CancelarEnZalrevik(comprobanteInfo.UUID, gGeneralConfig.IdZalrevikProject, IsInZalrevik, IsCancelledInZalrevik)
                                End If
                                ' The grid row's IsInZalrevik and IsCancelledInZalrevik flags are
                                ' updated only when the call returned without an exception.
                                CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsInZalrevik") = IsInZalrevik
                                CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledInZalrevik") = IsCancelledInZalrevik
                            Catch ex As Exception
                                message = ex.Message
                            End Try

                            ' The wait form is closed before the message box so the message is not
                            ' hidden behind it.
                            If splashScreenManager.IsSplashFormVisible Then
                                splashScreenManager.CloseWaitForm()
                            End If

                            If Not String.IsNullOrWhiteSpace(message) Then MessageBox.Show(message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                    ' Accounting runs only when Cancel reported success.
                    If success Then
                        Dim FolioSerie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString
                        Dim opBAL As New CLS_OperacionBAL
                        ' The serie row supplies BookId, Serie and OperationType; the operation
                        ' lookup below uses it together with the folio number.
                        serieInfo = serieBAL.GetSeriesBySerie(FolioSerie)
                        Dim FolioNum As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString
                        operacionesNamesString = opBAL.GetOperacionByFolioNumber(serieInfo, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString)
                        If gGeneralConfig.CxCContabilizaAutomatica Then

                            ' Nothing is posted when no operation is found for the folio, or when
                            ' the lookup returns "0".
                            If Not String.IsNullOrWhiteSpace(operacionesNamesString) And Not operacionesNamesString = "0" Then
                                ' A value of 0 selects the default accounting process, 2 selects
                                ' the DorlaTix process, and 1 posts nothing.
                                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                    Dim rs As String = ""
                                    Dim contabBook As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                    Dim serieBookId As Integer = serieInfo.BookId
                                    ' A non-numeric folio makes CInt throw, which lands in the
                                    ' outer Catch and is shown as an error.
                                    Dim DocumentNumber As Integer = CInt(FolioNum)
                                    Dim bdoc As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                    bdoc = DirectCast(contabBook, Minetra.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL).ObtenInfoFACTURA(serieInfo.Serie, CStr(DocumentNumber))
                                    ' The serie's OperationType decides the document kind: a
                                    ' Factura is posted through ContabilizaFactura and a
                                    ' NotaDeCredito through ContabilizaNotaDeCredito, both with
                                    ' "C".
                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.Factura Then
                                        rs = DirectCast(contabBook, Minetra.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL).ContabilizaFactura("C", bdoc)
                                        MessageBox.Show("CxC Contabilización Cancelación Factura: " & CStr(rs), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.NotaDeCredito Then
                                        rs = DirectCast(contabBook, Minetra.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL).ContabilizaNotaDeCredito("C", bdoc)
                                        MessageBox.Show("CxC Contabilización Cancelación Nota: " & CStr(rs), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                Else
                                    Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                        Case 1
                                        ' In this branch only a Factura is posted; a NotaDeCredito
                                        ' passes through without any call.
                                        Case 2
                                            Dim rs As String = ""
                                            Dim Contabook As New BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                                            Dim serieBookId As Integer = serieInfo.BookId
                                            Dim DocumentNumber As Integer = CInt(FolioNum)
                                            Dim bdoc = Contabook.ObtenInfoFACTURA(serieInfo.Serie, CStr(DocumentNumber))
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.Factura Then
                                                rs = Contabook.ContabilizaFactura("C", bdoc)
                                                MessageBox.Show("CxC Contabilización Cancelación Factura: " & CStr(rs), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                    End Select
                                End If
                            End If

                        End If
                    End If

                    ' The acuse is sent only after a successful cancellation and when
                    ' IsAutoSendAcuse is on.
                    If success AndAlso gGeneralConfig IsNot Nothing Then
                        If gGeneralConfig.IsAutoSendAcuse Then
                            splashScreenManager.ShowWaitForm()
                            splashScreenManager.SetWaitFormCaption("Espere un momento...")
                            splashScreenManager.SetWaitFormDescription("Enviando acuse de cancelación.")
                            Dim message As String = String.Empty

                            Try
                                ' EnviarAcuse is given the form's InvoiceFunctions, and the
                                ' recipient email is taken from the grid row.
                                cancelacionBAL.InvoiceFunctions = InvoiceFunctions
                                comprobanteInfo.Email = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Email").ToString
                                ' Any text returned, or an exception message, is shown after the
                                ' wait form closes.
                                message = cancelacionBAL.EnviarAcuse(comprobanteInfo)
                            Catch ex As Exception
                                message = ex.Message
                            End Try

                            If splashScreenManager.IsSplashFormVisible Then
                                splashScreenManager.CloseWaitForm()
                            End If

                            If Not String.IsNullOrWhiteSpace(message) Then MessageBox.Show(message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                    ' Uses the reloaded status: Solicitada means the receptor must accept, so a
                    ' request mail is sent and the user is told the cancellation is pending.
                    If comprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Solicitada Then
                        splashScreenManager.ShowWaitForm()
                        splashScreenManager.SetWaitFormCaption("Espere un momento...")
                        splashScreenManager.SetWaitFormDescription("Notificando solicitud cancelación.")

                        Dim invoices As New CLS_Invoices
                        invoices.SendByMailSelectorRequestForCancellation(comprobanteInfo)

                        If splashScreenManager.IsSplashFormVisible Then
                            splashScreenManager.CloseWaitForm()
                        End If

                        MessageBox.Show(String.Format("La cancelación de la factura Serie: {0} Folio: {1} requiere la aceptación del receptor.", comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber), "Cancelación en Proceso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The wait form is closed before the error box; Finally checks again, so a second
            ' close is never attempted.
            If splashScreenManager.IsSplashFormVisible Then
                splashScreenManager.CloseWaitForm()
            End If
            MessageBox.Show(String.Format("NewCancelBarButtonItem_ItemClick: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If splashScreenManager.IsSplashFormVisible Then
                splashScreenManager.CloseWaitForm()
            End If
            ' The wait form manager was created in this call, so it is released here on every
            ' path.
            If splashScreenManager IsNot Nothing Then splashScreenManager.Dispose()
            SetProgramMessage(String.Empty)
            ' The flag must be True again before PerformClick, otherwise the search handler would
            ' return at once and the grid would not refresh.
            bEnableEvents = True
            Me.Cursor = Cursors.Default
            SearchSimpleButton.PerformClick()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the invoices of the chosen year and month, removes the ones from payment series, and
    ''' binds them with their payments as a detail relation.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try

            ' The wait form is shown only if it is not already visible, since this handler also
            ' runs at the end of the cancel handler.
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
            Dim comprobantesBAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim ComprobantesData As DataTable

            ' The year comes from the spin edit, and the month from GetMesNumber on the month
            ' combo's text; the window title shows the month and Recibos or Facturas according to
            ' m_IsReciboNet.
            Dim año As Integer = Convert.ToInt32(YearSpinEdit.Value)
            Dim mes As String = GetMesNumber(MonthComboBoxEdit.Text)
            Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), MonthComboBoxEdit.Text)

            ' Years of 2008 or earlier are rejected, and so is a month number of zero or less.
            If año <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
                If CInt(mes) <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            ' Clearing the grid first means a failed or empty load leaves it blank, with no stale
            ' rows left to cancel.
            InvoicesGridControl.DataSource = Nothing

            ' The general configuration is loaded on first use when it is not already set.
            If gGeneralConfig Is Nothing Then
                Dim gCBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                gGeneralConfig = gCBAL.LoadGeneralConfiguracion
            End If

            Dim ProjectInfo As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            ' A database name found by FindProjectSinfZalrevik takes priority; only when it is
            ' blank is the project looked up, first through GetProjectFromSys and then through the
            ' license service proxy.
            Dim sinfpryzalrevik As String = FindProjectSinfZalrevik("Sinf")
            If String.IsNullOrWhiteSpace(sinfpryzalrevik) Then
                ' An IdSINFProject of 0 falls back to the global ProjectCode before the lookup.
                If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = PROCNASA.GLOBAL.CONFIG.ProjectCode
                Dim LicSrVC As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                LicSrVC.LicenseServiceActive()

                Dim projectBAL As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer.CLS_Project
                projectBAL = New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer.CLS_Project
                ProjectInfo = projectBAL.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                If ProjectInfo Is Nothing Then
                    ProjectInfo = LicSrVC.GetProject(gGeneralConfig.IdSINFProject)
                End If
            End If


            ' An empty Campos selects the plain queries; otherwise the WithOperation queries also
            ' receive Campos (and CamposSimples in the 3.3 variant).
            If String.IsNullOrEmpty(Campos.Trim) Then
                ' For CFDI 3.3/4.0 the 3.3 query runs against the project's EbookDatabase when a
                ' project with Id above 0 was found, else against the sinfpryzalrevik name. With
                ' neither, the generic query runs.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                        ComprobantesData = comprobantesBAL.GetComprobantesEmitidosTable33(año, CInt(mes), CStr(ProjectInfo.EbookDatabase))
                    Else
                        If Not String.IsNullOrWhiteSpace(sinfpryzalrevik) Then
                            ComprobantesData = comprobantesBAL.GetComprobantesEmitidosTable33(año, CInt(mes), sinfpryzalrevik)
                        Else
                            ComprobantesData = comprobantesBAL.GetComprobantesEmitidosTable(año, CInt(mes))
                        End If
                    End If
                Else
                    ComprobantesData = comprobantesBAL.GetComprobantesEmitidosTable(año, CInt(mes))
                End If
            Else
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                        ComprobantesData = comprobantesBAL.GetComprobantesEmitidosWithOperationTable33(año, CInt(mes), Campos, CamposSimples, ProjectInfo.EbookDatabase)
                    Else
                        If Not String.IsNullOrWhiteSpace(sinfpryzalrevik) Then
                            ComprobantesData = comprobantesBAL.GetComprobantesEmitidosWithOperationTable33(año, CInt(mes), Campos, CamposSimples, sinfpryzalrevik)
                        Else
                            ComprobantesData = comprobantesBAL.GetComprobantesEmitidosWithOperationTable(año, CInt(mes), Campos)
                        End If
                    End If
                Else
                    ComprobantesData = comprobantesBAL.GetComprobantesEmitidosWithOperationTable(año, CInt(mes), Campos)
                End If
            End If
            Dim UUIDs As String
            SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
            Dim esPagoDeSerieBoolean As Boolean = False
            If Not ComprobantesData Is Nothing AndAlso ComprobantesData.Rows.Count > 0 Then
                Dim serieBAL As New BusinessLayer.CLS_SerieBAL
                Dim SeriesPAG As DataTable = serieBAL.GetSeriesPAG()
                Dim querySeriesNotasDeCredito As String = New BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
                Dim SeriesNotasCredito As New List(Of String)
                ' Pulls every quoted word from the credit-note query fragment; for example a
                ' fragment like IN ('NC','NCA') yields NC and NCA.
                Dim regExResult As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(querySeriesNotasDeCredito, "'(\w+)'")
                For i As Integer = 0 To regExResult.Count - 1
                    SeriesNotasCredito.Add(regExResult(i).Value.Replace("'", ""))
                Next

                Dim comprobantesRows As DataRowCollection = ComprobantesData.Rows
                Dim NewComprobantesData As New List(Of DataRow)

                UUIDs = String.Empty
                For Each rComprobanteEmitido As DataRow In comprobantesRows
                    ' Rows with a null or empty FolioSeries are neither negated nor sent to the
                    ' payment lookup, but they stay in the grid.
                    If (Not IsDBNull(rComprobanteEmitido("FolioSeries"))) AndAlso (Not String.IsNullOrEmpty(CStr(rComprobanteEmitido("FolioSeries")))) Then
                        ' Credit-note amounts are shown negative, so Total 1160 becomes -1160 and
                        ' grid sums net them against invoices.
                        If SeriesNotasCredito.Count > 0 AndAlso SeriesNotasCredito.Contains(rComprobanteEmitido("FolioSeries").ToString) Then
                            rComprobanteEmitido("Total") = Convert.ToDouble(rComprobanteEmitido("Total").ToString) * -1
                            rComprobanteEmitido("Subtotal") = Convert.ToDouble(rComprobanteEmitido("Subtotal").ToString) * -1
                            rComprobanteEmitido("IVA") = Convert.ToDouble(rComprobanteEmitido("IVA").ToString) * -1
                        End If

                        ' A row whose series is a payment series is set aside for removal; the
                        ' flag stays True only when Exit For stops on a match.
                        For Each rSerie As DataRow In SeriesPAG.Rows
                            If rComprobanteEmitido("FolioSeries").ToString = rSerie("Series").ToString Then
                                NewComprobantesData.Add(rComprobanteEmitido)
                                esPagoDeSerieBoolean = True
                                Exit For
                            Else
                                esPagoDeSerieBoolean = False
                            End If
                        Next
                        If esPagoDeSerieBoolean Then
                        Else
                            ' Every other row adds its UUID to a quoted, comma-separated list,
                            ' e.g. 'A1' then 'A1','B2', for the payment lookup.
                            If String.IsNullOrEmpty(UUIDs) Then
                                UUIDs = String.Format("'{0}'", rComprobanteEmitido("UUID").ToString)
                            Else
                                UUIDs = UUIDs & String.Format(",'{0}'", rComprobanteEmitido("UUID").ToString)
                            End If
                        End If
                    End If
                Next

                ' Fetches the payments of the emitted invoices whose UUIDs were gathered above.
                Dim resultado As DataTable = (New BusinessLayer.Complementos.CLS_RecepcionPagosBAL).GetComprobantesByUUIDs(UUIDs, CLS_ComprobanteInfo.eCFDDirection.Emitido)

                ' Payment-series rows are removed after the loop, because removing rows while
                ' iterating over the same collection would throw.
                For Each rNotasCredito As DataRow In NewComprobantesData
                    ComprobantesData.Rows.Remove(rNotasCredito)
                Next

                ' An empty result may have no columns, and the relation below needs a UUID column
                ' to bind to.
                If resultado.Columns.Count = 0 Then
                    resultado.Columns.Add("UUID", Type.GetType("System.String"))
                End If

                ' eCancelacion holds the readable text of each non-null EstatusCancelacion for
                ' display.
                If ComprobantesData.Columns.Contains("EstatusCancelacion") Then
                    If Not ComprobantesData.Columns.Contains("eCancelacion") Then
                        ComprobantesData.Columns.Add("eCancelacion", GetType(String))
                    End If

                    For Each row As DataRow In ComprobantesData.Rows
                        If Not IsDBNull(row("EstatusCancelacion")) Then row("eCancelacion") = BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(CType(row("EstatusCancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion))
                    Next
                End If

                ComprobantesData.TableName = "Compr"
                resultado.TableName = "Pag"
                Dim Relacion As New DataSet("Comp")
                Relacion.Tables.Add(ComprobantesData)
                Relacion.Tables.Add(resultado)
                ' Relates Compr.UUID to Pag.UUID with constraints off, so duplicate UUIDs or
                ' payments without a matching invoice do not raise constraint errors.
                Dim Pagos As New DataRelation("Pagos", ComprobantesData.Columns("UUID"), resultado.Columns("UUID"), False)
                Relacion.Relations.Add(Pagos)

                ' The grid is bound to the parent table, and the Pagos relation lets it show
                ' payments under each invoice.
                InvoicesGridControl.DataSource = Relacion.Tables("Compr")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
        Finally
            ' Clearing the check marks keeps stale selections from reaching the cancel handler,
            ' which needs exactly one selected row.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")

            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exports the invoice grid to an Excel file, under the same re-entry guard as the other
    ''' handlers.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando exportar la vista actual a Excel...")
            ' The export is taken from the grid control as currently shown.
            Classes.CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
