' Starts a payment from the invoices checked in the grid, or opens pending cancellations in a
' separate process. The payment handler checks each selected operation's client account, posting
' and balance in the accounting system. It replaces each operation's amount with the outstanding
' balance and passes the whole list to one multi-invoice payment generation. It then shows the
' result in a viewer dialog and reruns the search. Both handlers share bEnableEvents as a guard
' against re-entry, and their Finally blocks reset it along with the cursor and the status
' message.
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Comun
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.CoreFacturak.eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA

Partial Public Class xFEC540011

    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub BarButtonItemFactoraje_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemFactoraje.ItemClick
        ' Clearing the flag here makes a second click ignored while this one runs; every exit
        ' path, including Exit Try and thrown exceptions, goes through Finally, which sets it back
        ' to True.
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' Exit Try still runs Finally, so the guard flag, cursor and wait form are
                ' restored.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para generar Pago.")
                    Exit Try
                End If

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                Dim sFolio As String
                Dim NewPago As CLS_RecepcionPagos
                Dim OperacionList As List(Of CLS_OperacionInfo)
                Dim Operacion As CLS_OperacionInfo
                Dim ClienteSinf As CLS_ClientInfo
                Dim ClientBAL As Client
                Dim PolizaBAL As CLS_PolizaBAL
                Dim dSaldoFactura As Double

                'Carga de configuración general
                If gGeneralConfig Is Nothing Then
                    Dim cfgBAL As New CLS_GeneralConfigBAL
                    gGeneralConfig = cfgBAL.LoadGeneralConfiguracion()
                End If

                'Validando información.
                sFolio = ""
                If Not gGeneralConfig Is Nothing Then
                    ' A zero or negative project id counts as not configured; throwing sends
                    ' control to Catch, which shows the message.
                    If gGeneralConfig.IdSINFProject <= 0 Then
                        Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                    End If
                    ' The connection string is fetched only when empty; PolizaBAL below depends on
                    ' gSinfConnectionString being filled.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                'Llamando a la generación del pago.
                NewPago = New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                OperacionList = GetOperations()

                'Validando que el cliente tenga cta contable configurada y coinciden los saldos.
                Operacion = Nothing
                ClientBAL = New Client

                ' Any failing operation throws and aborts the whole batch, so no payment is
                ' generated for a partial selection.
                For i = 0 To OperacionList.Count - 1

                    ClienteSinf = New CLS_ClientInfo
                    ' An IDCliente of 0 means the client is looked up by RFC alone; otherwise the
                    ' RFC and id are both used.
                    If OperacionList(i).IDCliente = 0 Then
                        ClienteSinf = ClientBAL.GetClient(OperacionList(i).Receptor.Rfc)
                    Else
                        ClienteSinf = ClientBAL.GetClient(OperacionList(i).Receptor.Rfc, OperacionList(i).IDCliente)
                    End If

                    If ClienteSinf Is Nothing OrElse String.IsNullOrEmpty(ClienteSinf.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(i).Receptor.Rfc))
                    End If

                    PolizaBAL = New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    ' The outstanding balance is read by the client's ledger account and the
                    ' invoice folio before the posting check below runs.
                    dSaldoFactura = CDbl(PolizaBAL.GetSaldoFactura(ClienteSinf.CveCtaContable, OperacionList(i).FolioNumber))

                    ' An empty posting folio or the text "0" both mean the invoice has not been
                    ' posted.
                    If String.IsNullOrEmpty(OperacionList(i).cxcFolioPoliza) OrElse OperacionList(i).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(i).FolioNumber))
                    End If

                    ' A single fully paid invoice rejects the whole selection.
                    If dSaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                    If dSaldoFactura > 0 Then
                        ' The payment covers what is still owed: an invoice of 1000 with a balance
                        ' of 400 gets TotalImporte 400.
                        OperacionList(i).TotalImporte = CDec(dSaldoFactura)
                    End If

                Next

                ' With an empty list nothing is generated and the search is not rerun.
                If Not OperacionList Is Nothing AndAlso OperacionList.Count > 0 Then
                    bEnableEvents = True

                    Dim sPagoSinf As String = String.Empty
                    Dim oSucursalInfo As CLS_SurcursalInfo = Nothing
                    Dim arrPagosGenerados As New List(Of String)

                    Dim NewPagoComplemento As New CLS_Pago

                    For Each oOperacion As CLS_OperacionInfo In OperacionList

                        ' This second pass checks every amount before any payment is generated; a
                        ' non-positive one stops the process with a warning.
                        If CDbl(oOperacion.TotalImporte) <= 0 Then
                            MessageBox.Show("El comprobante [" & oOperacion.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Try
                        End If

                    Next

                    ' One call builds a single payment for all operations; sPagoSinf starts empty
                    ' and whatever it holds afterward is recorded below.
                    NewPagoComplemento = NewPago.GenerarPagoMulti(OperacionList, Nothing, Nothing, sPagoSinf, "", True, oSucursalInfo)

                    ' The value is added whether or not a complement was returned.
                    arrPagosGenerados.Add(sPagoSinf)

                    If Not NewPagoComplemento Is Nothing Then
                        ' The wait form is closed first so it does not remain over the modal
                        ' viewer.
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If

                        Dim oViewerPagoFactoraje = New xFEC1130012
                        oViewerPagoFactoraje.PagoInfoExtra = arrPagosGenerados
                        oViewerPagoFactoraje.PF_SucursalInfo = oSucursalInfo
                        oViewerPagoFactoraje.InitialPag = NewPagoComplemento
                        oViewerPagoFactoraje.OperacionList = OperacionList
                        ' The viewer receives the same list instance in both properties, carrying
                        ' the balances set above.
                        oViewerPagoFactoraje.Auto_OperacionList = OperacionList
                        oViewerPagoFactoraje.ShowDialog()
                    End If

                    ' Rerunning the search refreshes the grid after the payment.
                    SearchSimpleButton.PerformClick()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")

                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub


    Private Sub CancelacionesPendientesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelacionesPendientesBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            ' This handler uses its own splash manager, separate from SplashScreenManager1, and
            ' disposes it in Finally.
            Dim WaitFormSplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WinForms.WaitForm1), True, False)

            Try
                WaitFormSplashScreenManager.ShowWaitForm()
                WaitFormSplashScreenManager.SetWaitFormCaption("Espere un momento...")
                WaitFormSplashScreenManager.SetWaitFormDescription("Cargando cancelaciones pendientes...")

                SetProgramMessage("Cancelaciones pendientes...")

                ' The wait form is closed before the new process starts, so it only covers the
                ' brief setup above.
                If WaitFormSplashScreenManager.IsSplashFormVisible Then WaitFormSplashScreenManager.CloseWaitForm()

                ' Starts another instance of this same application by assembly name, passing the
                ' current login, password, the literal PCAN and 0 as arguments; the interpolated
                ' {0} inserts the number 0.
                Process.Start(My.Application.Info.AssemblyName, $"{gUsuario.Login} {gUsuario.Password} PCAN {0}")

            Catch ex As Exception
                ' The message is prefixed with the handler name so the failing action can be
                ' identified.
                MessageBox.Show($"CancelacionesPendientesBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If WaitFormSplashScreenManager.IsSplashFormVisible Then WaitFormSplashScreenManager.CloseWaitForm()
                WaitFormSplashScreenManager.Dispose()
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub


End Class
