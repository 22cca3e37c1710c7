' Runs the main ribbon window of the invoicing client. On first load it creates a blank user
' object and runs the login. Each ribbon button then passes control to a shared routine that opens
' the matching screen or runs the matching task. The shared flag bEnableEvents works as a
' re-entrancy guard: guarded handlers clear it while they work and set it back in Finally, so a
' click that arrives during the work is ignored. On success the login routine also fills the
' status-bar captions and checks product expiration, and the exit buttons run that same routine
' again.
Imports System.Xml.Schema

Imports CFDLib

Imports LORVAVEX.PROCNASA
Imports Din = LORVAVEX.PROCNASA.CustomAttributes
Imports BL = LORVAVEX.PROCNASA.BusinessLayer
Imports VL = LORVAVEX.PROCNASA.ValueLayer


Partial Public Class xFEM100011
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Private Sub xFEM100011_FormClosing(ByVal sender As Object,
      ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Setup runs only while bEnableEvents is True. The flag is cleared first, so events raised by
    ''' changing the selected page or by the login dialog cannot run this block a second time.
    ''' </summary>
    Private Sub xFEM100011_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If bEnableEvents Then
                bEnableEvents = False
                ' Selects this page before the login runs, so it is the page shown once the user
                ' gets in.
                Me.RibbonControl.SelectedPage = Me.RibbonPage2


                ' Replaces the global user with a new empty object before login. PerformLoginEvent
                ' then reads gUsuario.Login to decide whether the login filled it in.
                gUsuario = New PROCNASA.Classes.CLS_USUARIO

                ' The Boolean result is discarded here. When the login is refused, the application
                ' exits inside the call.
                PerformLoginEvent()
            End If
        Catch ex As Exception
            MessageBox.Show("xFEM100011_Load" & ex.Message)
        Finally
            ' Set back to True in every case, even when the guard was already False on entry or
            ' the setup threw.
            bEnableEvents = True
        End Try
    End Sub

    Private Sub rbbtnPendienteEmitir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnPendienteEmitir.ItemClick
        ' Passes the form, two empty strings and 0 in place of preset values, so the screen opens
        ' with no values supplied by the caller.
        PerformMenuPendientesEmitirClick(Me, "", "", 0)
    End Sub

    Private Sub rbbtnPendienteEnvio_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnPendienteEnvio.ItemClick
        PerformMenuPendientesEnvioClick(Me)
    End Sub

    Private Sub rbbtnNueva_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnNueva.ItemClick
        ' The routine is called through its full module path and gets two empty strings in place
        ' of preset values.
        Call eFacturasWinForms.ModGlobal.PerformMenuNuevaOperacionClick("", "")
    End Sub

    Private Sub rbbtnEmpresa_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnEmpresa.ItemClick
        ' This and the catalog buttons below pass Nothing for their optional argument, so each
        ' screen opens with nothing preselected.
        Call PerformMenuCompaniaClick(Nothing)
    End Sub

    Private Sub rbbtnOperaciones_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnOperaciones.ItemClick
        Call PerformMenuTipoOperacionClick(Nothing)
    End Sub

    Private Sub rbbtnSucursales_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSucursales.ItemClick
        Call PerformMenuSucursalesClick(Nothing)
    End Sub

    Private Sub rbbtnCertificados_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnCertificados.ItemClick
        Call PerformMenuCertificadoClick(Me, Nothing)
    End Sub

    Private Sub rbbtnFolios_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnFolios.ItemClick
        Call PerformMenuFoliosClick(Me, Nothing)
    End Sub

    Private Sub rbbtnPlantillaCorreo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnPlantillaCorreo.ItemClick
        Call PerformMenuCorreoTemplateClick(Me, Nothing)
    End Sub

    Private Sub rbbtnFormatoImpresion_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnFormatoImpresion.ItemClick
        Call PerformMenuFormatoImpresionClick(Me)
    End Sub

    Private Sub rbbtnClientes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnClientes.ItemClick
        Call PerformMenuClientesClick()
    End Sub

    Private Sub rbbtnEmitidas_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnEmitidas.ItemClick
        ' Passes an empty string, so the issued-documents screen starts with no preset value.
        Call PerformMenuComprobantesEmitidosClick(Me, "")
    End Sub

    Private Sub rbbtnCanceladas_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnCanceladas.ItemClick
        Call PerformMenuComprobantesCanceladosClick(Me, "", "")
    End Sub

    Private Sub rbbtnSatFile_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSatFile.ItemClick
        Call PerformMenuArchicoSatClick(Me)
    End Sub

    ''' <summary>
    ''' All three exit buttons call the login routine again, so the current user must sign in again
    ''' to go on. A refused login closes the application.
    ''' </summary>
    Private Sub rbbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSalir.ItemClick
        PerformLoginEvent()
    End Sub

    Private Sub rbbtnSalir2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSalir2.ItemClick
        PerformLoginEvent()
    End Sub

    Private Sub rbbtnSalir1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSalir1.ItemClick
        PerformLoginEvent()
    End Sub

    ''' <summary>
    ''' Returns True whenever no exception escapes, including when Application.Exit was called. It
    ''' returns False only when the outer Catch runs. Captions and the expiration check are reached
    ''' only when Login succeeds and leaves a non-empty login name on gUsuario.
    ''' </summary>
    Private Function PerformLoginEvent() As Boolean

        Try
            ' The shared user object is passed in, and Login is expected to fill it. This form is
            ' also passed, along with False, Nothing and an empty string, exactly as shown.
            If New MINETRA.WinForms.ABCP.Classes.CLS_User().Login(gUsuario, Me, False, Nothing, "") Then
                If Not gUsuario Is Nothing Then
                    ' The length test only runs when Login is not Nothing, because AndAlso
                    ' short-circuits. A user object with an empty login name leaves the captions
                    ' unchanged.
                    If Not gUsuario.Login Is Nothing AndAlso gUsuario.Login <> "" Then
                        Me.blblForma.Caption = Me.Name
                        ' Joins the product name and version with ".v". For example, a name "Sat"
                        ' and version "3.2" give "Sat.v3.2".
                        Me.blblVersion.Caption = (String.Format("{0}.v{1}", SateliteProductName,
                            SateliteProductVersion))
                        Me.blblUsuario.Caption = gUsuario.Nombre
                        Me.blblProyecto.Caption = CONFIG.ProjectName

                        'El proceso de la verificación de la licencia debe estar en el Login
                        Dim oVerify As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                        ' Supplies the assembly name that is checked for expiration and then shown
                        ' in the message.
                        Dim eFacturacion As New Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion
                        Try
                            ' When the check returns False, the message is shown and then End
                            ' stops the whole process at once, without closing the forms in the
                            ' usual way.
                            If Not oVerify.VerifyProductExpiration(eFacturacion.GetAssemblyName) Then
                                MessageBox.Show(String.Format("La licencia de {0} expiró favor de contactar a su distribuidor de minetra.",
                                    eFacturacion.GetAssemblyName))
                                End
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Else
                ' Reached when Login returns False. Application.Exit starts closing the forms, and
                ' execution still continues to the Return True below.
                Application.Exit()
            End If
            Return True
        Catch ex As Exception : MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handlers from here on share one pattern. They run only when the guard flag is set, clear it,
    ''' show the wait cursor and pass the work to a shared routine. Any error is reported in a
    ''' message box, and Finally restores both the flag and the cursor, so one failed action does
    ''' not leave the ribbon locked.
    ''' </summary>
    Private Sub SendCFD2CustomerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendCFD2CustomerBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            ' The cursor is changed inside the guarded block, so only a click that is actually
            ' handled changes it, and Finally puts it back.
            Cursor = Cursors.WaitCursor
            Try
                PerformSendCFD2Customer(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("SendCFD2CustomerBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DeliveryBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeliveryBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' This action is called without the form argument, unlike most of the others here.
                PerformMenuEntregaSucursalClick()
            Catch ex As Exception : MessageBox.Show(String.Format("AddExecutiveSimpleButton_Click: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AddendasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendasBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Opens the addenda configuration with this form as the owner, under the same
                ' guard.
                PerformMenuAddendasCfgClick(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("AddendasBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarButtonItemAddenda_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemAddenda.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Calls a different addenda routine from the button above, passing this form.
                PerformAddendaConfigurationClick(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("AddendasBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub IVADetBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles IVADetBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Opens the detailed tax configuration, with this form passed as owner.
                PerformDetailTaxConfiguration(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("IVADetBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AddendaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' A third addenda-related routine, also guarded and also passed this form.
                PerformAddendaConfiguration(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("AddendaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ChkVerificationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChkVerificationBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Runs the verification routine, which takes no arguments, under the guard.
                ExecuteFacturakChk()
            Catch ex As Exception : MessageBox.Show(String.Format("ChkVerificationBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub


    Private Sub ImportCFDBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportCFDBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Starts the import with this form as owner. The wait cursor stays on until the
                ' routine returns.
                PerformImportCfd(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("ImportCFDBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub rbbtnProductos_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnProductos.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Opens the products screen under the guard, without an owner argument.
                PerformMenuProductosClick()
            Catch ex As Exception : MessageBox.Show(String.Format("rbbtnProductos_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub InterfaseConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles InterfaseConfigBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Opens the interface configuration screen, passing this form.
                PerformMenuInterfaseCfgClick(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("rbbtnProductos_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by bEnableEvents. The dialog is modal, so this form waits until it closes, and
    ''' Using disposes the dialog afterwards.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles eFacturasWatcherBarButtonItem.ItemClick
        Using frm As New eFacturasWinForms.xFEC650010
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub PrintRulesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintRulesBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Opens the print rules screen, with the same guard, cursor handling and error
                ' reporting as the handlers above.
                PerformReglasDeImpresionClick(Me)
            Catch ex As Exception : MessageBox.Show(String.Format("PrintRulesBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
