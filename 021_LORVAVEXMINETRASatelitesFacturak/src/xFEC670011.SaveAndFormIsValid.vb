' Saves the general invoicing configuration edited on this form and opens the related setup
' dialogs. On Save, EndCurrentEdit first copies editor values into GeneralConfigInfo and commits
' the data bindings, and FormIsValid then checks the controls. For CFDI 4.0, when the
' CFDIClaveProdServ book is missing, the save first needs company data and a usable Sinf project,
' then a completed conversion wizard. After that the configuration is saved, the report, folio
' control and client and product books are refreshed, a production-status change is logged, and
' the form closes with OK. The event handlers share the bEnableEvents flag as a re-entry guard: it
' is cleared on entry and restored in Finally, along with the cursor.
#If CONFIG = "Debug" Then
Imports System.Diagnostics
#End If
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFEC670011
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Botones"

    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick

        ' Re-entry guard: while one handler runs, clicks that reach any guarded handler on this
        ' form are ignored. The Finally block always restores the flag, even after an early Exit
        ' Sub or Return.
        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Cursor = Cursors.WaitCursor

            ' Switches to the modules tab before validation, so a later failure that does not
            ' change tabs leaves the user there.
            XtraTabControl.SelectedTabPage = XtraTabPageModulos

            Try

                ' Must run before the save because oGeneralConfigBAL.Save persists
                ' GeneralConfigInfo, not the controls. The CFDI 4.0 test just below also reads the
                ' CFDVersion that EndCurrentEdit stores. Errors inside it are only shown and do
                ' not stop the save.
                EndCurrentEdit()

                If FormIsValid() Then

                    ' Never assigned anywhere below, so the success message shows only its base
                    ' text.
                    Dim foliosMessage As String = ""

                    Dim oCfdiMaster As New Business.CLS_CFDIMaster()

                    'Aqui va el metodo de primera version 4.0
                    If GeneralConfigInfo.CFDVersion = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Dim oBookDL As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim bookCFDIClaveProdServ As MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBookDL.GetBook("CFDIClaveProdServ")
                        ' A missing book or an empty header table name both give "". Either one
                        ' sends the flow into the conversion-wizard path.
                        Dim tablCFDIClaveProdServ As String = If(bookCFDIClaveProdServ IsNot Nothing, bookCFDIClaveProdServ.HeaderTableName, "")

                        ' The wizard path runs only while the product/service key book is absent.
                        ' Once that table exists, a 4.0 save goes straight to
                        ' oGeneralConfigBAL.Save.
                        If String.IsNullOrEmpty(tablCFDIClaveProdServ) Then


                            'Verifica que la compañia este parametrizada completa 
                            'Si todas las validaciones se cumplen entoces ejecuta el asistente de conversion


                            Dim oCompaniaDL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                            Dim oCompaniaInfo = oCompaniaDL.GetCompaniaInfo



                            ' Without company data the save is abandoned. Nothing has been
                            ' persisted yet, and the Finally block still resets the guard and
                            ' cursor.
                            If oCompaniaInfo Is Nothing Then
                                'Verificando si es version 4.0 para informar que debe cambiar datos de compania

                                If GeneralConfigInfo.CFDVersion = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    MessageBox.Show("Para cambiar a la versión CFDI 4.0 primero debe configurar los datos de la empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                Exit Sub
                            End If

                            'Validar instalado y activado sinf
                            Dim SinfId As Integer

                            ' Any text that does not convert to an integer gives 0. For example,
                            ' "12" becomes 12, while "" or "abc" become 0 and go to the activation
                            ' path below when Sinf is reported as unusable.
                            Try
                                SinfId = CInt(SINFIdTextEdit.Text)
                            Catch ex As Exception
                                SinfId = 0
                            End Try

                            If Not IsRecibonet Then
                                ' A Nothing result means Sinf needs no action, and the code
                                ' continues to the wizard. Any other value aborts the save: one of
                                ' the three listed alerts also shows a message, and other values
                                ' abort silently.
                                Dim sinfExistActiveResult = GetSatelliteAlert(SinfId, "Sinf")


                                If sinfExistActiveResult IsNot Nothing Then
                                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral
                                    Select Case sinfExistActiveResult
                                        Case "NO_INSTALADO"
                                            If GeneralConfigInfo.CFDVersion = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener instalado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        Case "NO_ACTIVADO"
                                            If GeneralConfigInfo.CFDVersion = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener activado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        Case "SIN_CONEXION"
                                            MessageBox.Show("No fue posible la conexión con el proyecto de Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Case Else
                                    End Select
                                    ' When no Sinf project id is set, this branch offers
                                    ' activation. It looks the project up in the local system
                                    ' first and falls back to the license service. Otherwise it
                                    ' returns the user to the id field to correct it.
                                    If Me.SINFIdTextEdit.Text = "0" AndAlso Not IsRecibonet Then

                                        LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                                        LicenseServiceProxy.LicenseServiceActive()
                                        'si es necesario activar el proyecto se obtiene el proyecto de la licencia
                                        Dim project_dl As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                                        Project = project_dl.GetProjectFromSys(PROCNASA.[GLOBAL].CONFIG.ProjectCode)
                                        If Project Is Nothing Then
                                            Project = LicenseServiceProxy.GetProject(PROCNASA.[GLOBAL].CONFIG.ProjectCode)
                                        End If

                                        'Se muestra formulario de Activación
                                        Using frmActivarSinf As New WinForms.Chk_Net.Forms.xCNC100014 With {.Project = Project}
                                            frmActivarSinf.ShowDialog()
                                        End Using
                                    Else
                                        Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageModulos
                                        Me.SINFIdTextEdit.Focus()
                                        Me.SINFIdTextEdit.SelectAll()
                                        Return
                                    End If
                                    ' The save is always abandoned after a Sinf alert, even when
                                    ' the activation dialog succeeds. The user must press Save
                                    ' again.
                                    Return
                                End If

                            End If


                            Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                            Dim formAsistente As xFEC114010 = Nothing

                            ' The wizard is constructed only when the combo text equals the enum
                            ' member name CFDI40, which matches the branch condition because
                            ' EndCurrentEdit parsed that same text.
                            If (Me.CFDVersionComboBoxEdit.Text = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString) Then
                                formAsistente = New xFEC114010("4.0")
                            End If

                            Using formAsistente
                                ' The wizard receives the connection string of the Sinf project
                                ' resolved from the id parsed above.
                                formAsistente.CxCConnectionString = GetProjectConnectionString(SinfId)
                                If IsRecibonet Then
                                    formAsistente.AsignarCuentas = False
                                    formAsistente.ProjectCode = "ReciboNET"
                                End If
                                formAsistente.ShowDialog()
                                ' Completing the wizard forces automatic CxC posting on and locks
                                ' the checkbox. The flag is written straight into
                                ' GeneralConfigInfo because the bindings were already committed by
                                ' EndCurrentEdit. Cancelling returns without saving anything.
                                If formAsistente.Completado Then
                                    Me.CxCContabilizaAutomaticaCheckEdit.Checked = True
                                    Me.CxCContabilizaAutomaticaCheckEdit.Enabled = False
                                    GeneralConfigInfo.CxCContabilizaAutomatica = True
                                Else
                                    MessageBox.Show("No se ha completado correctamente el asistente de cambio de versión", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return
                                End If
                            End Using

                        End If
                    End If

                    Dim oGeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                    ' This is the first point where the configuration is persisted. A failure in
                    ' any of the steps below still leaves it saved, and the error is shown by the
                    ' outer Catch.
                    oGeneralConfigBAL.Save(GeneralConfigInfo)

                    ' 2014 Apr 21 - Para actualizar la version del PDF del reporte, cuando se usa con entorno interactivo.
                    Dim Configurarformulario = New CLS_Configurar_Formulario_BAL()
                    Dim oComprobanteBal = New BusinessLayer.CLS_ComprobanteBAL
                    Dim metodobusqueda As String = ""
                    Try
                        ' Failures reading the current search method are swallowed, which leaves
                        ' the string empty and skips the report refresh.
                        metodobusqueda = Configurarformulario.MetodoBusquedaActual("XFEC630016")
                    Catch ex As Exception

                    End Try
                    If Not String.IsNullOrEmpty(metodobusqueda) Then
                        ' The text is converted to a number. "0" and "1" refresh the report with
                        ' that mode, and other numbers do nothing. Non-numeric text throws and
                        ' lands in the outer Catch after the save.
                        If CType(metodobusqueda, Double) = 0 Then
                            oComprobanteBal.GetReporteFacRec(0)
                        End If
                        If CType(metodobusqueda, Double) = 1 Then
                            oComprobanteBal.GetReporteFacRec(1)
                        End If
                    End If

                    Dim oFoliosControlBAL As New BusinessLayer.CLS_FoliosControlBAL
                    ' Runs after the save, so it works from the stored configuration.
                    oFoliosControlBAL.SetFoliosControl()

                    Dim clsMaster = New Business.CLS_CFDIMaster()

                    ' Both book updates run on every successful save, regardless of the selected
                    ' CFD version.
                    clsMaster.ActualizarBookClientesCfdi333()
                    clsMaster.ActualizarBookProductosCfdi333()

                    ' An entry is logged only when the production flag differs from its value when
                    ' the form opened. A logging failure is swallowed, so it cannot block closing.
                    If EnProduccionInicial <> GeneralConfigInfo.CFDIEnProduccion Then
                        Dim EstatusDescripcion As String
                        ' True gives "productivo" and False gives "no productivo". IIf returns
                        ' Object, which is implicitly converted to String here.
                        EstatusDescripcion = IIf(GeneralConfigInfo.CFDIEnProduccion, "productivo", "no productivo")
                        Dim oBitacoraBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                        Try
                            oBitacoraBAL.PushBitacora(
                                PROCNASA.[GLOBAL].gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.CFDIConfiguration,
                                String.Format("Se cambia estatus de producción a {0}", EstatusDescripcion))
                        Catch ex As Exception
                        End Try
                    End If

                    MessageBox.Show(String.Format("Configuración guardada correctamente.{0}", foliosMessage),
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' The OK result tells the caller the configuration was saved. Every early exit
                    ' above leaves the form open with no result set.
                    DialogResult = Windows.Forms.DialogResult.OK

                    Close()

                End If

            Catch ex As Exception

                ' Any unexpected error is shown with the handler name as a prefix, and the form
                ' stays open.
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally

                SetProgramMessage("")

                Me.bEnableEvents = True

                Cursor = Cursors.Default

            End Try

        End If

    End Sub

#End Region

#Region "Importar"

    ''' <summary>
    ''' Opens the setup dialog for the import process chosen by combo position.
    ''' </summary>
    Private Sub SimpleButtonConfig_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButtonConfig.Click

        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                ' Only positions 2, 3 and 4 have a setup dialog. Any other selection, including
                ' -1, does nothing, so reordering the combo items changes which dialog opens.
                Select Case ImportProcessComboBoxEdit.SelectedIndex
                    Case 2
                        PerformGalbedexOnQConfigForm()
                    Case 3
                        PerformMicrosPOSConfigForm()
                    Case 4
                        PerformNavisionConfigForm()
                    Case Else
                End Select


            Catch ex As Exception

                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))

            Finally

                SetProgramMessage("")

                Me.bEnableEvents = True

                Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens the PAC setup matching the provider combo position.
    ''' </summary>
    Private Sub SimpleButtonConfigPAC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButtonConfigPAC.Click

        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                ' Positions 3, 5 and 6 share the generic PAC form, and position 2 opens a
                ' registration form instead. These must stay in step with the positions that
                ' PSECFDIComboBoxEdit_SelectedIndexChanged enables the button for.
                Select Case PSECFDIComboBoxEdit.SelectedIndex
                    Case 3
                        PerformPacConfigForm()
                    Case 2
                        PerformPacEcodexRegisterForm()
                    Case 5
                        PerformPacConfigForm()
                    Case 6
                        PerformPacConfigForm()
                    Case Else
                End Select


            Catch ex As Exception

                MessageBox.Show(String.Format("SimpleButtonConfigPAC_Click: {0}", ex.Message))

            Finally

                SetProgramMessage("")

                Me.bEnableEvents = True

                Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Handles both directory editors. The chosen path is written to whichever editor raised the
    ''' event.
    ''' </summary>
    Private Sub ImportedDirectoryButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles ImportedDirectoryButtonEdit.ButtonClick, ImportInputDirectoryButtonEdit.ButtonClick

        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Cursor = Cursors.WaitCursor

            Try

                Dim DirectorySelected As String = WinForms.Common.Classes.CLS_Directory.SelectPath

                ' An empty result, such as a cancelled dialog, leaves the current path unchanged.
                If Not String.IsNullOrEmpty(DirectorySelected) Then

                    ' Late-bound assignment through the sender object.
                    sender.Text = DirectorySelected

                End If

            Catch ex As Exception

                MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))

            Finally

                SetProgramMessage("")

                Me.bEnableEvents = True

                Cursor = Cursors.Default

            End Try

        End If

    End Sub

#End Region

#Region "PAC"

    ''' <summary>
    ''' Keeps the PAC buttons consistent with the selected provider. This handler has no
    ''' bEnableEvents guard, so it also runs while other handlers change the combo.
    ''' </summary>
    Private Sub PSECFDIComboBoxEdit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PSECFDIComboBoxEdit.SelectedIndexChanged
        ' The configuration button is enabled for exactly the positions that
        ' SimpleButtonConfigPAC_Click handles: 2, 3, 5 and 6.
        If Me.PSECFDIComboBoxEdit.SelectedIndex = 3 Or Me.PSECFDIComboBoxEdit.SelectedIndex = 2 Or Me.PSECFDIComboBoxEdit.SelectedIndex = 6 Or Me.PSECFDIComboBoxEdit.SelectedIndex = 5 Then
            Me.SimpleButtonConfigPAC.Enabled = True
        Else
            Me.SimpleButtonConfigPAC.Enabled = False
        End If
        ' The verify button is shown only for position 7.
        If Me.PSECFDIComboBoxEdit.SelectedIndex = 7 Then
            Me.VerifyPACSimpleButton.Visible = True
        Else
            Me.VerifyPACSimpleButton.Visible = False
        End If
        ' Lets the UI process pending messages so the button state repaints at once.
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region

#Region "Proyectos"

    ''' <summary>
    ''' Lets the user pick a project from a list dialog and stores its id in the editor.
    ''' </summary>
    Private Sub ProjectIdButtonEdit1_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProjectIdButtonEdit1.ButtonClick

        If Me.bEnableEvents Then

            Me.bEnableEvents = False

            Try

                Cursor = Cursors.WaitCursor

                Using proyectos As New WinForms.Chk_Net.Forms.xCNC120011

                    With proyectos

                        ' The id is written only when the dialog returns OK and a project was
                        ' actually chosen. Otherwise the editor keeps its current value.
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then

                            If Not .ProjectInfo Is Nothing Then

                                Me.ProjectIdButtonEdit1.EditValue = .ProjectInfo.Id

                            End If

                        End If

                    End With

                End Using

            Catch ex As Exception

                MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))

            Finally

                SetProgramMessage("")

                Cursor = Cursors.Default

                Me.bEnableEvents = True

            End Try

        End If

    End Sub

#End Region

#Region "Metodos generales"

    ''' <summary>
    ''' Moves the form state into GeneralConfigInfo in one of two ways. Combo indexes and checkboxes
    ''' are assigned directly, and bound editors have their binding committed. Any exception is
    ''' shown and swallowed, and the statements after the failing one are skipped for this save.
    ''' </summary>
    Private Sub EndCurrentEdit()

        Try

            If Not String.IsNullOrWhiteSpace(Me.CFDVersionComboBoxEdit.SelectedItem) Then
                ' The combo item text must equal an eCFDVersion member name. Otherwise Enum.Parse
                ' throws and the remaining fields are not committed. An empty selection leaves the
                ' stored version unchanged.
                GeneralConfigInfo.CFDVersion = CInt([Enum].Parse(GetType(MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion), Me.CFDVersionComboBoxEdit.SelectedItem.ToString))
            End If

            ' The raw combo positions are stored, so the order of the combo items defines the
            ' persisted values. The same applies to PSECFDI, PSECFDIconsultas and ValInterna
            ' below.
            GeneralConfigInfo.ImportProcessPrefacturas = ImportProcessComboBoxEdit.SelectedIndex
            Me.ModoAgenciaAutoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            GeneralConfigInfo.PSECFDI = Me.PSECFDIComboBoxEdit.SelectedIndex

            GeneralConfigInfo.PSECFDIconsultas = Me.PSECFDIConsultasComboBoxEdit.SelectedIndex

            Me.EnProduccionCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            Me.ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            Me.OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()

            Me.AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            If Now.Year >= 2012 Then

                Me.RegimenFiscalTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            End If

            'Se manda a timbrar o no despues de guardar
            Me.ValidateXMLCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            '2012-09-13 Manda por defecto a contabilizar en CxC las FC que genera el interfaz
            Me.CxCContabilizaAutomaticaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            Me.GuardarPDFCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            '2019-10-08 Se agrega seccion en General ->Pestaña General, de texto separado por comas
            Me.FieldsOperationTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.SerieNCAnticipoTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.FacturasFijasLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            ' Uses the null-safe helper, which skips the commit when the control has no binding
            ' for that property.
            EndControlCurrentEdit(Me.HideExchangeRateCheckEdit, "Checked")


            Me.ProjectIdButtonEdit1.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            Me.Send2ZalrevikCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()


            Me.SINFIdTextEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            GeneralConfigInfo.IsAutoSendAcuse = ChkIsAutoSendAcuse.Checked
            GeneralConfigInfo.SeEnviaAlGenerar = chkEnviarAlGenerar.Checked
            GeneralConfigInfo.SeImprimeAlGenerar = chkImprimirAlGenerar.Checked
            GeneralConfigInfo.ConservaNombreOriginal = ConservarNombreCheckEdit.Checked
            GeneralConfigInfo.SeEnviaCC = SeEnviaCCCheckEdit.Checked
            GeneralConfigInfo.AppendTaxAlways = AppendTaxAlwaysCheckEdit.Checked

            GeneralConfigInfo.CierreDiarioActivo = CierresDiariosCheckEdit.Checked
            ' Empty or non-numeric text leaves the stored value as it was.
            Dim idProyectoHistorial As Integer
            If Integer.TryParse(IdProyectoHistrorialButtonEdit.Text, idProyectoHistorial) Then
                GeneralConfigInfo.IdProjectHistorial = idProyectoHistorial
            End If

            ' The project history editor is disabled when daily closings are off. This method does
            ' not enable it again.
            If CierresDiariosCheckEdit.Checked = False Then
                IdProyectoHistrorialButtonEdit.Enabled = False
            End If
            GeneralConfigInfo.ValInterna = ValInternaTextEdit.SelectedIndex

            EndControlCurrentEdit(Me.ValidarSoloEnSATCheckEdit, "Checked")

            Me.EndControlCurrentEdit(Me.CuentaPagoButtonEdit, "EditValue")

            Me.ListaImportTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            ' The combo position is cast directly to the enum, so item order must match the enum
            ' values. With no selection, -1 is cast and stored.
            GeneralConfigInfo.FeedBackProcess = CType(ComboRetroalimentacion.SelectedIndex, MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eFeedBackProcessValNet)

            GeneralConfigInfo.SeriePAGDefault = SeriesPAGComboBoxEdit.Text
            GeneralConfigInfo.TipoPagoClientes = CType(TipoPagoComboBoxEdit.SelectedIndex, MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago)
            GeneralConfigInfo.CorreosPago = CorreosPagoTextEdit.Text

        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Commits the pending edit of one bound property, doing nothing when the control or property
    ''' name is missing, or when the control has no binding or binding manager for it.
    ''' </summary>
    Private Sub EndControlCurrentEdit(ByVal Control As Control, ByVal PropertyName As String)

        If Control Is Nothing Then

            Exit Sub

        End If

        If String.IsNullOrEmpty(PropertyName) Then

            Exit Sub

        End If

        Dim Binding_ As System.Windows.Forms.Binding

        If Control.DataBindings.Count > 0 Then

            ' The WinForms bindings collection returns Nothing when no binding exists for this
            ' property, which is checked next.
            Binding_ = Control.DataBindings(PropertyName)

            If Binding_ IsNot Nothing Then

                If Binding_.BindingManagerBase IsNot Nothing Then

                    Binding_.BindingManagerBase.EndCurrentEdit()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks the controls in order and stops at the first failure, which selects the General tab
    ''' and shows a message. The payment-account checks throw instead, and the Catch shows the
    ''' message with a "FormIsValid:" prefix. The function then ends without a Return and yields
    ''' False, the Boolean default, so the caller treats both kinds of failure the same way.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try

            ' -1 means no CFD version was chosen.
            If Me.CFDVersionComboBoxEdit.SelectedIndex < 0 Then

                Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Me.CFDVersionComboBoxEdit.Focus()

                Return False

            End If

            ' For CFDI 4.0, a provider must be selected and the fiscal regime must be filled in.
            ' Both checks compare the item text with the enum member name.
            If Me.CFDVersionComboBoxEdit.SelectedItem = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then

                If Me.PSECFDIComboBoxEdit.SelectedIndex < 0 Then

                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                    MessageBox.Show("Debe seleccionar el proveedor de servicios de emision de CFDIs.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Me.PSECFDIComboBoxEdit.Focus()

                    Return False

                End If

            End If


            'Validando el regimen fiscal para el nuevo anexo 20
            If Me.CFDVersionComboBoxEdit.SelectedItem = MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then

                ' Text made only of spaces counts as empty.
                If Me.RegimenFiscalTextEdit.Text.Trim() = String.Empty Then
                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                    MessageBox.Show("Debe teclear el régimen fiscal de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Me.RegimenFiscalTextEdit.Focus()

                    Return False

                End If
            End If


            ' The remaining checks are skipped entirely when IsRecibonet is set.
            If Not IsRecibonet Then

                '2018-05-21 Validar antes de guardar que si se contabiliza en CxC automaticamente que se valide que CxC esta instalado
                If Me.CxCContabilizaAutomaticaCheckEdit.Checked AndAlso (New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook("eConfigGral") Is Nothing Then

                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                    MessageBox.Show("No se puede elegir CxC Contabilización Automática, dado que no está instalado CxC.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return False

                End If

                ' A payment account is required. Nothing or an empty string throws here, and the
                ' value is then looked up as a ledger account.
                If Me.CuentaPagoButtonEdit.EditValue Is Nothing OrElse String.IsNullOrEmpty(CStr(Me.CuentaPagoButtonEdit.EditValue)) Then

                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                    Me.CuentaPagoButtonEdit.Focus()

                    Throw New Exception("Debe indicar cual es la cuenta de pago default donde se recibirá el pago.")

                End If

                If Not String.IsNullOrEmpty(CStr(Me.CuentaPagoButtonEdit.EditValue)) Then

                    Dim cuentaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()

                    ' Fails when no account info is found for the entered value. For example, an
                    ' account that is not in the chart of accounts is rejected.
                    If CType(cuentaBAL.GetCuentaInfo(Me.CuentaPagoButtonEdit.EditValue), CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo) Is Nothing Then

                        Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                        Me.CuentaPagoButtonEdit.Focus()

                        Throw New Exception("El campo Cuenta Pago Default debe contener una Cuenta Contable valida")

                    End If

                End If

            End If

            ' Reached only when every check above passed.
            Return True

        Catch ex As Exception

            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))

        End Try

    End Function

#End Region

#Region "Metodos de configuracion GalbedexOnQ"

    ''' <summary>
    ''' Prepares the GalbedexOnQ configuration book and opens the generic book editor on its
    ''' configuration document.
    ''' </summary>
    Private Sub PerformGalbedexOnQConfigForm()

        Try

            Dim GalbedexOnQBAL As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL()

            ' It copies any missing book to the local machine.
            Dim oBookBAL As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            ' Set by VerifyBookStruct but not read afterwards.
            Dim created As Boolean

            ' The GalbedexOnQ book structure is verified first, because the lookup of the
            ' GalbedexOnQCfg book id below depends on it.
            oBookBAL.VerifyBookStruct(BusinessLayer.Interfaces.CLS_GalbedexOnQBAL.GetBookStructure(My.Resources.AssemblyName), created)

            Using oGalbedexOnQCfgsForm As New WinForms.eBook.xEBC110014()

                ' The editor is opened on the GalbedexOnQCfg book, whose id can be resolved once
                ' the structure check above has run.
                oGalbedexOnQCfgsForm.BookId = oBookBAL.GetId("GalbedexOnQCfg")

                oGalbedexOnQCfgsForm.DocumentNumber = GalbedexOnQBAL.GetDocumentId

                ' The editor is limited to the single document whose number comes from
                ' GalbedexOnQBAL.
                oGalbedexOnQCfgsForm.OnlyOneDocument = True

                ' Forces a normal window state so the editor does not open minimized or maximized.
                oGalbedexOnQCfgsForm.WindowState = FormWindowState.Normal

                oGalbedexOnQCfgsForm.ShowDialog()

            End Using

        Catch ex As Exception

            ' Errors are shown here and not rethrown, so the calling button handler continues to
            ' its Finally block.
            MessageBox.Show(String.Format("PerformGalbedexOnQConfigForm: {0}", ex.Message))

        End Try

    End Sub

#End Region

End Class
