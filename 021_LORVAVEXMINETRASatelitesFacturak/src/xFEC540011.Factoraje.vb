' Handles two ribbon actions of this form. The factoring action checks the selected invoices and
' resolves each operation's customer and ledger account. It replaces each operation's amount with
' the outstanding balance read from the accounting database, then builds one multi-invoice payment
' and shows it in a payment form before rerunning the search. The pending-cancellations action
' starts a new process under this application's assembly name, passing the current user's
' credentials and a PCAN argument. Both handlers use bEnableEvents as a reentry guard, clearing it
' on entry and restoring it in Finally, and both show errors in a message box.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Web.Services
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPivotGrid.Data
Imports DevExpress.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils
Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Each validation failure throws an exception whose message the Catch shows. There is no
    ''' per-item recovery, so one bad operation stops the whole payment.
    ''' </summary>
    Private Sub BarButtonItemFactoraje_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemFactoraje.ItemClick
        ' While bEnableEvents is False, repeated clicks fall through without doing anything.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Factura para generar Pago.")
                    ' Exit Sub inside the Try still runs Finally, so the wait form is closed and
                    ' bEnableEvents is restored.
                    Exit Sub
                End If
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                ' The general configuration is loaded only the first time and then kept in the
                ' global gGeneralConfig for later clicks.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
                End If


                If Not gGeneralConfig Is Nothing Then
                    ' A project id of zero or below counts as not configured.
                    If gGeneralConfig.IdSINFProject <= 0 Then
                        Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                    End If
                    ' GetSinfConnectionString is called only while the cached string is empty. The
                    ' balance lookups below read gSinfConnectionString.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        MOD_Funciones.GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If



                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                Dim PagoClass As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                ' Entries of OperationList are changed in place below (IDCliente, TotalImporte),
                ' and this same list is later handed to the payment form.
                Dim OperationList = GetOperations()

                Dim ClienteBAL As New CLS_ClienteBAL

                For i = 0 To OperationList.Count - 1
                    Dim ClienteSearch As New CLS_ClienteInfo
                    ' An IDCliente of 0 means no customer is linked. The RFC lookup is accepted
                    ' only when it finds exactly one customer; zero or several matches make the
                    ' user pick one by hand.
                    If OperationList(i).IDCliente = 0 Then
                        ClienteSearch.Rfc = OperationList(i).Receptor.Rfc
                        Dim ClientesInfoList = ClienteBAL.FindBy(ClienteSearch)
                        If ClientesInfoList.Count = 1 Then
                            OperationList(i).IDCliente = ClientesInfoList(0).Id
                        Else
                            ' The wait form is closed while the message box and picker are open,
                            ' and it is reopened after a valid selection.
                            If SplashScreenManager1.IsSplashFormVisible Then
                                SplashScreenManager1.CloseWaitForm()
                            End If
                            Windows.Forms.MessageBox.Show($"Los datos del cliente '{OperationList(i).Receptor.Rfc}, {OperationList(i).Receptor.RazonSocial}' han cambiado, seleccionar el cliente nuevamente para relacionar con el pago", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Dim ClientesList = ClienteBAL.GetCatalogoDeClientes()
                            Dim Cliente_Selected As Object = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(ClientesList, "", "Clientes", "NUM_DOC", "ID", "RFC", "RFC", "RazonSocial", "Razón Social", "NombreComercial", "Nombre Comercial")
                            If Not Cliente_Selected Is Nothing Then
                                ' The trimmed RFC of the picked row must equal the invoice
                                ' receiver's RFC. A different customer aborts the payment.
                                If Cliente_Selected("RFC").ToString.Trim <> OperationList(i).Receptor.Rfc Then
                                    Throw New Exception($"EL RFC requerido es '{OperationList(i).Receptor.Rfc}', ya que es el que esta relacionado a la factura")
                                End If
                                ' The NUM_DOC column of the picked row becomes the operation's
                                ' customer id.
                                OperationList(i).IDCliente = CInt(Cliente_Selected("NUM_DOC"))
                            Else
                                Throw New Exception("Es requerido seleccionar el cliente para poder generar el pago")
                            End If
                            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                        End If

                    End If
                    ' The customer is fetched again for every operation, including those already
                    ' linked, to get its ledger account key. If no customer is found or the key is
                    ' empty, the payment stops.
                    ClienteSearch = ClienteBAL.GetClienteByRfcNum_Doc(OperationList(i).Receptor.Rfc, CStr(OperationList(i).IDCliente))
                    If ClienteSearch Is Nothing OrElse String.IsNullOrEmpty(ClienteSearch.CveCtaContable) Then Throw New Exception($"El cliente con rfc [{OperationList(i).Receptor.Rfc}] no tiene configurada una cuenta contable.")

                    Dim polizaDA As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    ' The balance comes from the accounting database, keyed by the customer's
                    ' ledger account and the invoice folio number.
                    Dim SaldoFactura As Double = Convert.ToDouble(polizaDA.GetSaldoFactura(ClienteSearch.CveCtaContable, OperationList(i).FolioNumber))
                    ' An empty folio or "0" means the invoice has not been posted. The balance has
                    ' already been queried at this point.
                    If String.IsNullOrEmpty(OperationList(i).cxcFolioPoliza) OrElse OperationList(i).cxcFolioPoliza = "0" Then
                        Throw New Exception($"La factura [{OperationList(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                    End If


                    ' Any invoice with no positive balance stops the payment. Otherwise the
                    ' balance becomes the amount, e.g. a balance of 250.75 sets TotalImporte to
                    ' 250.75 through CDec.
                    If SaldoFactura <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    If SaldoFactura > 0 Then

                        OperationList(i).TotalImporte = CDec(SaldoFactura)

                    End If
                Next
                If Not OperationList Is Nothing AndAlso OperationList.Count > 0 Then
                    ' The guard is released here, before the payment is generated and the payment
                    ' form is shown.
                    bEnableEvents = True
                    Dim FolioPago As String = String.Empty
                    Dim PF_SucursalInfo As CLS_SurcursalInfo = Nothing
                    Dim pagosList As New List(Of String)
                    Dim pagoInitial As New Complementos.CLS_Pago

                    For Each item In OperationList
                        ' Exit Sub here also leaves through Finally, so cleanup still runs.
                        If Convert.ToDouble(item.TotalImporte) <= 0 Then
                            System.Windows.Forms.MessageBox.Show("El comprobante [" & item.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    Next

                    ' FolioPago and PF_SucursalInfo are read after this call. The folio goes into
                    ' pagosList and the branch info goes to the payment form.
                    pagoInitial = PagoClass.GenerarPagoMulti(OperationList, Nothing, Nothing, FolioPago, "", True, PF_SucursalInfo)
                    pagosList.Add(FolioPago)
                    ' When no payment is returned, the payment form is skipped, but the search
                    ' below still reruns.
                    If pagoInitial Is Nothing = False Then
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        ' The updated OperationList is given to the form both as OperacionList and
                        ' as Auto_OperacionList.
                        Dim PagoForm As New xFEC1130012 With {.PagoInfoExtra = pagosList, .PF_SucursalInfo = PF_SucursalInfo, .InitialPag = pagoInitial}
                        PagoForm.OperacionList = OperationList
                        PagoForm.Auto_OperacionList = OperationList
                        PagoForm.ShowDialog()
                    End If
                    ' Clicking the search button programmatically reloads the grid so it reflects
                    ' the new payment.
                    SearchSimpleButton.PerformClick()
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message)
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

    Private Sub CancelacionesPendientesBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CancelacionesPendientesBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            ' This wait form has its own manager, created per click and disposed in Finally.
            Dim SplashManagerWaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
            Try
                SplashManagerWaitForm.ShowWaitForm()
                SplashManagerWaitForm.SetWaitFormCaption("Espere un momento...")
                SplashManagerWaitForm.SetWaitFormDescription("Cargando cancelaciones pendientes...")
                SetProgramMessage("Cancelaciones pendientes...")
                ' The wait form is closed just before the new process starts, so it shows only
                ' briefly.
                If SplashManagerWaitForm.IsSplashFormVisible Then SplashManagerWaitForm.CloseWaitForm()
                ' The arguments are the login, the password, the mode code PCAN and 0, separated
                ' by spaces. The new process runs on its own; this handler does not wait for it.
                Process.Start(My.Application.Info.AssemblyName, $"{LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login} {LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Password} PCAN {0}")
            Catch ex As System.Exception
                Windows.Forms.MessageBox.Show($"CancelacionesPendientesBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                ' Closing again here covers an exception thrown before the earlier close ran.
                If SplashManagerWaitForm.IsSplashFormVisible Then SplashManagerWaitForm.CloseWaitForm()
                SplashManagerWaitForm.Dispose()
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

End Class
