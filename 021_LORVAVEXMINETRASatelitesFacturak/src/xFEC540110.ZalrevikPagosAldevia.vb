' Backs three ribbon actions of the invoice form. The first sends the checked grid rows to an
' external project database. The second opens a stored subset configuration. The third checks the
' selected operations against the accounting ledger and then generates one payment for them. The
' send and payment paths share the check-mark selection, SplashScreenManager1 and the global
' configuration and connection string. Both end by pressing SearchSimpleButton to reload the grid
' and by closing the wait form if it is still open. The payment path also uses bEnableEvents to
' block re-entry while it runs.
Imports System.Linq
Imports System.Collections.Generic
Imports DevExpress.XtraEditors
Imports CrystalDecisions.CrystalReports.Engine
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

' IsZalrevikActivate is declared in xFEC540110.vb; built once there.
#If False Then
    Private IsZalrevikActivate As Boolean
#End If


    ''' <summary>
    ''' Sends every checked invoice to the archive project. A click is ignored while
    ''' IsZalrevikActivate is set, and nothing is sent unless at least one row is checked and
    ''' IdZalrevikProject is above zero.
    ''' </summary>
    Private Sub ZalrevikBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As ItemClickEventArgs) Handles ZalrevikBarButtonItem.ItemClick
        Try
            ' Exit Sub inside the Try still runs the Finally block, so the grid is reloaded even
            ' when the click is ignored or nothing is checked.
            If IsZalrevikActivate Then Exit Sub
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 AndAlso IdZalrevikProject > 0 Then
                Dim ProjectSettings As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                Dim ConnectionString As String = Nothing

                ' The connection named "Zalrevik" is tried first. Only when it is blank is one
                ' built from the project settings.
                ConnectionString = FindProjectSinfZalrevik("Zalrevik")
                If String.IsNullOrWhiteSpace(ConnectionString) Then
                    ' The license service is activated before any lookup. The project is read from
                    ' the system first, and the license service is asked only when that read
                    ' returns Nothing.
                    Dim TSrv As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    TSrv.LicenseServiceActive()
                    ProjectSettings = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                    If ProjectSettings Is Nothing Then ProjectSettings = TSrv.GetProject(gGeneralConfig.IdZalrevikProject)
                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectSettings.EbookServer, ProjectSettings.EbookUser, ProjectSettings.EbookPassword, ProjectSettings.EbookDatabase)
                End If


                ' One interface instance serves every row in the loop.
                Dim Interface2Zalrevik As New CLS_Interface2Zalrevik
                If Not String.IsNullOrWhiteSpace(ConnectionString) Then
                    ' Answering No skips the whole send, but the Finally block still reloads the
                    ' grid.
                    If MessageBox.Show(String.Format("¿Desea enviar al proyecto de zalrevik la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Me.SplashScreenManager1.ShowWaitForm()

                        Dim contCancel As Integer = 0

                        Dim TotalEnviadas As Integer = 0
                        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' Rows with a blank UUID are not sent and are only counted. For
                            ' example, with 5 checked rows of which 2 lack a UUID, 3 imports are
                            ' attempted and the summary reports 2 skipped.
                            If (Not String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString.Trim())) Then
                                Try
                                    Me.SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")
                                    Me.SplashScreenManager1.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", (i + 1), TempGridCheckMarksSelection.SelectedCount))
                                    ' TotalEnviadas starts at zero and is passed to every import
                                    ' call. This loop never adds to it, so the summary shows
                                    ' whatever value it holds after the calls.
                                    Dim HashOfResult As Hashtable = Interface2Zalrevik.StartImportation(CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID"), String), ConnectionString, Me.SplashScreenManager1, "Clientes", TotalEnviadas)
                                    ' The cancellation flag is checked before the import result is
                                    ' examined. A row cancelled with the SAT therefore gets its
                                    ' Zalrevik cancellation status saved even when the import then
                                    ' reports errors.
                                    If CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsCancelledSAT"), Boolean) = True Then
                                        Dim uuid As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString
                                        Dim cmp As New Facturak.BusinessLayer.CLS_ComprobanteBAL
                                        Dim comp As New CLS_ComprobanteInfo
                                        ' The voucher is loaded by UUID, and its status is saved
                                        ' only when it exists.
                                        comp = cmp.GetComprobante(uuid)
                                        If comp IsNot Nothing Then
                                            comp.IsCancelledInZalrevik = True
                                            cmp.SetEstatusDeComprobanteRespectoAZalrevik(comp)
                                        End If
                                    End If
                                    ' Any entry in the result counts as a failure. Only the first
                                    ' message is thrown, and the inner Catch shows it and moves on
                                    ' to the next invoice. A failed row is never marked
                                    ' IsInZalrevik.
                                    If HashOfResult IsNot Nothing AndAlso HashOfResult.Keys.Count > 0 Then
                                        For Each Key As String In HashOfResult.Keys
                                            Throw New Exception(HashOfResult.Item(Key))
                                        Next
                                    Else
                                        ' Only the bound row view is changed here. DoEvents lets
                                        ' the form process pending messages so the wait form keeps
                                        ' updating between rows.
                                        TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsInZalrevik") = 1
                                        Application.DoEvents()
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End Try
                            Else
                                ' contCancel counts rows without a UUID, not cancelled invoices.
                                contCancel = contCancel + 1
                            End If
                        Next

                        Dim strCan As String = ""
                        Dim strnoFound As String = ""

                        If contCancel > 0 Then
                            strCan = String.Format("Se encontraron {0} comprobantes sin UUID los cuales no se enviaron.", contCancel)
                        End If

                        ' Gives, for example, "3 facturas enviadas correctamente." followed by the
                        ' skipped-row sentence when contCancel is above zero. strnoFound is always
                        ' empty at this point.
                        MessageBox.Show(String.Format("{0} facturas enviadas correctamente. {1}{2} {3}", TotalEnviadas, strCan, vbNewLine, strnoFound), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' Reaching here means both the named connection and the built one were blank.
                    ' The outer Catch displays this text.
                    Throw New Exception("No encontré la configuracion del proyecto de zalrevik.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The reload runs before the wait form is closed, so it happens on success, on failure
            ' and on an ignored click.
            SearchSimpleButton.PerformClick()
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Looks up the subset configuration by its fixed key and executes it with that subset's Id.
    ''' When no configuration is found, nothing happens.
    ''' </summary>
    Private Sub BuscarXFolioBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As ItemClickEventArgs) Handles BuscarXFolioBarButtonItem.ItemClick
        Dim SubSet As CLS_SubsetInfo = New CLS_SubSet().GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")
        If Not IsNothing(SubSet) Then
            Call New WinForms.eBook.CLS_eBookElement().ExecuteSubSet(SubSet.Id, 0, False)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when either the license serial or the project code matches its fixed value. Or
    ''' evaluates both comparisons. If an exception is shown, the function ends without a Return and
    ''' yields False, the Boolean default.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim ccn As String = PROCNASA.[GLOBAL].CONFIG.LicenseCode
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "COPA-RMEX-0000-0001" Or PROCNASA.[GLOBAL].CONFIG.ProjectCode = 94646 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' bEnableEvents stops a second run while one is in progress. It is cleared on entry and set
    ''' again in the Finally block whatever the outcome.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()

                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                ' The general configuration is loaded only once. The accounting connection string
                ' is fetched only when it is still empty, and it is needed by the balance lookups
                ' below.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                If Not gGeneralConfig Is Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                ' The payment builder is given the wait form and the message bar so it can report
                ' progress on this form.
                Dim RP As New CLS_RecepcionPagos
                RP.SplashScreenManager1 = SplashScreenManager1
                RP.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem


                Dim FacturasAPagar As List(Of CLS_OperacionInfo) = GetOperations()
                Dim _POL As CLS_OperacionInfo = Nothing

                '------valida si las facturas ya estan pagadas


                Dim cli As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                ' Every operation is validated before any payment is generated, and the first
                ' failing one aborts the whole batch. The client must have an accounting account,
                ' the invoice must already be posted (cxcFolioPoliza not empty or "0"), and its
                ' balance must be above zero. For example, a balance of 0.0 raises the "paid in
                ' full" error.
                For i As Integer = 0 To FacturasAPagar.Count - 1
                    Dim Client As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = cli.GetClient(FacturasAPagar.Item(i).Receptor.Rfc)
                    If Client Is Nothing OrElse String.IsNullOrEmpty(Client.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", FacturasAPagar.Item(i).Receptor.Rfc))
                    End If

                    ' The balance is read using the client's account and the folio number, before
                    ' the posting check on the next line.
                    Dim _Balance As Double = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}).GetSaldoFactura(Client.CveCtaContable, FacturasAPagar.Item(i).FolioNumber)
                    If String.IsNullOrEmpty(FacturasAPagar.Item(i).cxcFolioPoliza) OrElse FacturasAPagar.Item(i).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", FacturasAPagar.Item(i).FolioNumber))
                    ElseIf _Balance <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                Next
                ' _POL is passed in as Nothing and read afterwards. The messages below handle the
                ' case where it is still Nothing by leaving out the policy and voucher text.
                If Not FacturasAPagar Is Nothing AndAlso FacturasAPagar.Count > 0 AndAlso RP.GenerarPago_Aldevia(FacturasAPagar, _POL, False, 0) Then
                    ' Events are turned back on before the grid reload is pressed, ahead of the
                    ' Finally block that sets the flag again.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()
                    ' The wait form is closed before the confirmation so it does not cover the
                    ' message box.
                    If Me.SplashScreenManager1.IsSplashFormVisible Then
                        Me.SplashScreenManager1.CloseWaitForm()
                    End If

                    Dim MsgCom As String = If(Not _POL Is Nothing, String.Format(" y el comprobante [{0}-{1}]", _POL.FolioSerie, _POL.FolioNumber), "")
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(_POL Is Nothing, "", _POL.cxcFolioPoliza), MsgCom), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
            Finally
                ' This cleanup runs after both success and failure, leaving the message bar empty,
                ' the cursor reset and events enabled.
                MyBase.SetProgramMessage("")
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
End Class
