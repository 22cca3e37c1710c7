' Handles the ribbon buttons of an invoice form: sending checked invoices to a Zalrevik project,
' opening a folio subset, and generating payments through two alternative flows. The Zalrevik send
' finds a connection string, asks for confirmation, imports each checked row by UUID, flags
' SAT-cancelled invoices, and always re-runs the search through SearchSimpleButton at the end. The
' two payment handlers share one shape. Each guards itself with bEnableEvents, loads
' gGeneralConfig and gSinfConnectionString on first use, takes the operations from GetOperations,
' validates all of them, and then makes a single generator call. ProcesoPagosAldevia and
' ProcesoPagosGSMfrm return True or False from the license serial or project code.
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix



Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Sends the checked invoices to the Zalrevik project one at a time, after the user
    ''' confirms. An error on one invoice does not stop the others.
    ''' </summary>
    Private Sub ZalrevikBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ZalrevikBarButtonItem.ItemClick
        Try
            ' Exit Sub inside the Try still runs the Finally block, so the grid search is re-run
            ' even when nothing is sent.
            If IsZalrevikActivate Then Exit Sub

            ' The send needs at least one checked row and a positive IdZalrevikProject on this
            ' form. The project lookup below uses the global configuration's IdZalrevikProject
            ' instead.
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 AndAlso IdZalrevikProject > 0 Then

                ' Project stays an empty object unless the named lookup below fails and the
                ' project record has to be read.
                Dim Project As CLS_ProjectInfo = New CLS_ProjectInfo
                Dim sCadenaDeConexion As String = Nothing
                ' A connection string found under the "Zalrevik" name is used directly. The
                ' project record is consulted only when that lookup returns nothing or
                ' whitespace.
                sCadenaDeConexion = FindProjectSinfZalrevik("Zalrevik")
                If String.IsNullOrWhiteSpace(sCadenaDeConexion) Then
                    Dim CLS_LicenseServiceProxy As New CLS_LicenseServiceProxy
                    ' The license service is activated before the local lookup so the proxy is
                    ' ready for the fallback call further down.
                    CLS_LicenseServiceProxy.LicenseServiceActive()
                    Dim Comp As CLS_Project
                    Comp = New CLS_Project

                    ' The local system record is tried first, and the license service is asked
                    ' only when that returns Nothing.
                    Project = Comp.GetProjectFromSys(MOD_General.gGeneralConfig.IdZalrevikProject)

                    If Project Is Nothing Then
                        Project = CLS_LicenseServiceProxy.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                    End If

                    ' Builds the connection string from the project's eBook server, user, password
                    ' and database fields.
                    sCadenaDeConexion = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                End If

                ' A single interface instance is reused for every checked row.
                Dim cls_Interface2Zalrevik As New CLS_Interface2Zalrevik()
                ' A connection string that is still blank here goes to the Else branch, where the
                ' thrown message is shown by the outer Catch.
                If Not String.IsNullOrWhiteSpace(sCadenaDeConexion) Then
                    ' Answering No skips the whole send, so only the Finally refresh happens.
                    If MessageBox.Show(String.Format("¿Desea enviar al proyecto de zalrevik la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        SplashScreenManager1.ShowWaitForm()

                        ' CountXmlVerified is never incremented in this method. It is only handed
                        ' to StartImportation on each call, and its value after the loop is the
                        ' count reported as sent.
                        Dim CountXmlVerified As Integer = 0
                        Dim CountXmlNotVerified As Integer = 0
                        Dim Message As String = ""
                        Dim MessageNotSend As String = ""

                        ' Walks the checked rows by index. For example, with 3 checked rows i runs
                        ' 0, 1, 2 and the wait form reads "Enviando xml 1 de 3", then 2 de 3, then
                        ' 3 de 3.
                        For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' A UUID that is empty after trimming, including a DBNull value, whose
                            ' ToString is empty, is counted as not verified. Such a row is neither
                            ' imported nor checked for SAT cancellation.
                            If Not String.IsNullOrEmpty(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("UUID").ToString.Trim) Then
                                ' Each failing row shows its own modal message, which must be
                                ' dismissed before the next row is processed.
                                Try
                                    SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")
                                    SplashScreenManager1.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", i + 1, TempGridCheckMarksSelection.SelectedCount))
                                    ' Passes the untrimmed UUID cell, the connection string, the
                                    ' splash manager so the import can update the wait form, and
                                    ' the fixed "Clientes" argument.
                                    Dim Hastbl As Hashtable = cls_Interface2Zalrevik.StartImportation(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("UUID"), sCadenaDeConexion, SplashScreenManager1, "Clientes", CountXmlVerified)
                                    ' This runs before the import result is checked, so a
                                    ' SAT-cancelled invoice is flagged as cancelled in
                                    ' Zalrevik even when its import reported errors.
                                    If CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("IsCancelledSAT") Then
                                        Dim sUDDI As String = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("UUID").ToString
                                        Dim BalComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                                        Dim Comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()

                                        ' The local comprobante is fetched by UUID. If none is
                                        ' found, nothing is flagged and the loop goes on.
                                        Comprobante = BalComprobante.GetComprobante(sUDDI)

                                        If Not Comprobante Is Nothing Then
                                            Comprobante.IsCancelledInZalrevik = True
                                            BalComprobante.SetEstatusDeComprobanteRespectoAZalrevik(Comprobante)
                                        End If

                                    End If

                                    ' A non-empty Hashtable counts as failure. Only the value for
                                    ' the first key enumerated is thrown, and Hashtable order is
                                    ' unspecified, so any other entries are never shown.
                                    If Not Hastbl Is Nothing AndAlso Hastbl.Keys.Count > 0 Then
                                        For Each strUDDI As String In Hastbl.Keys
                                            Throw New Exception(Hastbl(strUDDI))
                                        Next

                                    Else
                                        ' The row is marked as in Zalrevik only when the
                                        ' import returned no errors.
                                        CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("IsInZalrevik") = 1
                                        ' Lets the form process pending messages so the grid and
                                        ' wait form can repaint between rows.
                                        Application.DoEvents()
                                    End If

                                Catch ex As Exception
                                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End Try
                            Else
                                ' Rows skipped for a blank UUID are only counted here and reported
                                ' after the loop.
                                CountXmlNotVerified += 1
                            End If
                        Next

                        ' For example, 5 checked rows with 2 blank UUIDs produce "Se encontraron 2
                        ' comprobantes sin UUID los cuales no se enviaron."
                        If CountXmlNotVerified > 0 Then
                            MessageNotSend = String.Format("Se encontraron {0} comprobantes sin UUID los cuales no se enviaron.", CountXmlNotVerified)
                        End If
                        ' The summary is shown even when every row failed, because per-row errors
                        ' were already reported inside the loop.
                        MessageBox.Show($"{CountXmlVerified} facturas enviadas correctamente. {MessageNotSend}{vbNewLine} {Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    ' Reached only when neither the named lookup nor the project record produced a
                    ' connection string.
                    Throw New Exception("No encontré la configuracion del proyecto de zalrevik.")
                End If
            End If

        Catch ex As Exception
            ' Catches failures outside the per-row loop, such as the configuration lookups and the
            ' missing-configuration exception.
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on every path, including the early exit, a declined prompt and an exception, so
            ' the grid is always reloaded.
            SearchSimpleButton.PerformClick()
            ' The wait form is shown only after confirmation, so it is closed only if it is
            ' actually visible.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the subset configured under "SubSet-GarberexFoliosEmitidos". If that configuration is
    ''' not found, the click does nothing and shows no message.
    ''' </summary>
    Private Sub BuscarXFolioBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarXFolioBarButtonItem.ItemClick

        Dim subsetBAL As New CLS_SubSet

        Dim Subset As CLS_SubsetInfo = subsetBAL.GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")
        If Not IsNothing(Subset) Then
            Dim ebookElement As New LORVAVEX.MINETRA.WinForms.eBOOK.CLS_eBookElement
            ebookElement.ExecuteSubSet(Subset.Id, 0, False)
        End If
    End Sub

    ''' <summary>
    ''' Enables the Aldevia payment process for one license serial or one project code. If
    ''' reading the configuration throws, the message is shown and Exit Function returns the
    ''' default False.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim Key As String = PROCNASA.[GLOBAL].CONFIG.LicenseCode
            Dim Serial As String = PROCNASA.[GLOBAL].CONFIG.LicenseSerial
            ' Or evaluates both sides, so ProjectCode is read even when the serial already
            ' matches, and a failure in either read goes to the Catch.
            If Serial = "XXXX-XXXX-0000-0001" Or PROCNASA.[GLOBAL].CONFIG.ProjectCode = 94646 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " + ex.Message)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' bEnableEvents works as a reentrancy guard. It is cleared while the process runs and restored
    ''' in Finally, so a call made during a run does nothing.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        If bEnableEvents Then
            bEnableEvents = False

            Dim pagos As CLS_RecepcionPagos
            Dim Operacionesc As List(Of CLS_OperacionInfo)
            Dim oPago As CLS_OperacionInfo
            Dim oCliente As CLS_ClientInfo
            Dim oPolizaBal As CLS_PolizaBAL
            Dim ClienteBal As Client


            Try

                ' A wait form that is already visible is reused rather than opened again.
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' The general configuration is loaded on first use. If it still comes back
                ' Nothing, the process stops with an exception before any operation is read.
                If gGeneralConfig Is Nothing Then
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL

                    gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion
                End If

                If Not gGeneralConfig Is Nothing Then
                    ' GetSinfConnectionString is called only while gSinfConnectionString is empty.
                    ' Every balance lookup in the loop then uses gSinfConnectionString.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If


                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                ' The generator receives the splash manager and the status bar item so it can
                ' report its own progress.
                pagos = New CLS_RecepcionPagos With {
                    .SplashScreenManager1 = SplashScreenManager1,
                    .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
                }
                ' An empty list skips both the validation loop and the generator call, so the
                ' process ends with no message.
                Operacionesc = GetOperations()
                oPago = Nothing
                ClienteBal = New Client

                ' Every selected operation must pass. The first one that fails throws, and
                ' GenerarPago_Aldevia is never called, so no payment is generated for any of
                ' them.
                For i = 0 To Operacionesc.Count - 1
                    oCliente = New CLS_ClientInfo
                    ' An IDCliente of 0 means the client is looked up by RFC alone. Any other
                    ' value adds the id to the lookup.
                    If Operacionesc(i).IDCliente = 0 Then
                        oCliente = ClienteBal.GetClient(Operacionesc(i).Receptor.Rfc)
                    Else
                        oCliente = ClienteBal.GetClient(Operacionesc(i).Receptor.Rfc, Operacionesc(i).IDCliente)
                    End If
                    If oCliente Is Nothing OrElse String.IsNullOrEmpty(oCliente.CveCtaContable) Then
                        Throw New Exception($"El cliente con rfc [{Operacionesc(i).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                    End If
                    oPolizaBal = New CLS_PolizaBAL
                    oPolizaBal.ConnectionString = gSinfConnectionString
                    Dim SaldoFactura As Double
                    ' The balance is queried before the poliza check. An invoice whose
                    ' cxcFolioPoliza is empty or "0" is therefore rejected even if its balance is
                    ' positive.
                    SaldoFactura = oPolizaBal.GetSaldoFactura(oCliente.CveCtaContable, Operacionesc(i).FolioNumber)

                    If String.IsNullOrEmpty(Operacionesc(i).cxcFolioPoliza) OrElse Operacionesc(i).cxcFolioPoliza = "0" Then
                        Throw New Exception($"La factura [{Operacionesc(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                    End If

                    ' A balance of 0 or less counts as fully paid. For example, 0.0 is rejected
                    ' and 0.01 passes.
                    If SaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                Next

                If Not Operacionesc Is Nothing AndAlso Operacionesc.Count > 0 Then
                    ' oPago is passed as Nothing. If it is still Nothing afterwards, the message
                    ' leaves out the comprobante part and shows an empty poliza through ?. instead
                    ' of failing. A False result shows nothing and leaves cleanup to Finally.
                    If pagos.GenerarPago_Aldevia(Operacionesc, oPago, False, 0) Then
                        ' The flag is restored before the search click, so code reached through
                        ' that click sees events enabled.
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()
                        ' The wait form is closed before the success message so the modal box is
                        ' not shown while it is still open.
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If
                        Dim cadena As String = If(Not oPago Is Nothing, $" y el comprobante [{oPago.FolioSerie}-{oPago.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente con la poliza [{oPago?.cxcFolioPoliza}]{cadena}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ' Any validation or generation failure ends the whole process with one message,
                ' and Finally then resets the form.
                MessageBox.Show("ProcesoPagosAldevia_ItemClick: " + ex.Message)
            Finally
                ' Clears the status message, closes the wait form, resets the cursor and restores
                ' bEnableEvents on every path.
                MyBase.SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Function ProcesoPagosGSMfrm() As Boolean
        Try
            Dim Key As String = PROCNASA.[GLOBAL].CONFIG.LicenseCode
            Dim Serial As String = PROCNASA.[GLOBAL].CONFIG.LicenseSerial
            ' Or evaluates both comparisons. Any other serial, including an empty one, returns
            ' False.
            If Serial = "XXXX-XXXX-XXXX-O001" Or Serial = "XXXX-XXXX-XXXX-O000" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosGSMfrm: " + ex.Message)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Works like the Aldevia process, except that validation depends on
    ''' idCxCProcesoDeContabilizacion and generation goes through GenerarPagoGSM_copiaFrm.
    ''' </summary>
    Private Sub ProcesoPagosGSMfrm_ItemClick()
        ' Uses the same bEnableEvents reentrancy guard as the Aldevia handler.
        If bEnableEvents Then
            bEnableEvents = False

            Dim pagos As CLS_RecepcionPagos
            Dim OperacionesGSM As List(Of CLS_OperacionInfo)
            Dim oPago As CLS_OperacionInfo
            Dim oCliente As CLS_ClientInfo
            Dim oPolizaBal As CLS_PolizaBAL
            Dim ClienteBal As Client


            Try

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                If gGeneralConfig Is Nothing Then
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL

                    gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion
                End If

                If Not gGeneralConfig Is Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If


                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                pagos = New CLS_RecepcionPagos With {
                    .SplashScreenManager1 = SplashScreenManager1,
                    .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
                }
                OperacionesGSM = GetOperations()
                oPago = Nothing
                ClienteBal = New Client

                For i = 0 To OperacionesGSM.Count - 1
                    ' Mode 0 validates like the Aldevia flow, except that the client is always
                    ' looked up by RFC alone and IDCliente is ignored. A mode other than 0 or 2
                    ' runs no validation, and every operation goes straight to generation.
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        oCliente = ClienteBal.GetClient(OperacionesGSM(i).Receptor.Rfc)

                        If oCliente Is Nothing OrElse String.IsNullOrEmpty(oCliente.CveCtaContable) Then
                            Throw New Exception($"El cliente con rfc [{OperacionesGSM(i).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                        End If
                        oPolizaBal = New CLS_PolizaBAL
                        oPolizaBal.ConnectionString = gSinfConnectionString
                        Dim SaldoFactura As Double
                        SaldoFactura = oPolizaBal.GetSaldoFactura(oCliente.CveCtaContable, OperacionesGSM(i).FolioNumber)

                        If String.IsNullOrEmpty(OperacionesGSM(i).cxcFolioPoliza) OrElse OperacionesGSM(i).cxcFolioPoliza = "0" Then
                            Throw New Exception($"La factura [{OperacionesGSM(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                        End If

                        If SaldoFactura <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If
                    ' Mode 2 takes the client from CLS_ContabilizaBAL by RFC and trade name and
                    ' picks the receivable account according to the invoice currency.
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                        Dim oClienteSordPrivirio As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = Nothing
                        Dim ctagsmBAL As New CLS_ContabilizaBAL

                        oClienteSordPrivirio = ctagsmBAL.GetClient(OperacionesGSM(i).Receptor.Rfc, OperacionesGSM(i).Receptor.NombreComercial)

                        Dim CveCtaContable As String = ""

                        ' The currency decides the account. MXN uses the client's CveCtaContable,
                        ' USD uses the foreign-currency account, and any other currency leaves the
                        ' account empty for the balance query.
                        If OperacionesGSM(i).Moneda = "MXN" Then
                            ' A missing MXN account is fatal only under CFDI40 or CFDI33. Under
                            ' any other version the empty value is copied and used for the balance
                            ' query.
                            If String.IsNullOrEmpty(oClienteSordPrivirio.CveCtaContable) AndAlso (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Or gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
                                Throw New Exception("El Cliente " & oClienteSordPrivirio.RFC & " no Tiene una CveCtaContable. Prefactura: " & OperacionesGSM(i).FolioSerie & OperacionesGSM(i).FolioNumber)
                            Else
                                CveCtaContable = oClienteSordPrivirio.CveCtaContable

                            End If
                        End If

                        If OperacionesGSM(i).Moneda = "USD" Then
                            ' A non-empty result marks a dollar-account problem, and its text is
                            ' placed in the error message. An empty result lets the invoice pass
                            ' this check.
                            Dim NombreComercial As String = ctagsmBAL.ValidaCuentasConfiguradasDolares(oClienteSordPrivirio.RFC, oClienteSordPrivirio.NombreComercial)

                            If Not String.IsNullOrEmpty(NombreComercial) Then
                                Throw New Exception("Factura en Dólares. " & NombreComercial & " Cliente RFC: " & oClienteSordPrivirio.RFC & " Prefactura: " & OperacionesGSM(i).FolioSerie & OperacionesGSM(i).FolioNumber)
                            End If
                            CveCtaContable = ctagsmBAL.ObtenClienteCveCtaContableMonedaExtranjera(oClienteSordPrivirio.RFC, oClienteSordPrivirio.NombreComercial)
                        End If
                        ' The balance in mode 2 comes from the DefaultBooks poliza layer, using
                        ' the account chosen by currency.
                        Dim oPolizaBalgsm = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                        Dim GSMSaldoFactura As Double
                        GSMSaldoFactura = oPolizaBalgsm.GetSaldoFactura(CveCtaContable, OperacionesGSM(i).FolioNumber)
                        If String.IsNullOrEmpty(OperacionesGSM(i).cxcFolioPoliza) OrElse OperacionesGSM(i).cxcFolioPoliza = "0" Then
                            Throw New Exception($"La factura [{OperacionesGSM(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                        End If

                        If GSMSaldoFactura <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If
                Next

                If Not OperacionesGSM Is Nothing AndAlso OperacionesGSM.Count > 0 Then
                    ' Generation runs only after every operation passed validation. Its result and
                    ' oPago are handled the same way as in the Aldevia flow.
                    If pagos.GenerarPagoGSM_copiaFrm(OperacionesGSM, oPago, False, 0) Then
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If
                        Dim cadena As String = If(Not oPago Is Nothing, $" y el comprobante [{oPago.FolioSerie}-{oPago.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente con la poliza [{oPago?.cxcFolioPoliza}]{cadena}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ' Unlike the Aldevia handler, the error message is shown without a method-name
                ' prefix.
                MessageBox.Show(ex.Message)
            Finally
                ' Finally resets the status message, wait form, cursor and event flag on every
                ' path.
                MyBase.SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
End Class
