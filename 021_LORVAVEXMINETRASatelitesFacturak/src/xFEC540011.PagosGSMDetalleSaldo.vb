' Generates a payment for a batch of operations after checking each one against the accounting
' system, and opens a balance detail dialog for a single checked invoice.
' ProcesoPagosGSMfrm_ItemClick first loads the general configuration and the accounting connection
' string if they are missing. It then validates every operation from GetOperations according to
' idCxCProcesoDeContabilizacion, and only if all of them pass does it call
' GenerarPagoGSM_copiaFrm, refresh the grid and report. The two handlers share the global
' gGeneralConfig, while ProcesoPagosGSMfrm_ItemClick also relies on gSinfConnectionString, the
' bEnableEvents guard and the wait form, and restores the guard and wait form in Finally.
' DetalleSaldoBarButtonItem_ItemClick requires exactly one checked row and passes its UUID and
' ReceptorRFC to xFER150010.
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports eFacturasCore.BusinessLayer
Imports eFacturasCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BLProcesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Partial Class xFEC540011
    Inherits eBookGeneralRibbonForm

#Region "ControlsSelectChecks"


#End Region

    Private Sub ProcesoPagosGSMfrm_ItemClick()

        ' bEnableEvents works as a reentry guard: it is cleared before any work starts and always
        ' set back to True in Finally.
        If Not bEnableEvents Then
            Exit Sub
        End If

        bEnableEvents = False

        Try

            If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.ShowWaitForm()
            End If

            Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            '----Establecer la conexión con SARA-------
            If gGeneralConfig Is Nothing Then
                ' The configuration is loaded only when the global is still Nothing, so later
                ' calls reuse the cached object.
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            If Not gGeneralConfig Is Nothing Then
                ' The connection string is resolved only while empty; both balance queries in the
                ' loop use gSinfConnectionString.
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

            ' The process object receives this form's wait form and message bar, so its progress
            ' appears in the same UI.
            Dim lProcesoCtrl As New CLS_RecepcionPagos With {.SplashScreenManager1 = Me.SplashScreenManager1, .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
            Dim lOperationList As List(Of CLS_OperacionInfo) = GetOperations()
            ' This starts as Nothing; the success message reads its serie, folio and poliza only
            ' when it is not Nothing, otherwise those parts stay blank.
            Dim lNewledgewConcept As CLS_OperacionInfo = Nothing
            Dim oClientBol As New Client


            ' The first operation that fails a check throws and jumps to Catch, so no payment is
            ' generated for any of the batch. When idCxCProcesoDeContabilizacion is neither 0 nor
            ' 2, no check runs at all.
            For i = 0 To lOperationList.Count - 1

                '- Ubicar en SEMS los datos del cliente
                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then

                    ' In mode 0 the client is found by receptor RFC alone, and a missing client or
                    ' an empty account aborts the batch.
                    Dim oClientInfo As CLS_ClientInfo = oClientBol.GetClient(lOperationList(i).Receptor.Rfc)

                    If oClientInfo Is Nothing OrElse String.IsNullOrEmpty(oClientInfo.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lOperationList(i).Receptor.Rfc))
                    End If

                    Dim lpolizaBal As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    ' The outstanding balance is looked up by client account and folio number. For
                    ' example, a balance of 0 throws at the paid-in-full check, while 150.5
                    ' passes.
                    Dim lSaldoFactura As Double = Convert.ToDouble(lpolizaBal.GetSaldoFactura(oClientInfo.CveCtaContable, lOperationList(i).FolioNumber))


                    ' An empty folio or the value "0" means the invoice has no accounting entry
                    ' yet.
                    If String.IsNullOrEmpty(lOperationList(i).cxcFolioPoliza) OrElse lOperationList(i).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lOperationList(i).FolioNumber))
                    End If

                    If lSaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                End If

                '- Validaciones para el proceso de contabilizacion 2
                If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                    Dim oContabilizaBal As New BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                    Dim CveCtaContable As String = ""

                    Dim oClientInfo As CLS_ClientInfo = Nothing
                    ' In mode 2 the client is found by both RFC and trade name.
                    oClientInfo = oContabilizaBal.GetClient(lOperationList(i).Receptor.Rfc, lOperationList(i).Receptor.NombreComercial)


                    ' The account depends on the currency. MXN uses the client's own account,
                    ' which is required only for CFDI33 or CFDI40. USD uses the foreign-currency
                    ' account. Any other currency leaves CveCtaContable as "" for the balance
                    ' query.
                    If lOperationList(i).Moneda = "MXN" Then

                        If (String.IsNullOrEmpty(oClientInfo.CveCtaContable)) And (gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                            Throw New Exception("El Cliente " & oClientInfo.RFC & " no Tiene una CveCtaContable. Prefactura: " & lOperationList(i).FolioSerie & lOperationList(i).FolioNumber)
                        End If

                        CveCtaContable = oClientInfo.CveCtaContable

                    End If

                    If lOperationList(i).Moneda = "USD" Then
                        ' A non-empty result describes missing dollar account configuration, and
                        ' its text is embedded in the error.
                        Dim ValidaCuentas As String = oContabilizaBal.ValidaCuentasConfiguradasDolares(oClientInfo.RFC, oClientInfo.NombreComercial)

                        If Not String.IsNullOrEmpty(ValidaCuentas) Then
                            Throw New Exception("Factura en Dólares. " & ValidaCuentas & " Cliente RFC: " & oClientInfo.RFC & " Prefactura: " & lOperationList(i).FolioSerie & lOperationList(i).FolioNumber)
                        End If

                        CveCtaContable = oContabilizaBal.ObtenClienteCveCtaContableMonedaExtranjera(oClientInfo.RFC, oClientInfo.NombreComercial)

                    End If

                    Dim lpolizaBal As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    Dim lSaldoFactura As Double = Convert.ToDouble(lpolizaBal.GetSaldoFactura(CveCtaContable, lOperationList(i).FolioNumber))


                    If String.IsNullOrEmpty(lOperationList(i).cxcFolioPoliza) OrElse lOperationList(i).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lOperationList(i).FolioNumber))
                    End If

                    If lSaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                End If

            Next

            ' An empty list skips generation without any message.
            If lOperationList IsNot Nothing AndAlso lOperationList.Count > 0 Then

                ' Only a True result refreshes the grid and shows the success message. A False
                ' result ends silently, and Finally still cleans up.
                If lProcesoCtrl.GenerarPagoGSM_copiaFrm(lOperationList, lNewledgewConcept, False, 0) Then
                    ' The guard is restored before triggering the search, so the refresh runs with
                    ' events enabled.
                    bEnableEvents = True

                    SearchSimpleButton.PerformClick() 'Actualizo el Grid

                    ' The wait form is closed first so it does not stay over the message box.
                    If Me.SplashScreenManager1.IsSplashFormVisible Then
                        Me.SplashScreenManager1.CloseWaitForm()
                    End If

                    Dim lAdditionalMessage As String = If(lNewledgewConcept IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", lNewledgewConcept.FolioSerie, lNewledgewConcept.FolioNumber), "")
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(lNewledgewConcept IsNot Nothing, lNewledgewConcept.cxcFolioPoliza, ""), lAdditionalMessage), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            ' Validation exceptions are shown with their text unchanged.
            MessageBox.Show(ex.Message)
        Finally 'Se Ejecuta siempre se encuentre o no un Error
            ' Runs after success, failure or a False result, resetting the message bar, wait form,
            ' cursor and guard.
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try


    End Sub

    Private Sub DetalleSaldoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DetalleSaldoBarButtonItem.ItemClick
        Try

            ' Exactly one checked invoice is required. Checking more than one clears every check,
            ' so the user must start over.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar una factura.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show($"Se ha seleccionado más de una Factura, {vbCrLf} solo se puede Consultar de una por una. {vbCrLf}", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            Dim lClsGeneralConfig = gGeneralConfig
            ' The UUID and ReceptorRFC are taken from the single checked row, read as a
            ' DataRowView.
            Dim EFEC540012 As New xFER150010 With {.UUID = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID")), .RFC = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("ReceptorRFC"))}
            EFEC540012.ShowDialog(Me)
            ' ShowDialog is modal, so the checks are cleared only after the dialog closes.
            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception

            ' The handler name is prefixed to show where the error came from.
            MessageBox.Show($"DetalleSaldoBarButtonItem_ItemClick: {ex.Message}")

        End Try
    End Sub


End Class
