' Validates the operations selected on the form against the accounting system and then generates a
' single payment for them. The handler runs only when bEnableEvents is set. It loads the general
' configuration and the accounting connection string on demand, gets the operations from
' GetOperations, and checks every one of them under the posting mode set in
' idCxCProcesoDeContabilizacion. Only then does it call GenerarPagoGSM_copiaFrm, refresh the
' search and report the result. Any exception stops the whole batch and shows its message, and the
' Finally block always restores the wait form, cursor and event flag.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.CommonFunctions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub ProcesoPagosGSMfrm_ItemClick()
        ' Clearing bEnableEvents blocks a second trigger from starting a new run while this one is
        ' still processing. The Finally block sets it back.
        If Me.bEnableEvents Then
            bEnableEvents = False
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' The configuration is loaded once and kept in the global. If the load returns
                ' Nothing, the Else branch below throws.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                If Not gGeneralConfig Is Nothing Then
                    ' The connection string is fetched only when it is empty. Every balance query
                    ' below depends on it.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                ' The wait form and message bar are passed in so the payment process can report
                ' its own progress.
                Dim lRecepcion As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
                Dim lOperacionesList As List(Of CLS_OperacionInfo) = GetOperations()
                ' If this stays Nothing after generation, the success message leaves out the
                ' comprobante part.
                Dim lPolizaInfo As CLS_OperacionInfo = Nothing
                Dim lClientBAL As New Client
                Dim lclientInfo As CLS_ClientInfo
                ' Each operation is checked before any payment is made, so one bad invoice aborts
                ' the whole batch. Posting modes other than 0 and 2 skip these checks entirely.
                For i = 0 To lOperacionesList.Count - 1
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        lclientInfo = lClientBAL.GetClient(lOperacionesList(i).Receptor.Rfc)

                        If lclientInfo Is Nothing OrElse String.IsNullOrEmpty(lclientInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lOperacionesList(i).Receptor.Rfc))
                        End If

                        Dim lSaldoFactura = Convert.ToDouble(New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}.GetSaldoFactura(lclientInfo.CveCtaContable, lOperacionesList(i).FolioNumber))

                        ' An empty folio or "0" means the invoice has no posted poliza.
                        If String.IsNullOrEmpty(lOperacionesList(i).cxcFolioPoliza) OrElse lOperacionesList(i).cxcFolioPoliza = "0" Then
                            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lOperacionesList(i).FolioNumber))
                        End If

                        ' A balance of 0 or less means the invoice is fully paid. For example, one
                        ' such invoice among five rejects all five.
                        If lSaldoFactura <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If

                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                        Dim lclientInfoSM As CLS_ClientInfo = Nothing
                        Dim ContabilizaBAL As New Procesos.DorlaTix.CLS_ContabilizaBAL
                        ' Mode 2 looks up the client by both RFC and trade name through a
                        ' different business object.
                        lclientInfoSM = ContabilizaBAL.GetClient(lOperacionesList(i).Receptor.Rfc, lOperacionesList(i).Receptor.NombreComercial)
                        Dim clvcontabilidad As String = ""

                        ' For MXN, a missing account is fatal only under CFDI 3.3. Otherwise the
                        ' empty account is still used for the balance query. Currencies other than
                        ' MXN and USD keep the empty string.
                        If lOperacionesList(i).Moneda = "MXN" Then
                            If String.IsNullOrEmpty(lclientInfoSM.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                Throw New Exception("El Cliente " & lclientInfoSM.RFC & " no Tiene una CveCtaContable. Prefactura: " & lOperacionesList(i).FolioSerie & lOperacionesList(i).FolioNumber)
                            End If

                            clvcontabilidad = lclientInfoSM.CveCtaContable
                        End If

                        If lOperacionesList(i).Moneda = "USD" Then
                            ' A non-empty message means the client's dollar accounts are not fully
                            ' configured.
                            Dim mensaje As String = ContabilizaBAL.ValidaCuentasConfiguradasDolares(lclientInfoSM.RFC, lclientInfoSM.NombreComercial)
                            If Not String.IsNullOrEmpty(mensaje) Then
                                Throw New Exception("Factura en Dólares. " & mensaje & " Cliente RFC: " & lclientInfoSM.RFC & " Prefactura: " & lOperacionesList(i).FolioSerie & lOperacionesList(i).FolioNumber)
                            End If
                            clvcontabilidad = ContabilizaBAL.ObtenClienteCveCtaContableMonedaExtranjera(lclientInfoSM.RFC, lclientInfoSM.NombreComercial)
                        End If

                        ' The balance is read from the account chosen for the invoice's currency.
                        Dim lSaldoFactura = Convert.ToDouble(New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}.GetSaldoFactura(clvcontabilidad, lOperacionesList(i).FolioNumber))

                        If String.IsNullOrEmpty(lOperacionesList(i).cxcFolioPoliza) OrElse lOperacionesList(i).cxcFolioPoliza = "0" Then
                            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lOperacionesList(i).FolioNumber))
                        End If

                        If lSaldoFactura <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If
                Next

                ' Generation runs only for a non-empty list, and only a True result leads to the
                ' refresh and the success message.
                If Not lOperacionesList Is Nothing AndAlso lOperacionesList.Count > 0 AndAlso lRecepcion.GenerarPagoGSM_copiaFrm(lOperacionesList, lPolizaInfo, False, 0) Then
                    ' Events are re-enabled before PerformClick so the search refresh runs
                    ' normally.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()

                    ' The wait form is closed before the dialog so it does not sit over it.
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    Dim lsPoliza As String = If(Not lPolizaInfo Is Nothing, String.Format(" y el comprobante [{0}-{1}]", lPolizaInfo.FolioSerie, lPolizaInfo.FolioNumber), "")
                    ' If lPolizaInfo is Nothing, the ?. operator yields Nothing and the poliza
                    ' brackets show empty.
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", lPolizaInfo?.cxcFolioPoliza, lsPoliza), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Validation failures and any other errors reach the user as the bare exception
                ' message.
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

End Class
