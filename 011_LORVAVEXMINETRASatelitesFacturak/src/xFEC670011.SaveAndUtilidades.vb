' Validates and saves the invoicing general configuration held in GeneralConfigInfo, and handles
' the buttons that open the import, provider, directory and project dialogs. On save,
' EndCurrentEdit first copies control values into GeneralConfigInfo, then FormIsValid checks them.
' For CFDI 3.3 or 4.0 setups that are not yet prepared, the save also checks the company data and
' the Sinf status and runs the version-change wizard. Only then is the configuration persisted and
' the follow-up updates run. Every handler shares the bEnableEvents flag to ignore events while
' one is running, and each restores the flag, cursor and program message in its Finally block.
Imports System.Windows.Forms

Imports Microsoft.VisualBasic

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL
Imports DevExpress.Utils


Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Order matters: commit edits, validate, run the version-change gate, save, then apply
    ''' follow-up updates. Every early Return still passes through Finally, so the flag and cursor
    ''' are always restored.
    ''' </summary>
    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As Object,
                                                 ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageModulos
            Try
                ' Must run before FormIsValid and Save so GeneralConfigInfo holds what is on
                ' screen. It shows its own errors and never throws, so the save continues even if
                ' syncing stopped partway.
                EndCurrentEdit()
                If FormIsValid() Then
                    Dim sMensaje As String = ""
                    Dim oCFDIMaster As New CLS_CFDIMaster()

                    ' Only CFDI 3.3 and 4.0 go through the preparation checks. Every other version
                    ' goes straight to saving.
                    If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                        Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                        Dim oBookInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = oBookBAL.GetBook("CFDIClaveProdServ")
                        ' A missing book and an empty header table name are treated the same: the
                        ' company has not been prepared for the new catalogs, so the checks and
                        ' wizard below run. If the book already has a header table, this whole
                        ' block is skipped.
                        Dim HeaderTableName = If(oBookInfo IsNot Nothing, oBookInfo.HeaderTableName, "")
                        If String.IsNullOrEmpty(HeaderTableName) Then
                            Dim oCompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                            Dim oCompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CompaniaInfo = oCompaniaBAL.GetCompaniaInfo()
                            ' Without company data the save stops with no changes persisted. The
                            ' message text depends on which of the two versions is selected.
                            If oCompaniaInfo Is Nothing Then
                                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                    MessageBox.Show("Para cambiar a la versión CFDI 3.3 primero debe configurar los datos de la empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    MessageBox.Show("Para cambiar a la versión CFDI 4.0 primero debe configurar los datos de la empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                Return
                            End If

                            ' Empty or non-numeric Sinf id text becomes 0 instead of failing. For
                            ' example, "abc" gives iIdSinf = 0, and that id is what the wizard
                            ' connection string is built from.
                            Dim iIdSinf As Integer
                            Try
                                iIdSinf = CType(SINFIdTextEdit.Text, Integer)
                            Catch ex As Exception
                                iIdSinf = 0
                            End Try

                            ' Recibonet setups skip the satellite status check and go straight to
                            ' the wizard.
                            If Not IsRecibonet Then
                                Dim sEstatusVersion As String = GetSatelliteAlert(iIdSinf, "Sinf")
                                ' Nothing means there is no alert and the flow continues. Any
                                ' other value ends the save after the message. An unrecognised
                                ' status shows no message but still returns.
                                If sEstatusVersion IsNot Nothing Then
                                    Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral
                                    Select Case sEstatusVersion

                                        Case "NO_INSTALADO"
                                            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 3.3 es necesario tener instalado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If

                                            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener instalado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If

                                        Case "NO_ACTIVADO"

                                            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 3.3 es necesario tener activado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If

                                            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener activado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If

                                        Case "SIN_CONEXION"
                                            MessageBox.Show("No fue posible la conexión con el proyecto de Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Select

                                    ' Only the literal text "0" opens the project dialog. A blank
                                    ' or invalid id that was parsed to 0 sends the user back to
                                    ' the Modules tab with the id field selected for correction.
                                    If SINFIdTextEdit.Text = "0" AndAlso Not IsRecibonet Then
                                        LicenseServiceProxy = New CLS_LicenseServiceProxy()
                                        LicenseServiceProxy.LicenseServiceActive()
                                        Dim oProjectBAL As New CLS_Project()
                                        ' The project is looked up locally first. The license
                                        ' service is asked only when the local lookup returns
                                        ' Nothing.
                                        Project = oProjectBAL.GetProjectFromSys(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                        If Project Is Nothing Then
                                            Project = LicenseServiceProxy.GetProject(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                        End If

                                        Using xCNC100016 As New xCNC100014
                                            xCNC100016.Project = Project
                                            xCNC100016.ShowDialog()
                                        End Using
                                    Else
                                        Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageModulos
                                        SINFIdTextEdit.Focus()
                                        SINFIdTextEdit.SelectAll()
                                    End If
                                    Return
                                End If
                            End If

                            Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral

                            Using xFEC670023 As New xFEC114010
                                ' The wizard gets the connection string for the parsed Sinf id.
                                ' Recibonet turns off account assignment and uses a fixed project
                                ' code.
                                xFEC670023.CxCConnectionString = GetProjectConnectionString(iIdSinf)
                                If IsRecibonet Then
                                    xFEC670023.AsignarCuentas = False
                                    xFEC670023.ProjectCode = "ReciboNET"
                                End If
                                xFEC670023.ShowDialog()
                                'Si el asistente de cambio de versión se finalizó correctamente
                                If (xFEC670023.Completado) Then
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

                    ' The configuration is persisted only after validation and every version gate
                    ' have passed. The steps after this run against the saved values.
                    Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL()
                    oGeneralConfigBAL.Save(GeneralConfigInfo)

                    Dim oConfigurarFormularioBAL As New CLS_Configurar_Formulario_BAL()

                    'Modificar la legalidad del CFD de Facturas-Recibos de acuerdo con la configuracion de la empresa
                    Dim oComprobanteBAL As New CLS_ComprobanteBAL()
                    Dim sMetodoBusqueda As String = ""
                    ' A failure reading the search method is ignored and leaves sMetodoBusqueda
                    ' empty, so the report setting is left untouched.
                    Try
                        sMetodoBusqueda = oConfigurarFormularioBAL.MetodoBusquedaActual("XFEC630016")
                    Catch ex As Exception
                    End Try
                    If Not String.IsNullOrEmpty(sMetodoBusqueda) Then
                        ' Only 0 and 1 trigger a report update; other numbers do nothing.
                        ' Non-numeric text makes CType throw into the outer handler after Save has
                        ' already completed.
                        If CType(sMetodoBusqueda, Double) = 0 Then
                            oComprobanteBAL.GetReporteFacRec(0)
                        End If
                        If CType(sMetodoBusqueda, Double) = 1 Then
                            oComprobanteBAL.GetReporteFacRec(1)
                        End If
                    End If

                    'Actualizar los folios de recepcion.
                    '-- Esto es para cubrir el caso de instalaciones en que el usuario ya genero CFDs
                    '-- antes de instalar los folios de recepcion.
                    Dim oFoliosControlBAL As New CLS_FoliosControlBAL()
                    ' Runs on every save, not only the first one, so repeating it must not harm
                    ' existing folios.
                    oFoliosControlBAL.SetFoliosControl()

                    'Despues de guardar instalar los libros de clientes y productos para CFDI 3.3
                    Dim oMaster As New CLS_CFDIMaster()
                    ' Both book updates run on every successful save, whatever CFD version is
                    ' selected.
                    oMaster.ActualizarBookClientesCfdi333()
                    oMaster.ActualizarBookProductosCfdi333()

                    'Registrar cambio de producción
                    If EnProduccionInicial <> GeneralConfigInfo.CFDIEnProduccion Then
                        Dim sEstatusDesc As String = CStr(IIf(GeneralConfigInfo.CFDIEnProduccion, "productivo", "no productivo"))
                        Dim oBitacoraBAl As New CLS_Bitacora
                        Try
                            oBitacoraBAl.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.CambioEstatusProduccion, String.Format("Se cambia estatus de producción a {0}", sEstatusDesc))
                        Catch ex As Exception

                        End Try
                    End If

                    MessageBox.Show(String.Format("Configuración guardada correctamente.{0}", sMensaje), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' DialogResult is set before Close so the caller can tell a completed save
                    ' from a cancel.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                ' Any exception leaves the form open with a message prefixed by the handler name.
                ' Steps already done, such as Save, are not rolled back.
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the setup form for the selected import process. Indexes 2, 3 and 4 each open a form;
    ''' index 1, and any other index, does nothing.
    ''' </summary>
    Private Sub SimpleButtonConfig_Click(ByVal sender As System.Object,
                                         ByVal e As System.EventArgs) Handles SimpleButtonConfig.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Select Case ImportProcessComboBoxEdit.SelectedIndex
                    Case 2 : PerformGalbedexOnQConfigForm()
                    Case 1
                    Case 3 : PerformMicrosPOSConfigForm()
                    Case 4 : PerformNavisionConfigForm()
                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens provider setup by index: 3, 5 and 6 share the general provider form, and 2 opens the
    ''' registration form. These cases must match the indexes that enable the button in
    ''' PSECFDIComboBoxEdit_SelectedIndexChanged.
    ''' </summary>
    Private Sub SimpleButtonConfigPAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonConfigPAC.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Select Case PSECFDIComboBoxEdit.SelectedIndex
                    Case 3
                        PerformPacConfigForm()
                    Case 2
                        PerformPacEcodexRegisterForm()
                    Case 5
                        PerformPacConfigForm()
                    Case 6
                        PerformPacConfigForm()
                End Select
            Catch ex As Exception
                MessageBox.Show(String.Format("SimpleButtonConfigPAC_Click: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both directory editors. sender is used late-bound, so the chosen path
    ''' goes into whichever control raised the click. An empty selection leaves the current text
    ''' unchanged.
    ''' </summary>
    Private Sub ImportedDirectoryButtonEdit_ButtonClick(ByVal sender As Object,
                                                        ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportedDirectoryButtonEdit.ButtonClick,
                                                                                                                                   ImportInputDirectoryButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim sDirectory As String = CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(sDirectory) Then
                    sender.Text = sDirectory
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PSECFDIComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PSECFDIComboBoxEdit.SelectedIndexChanged
        ' The button is enabled for exactly the indexes that SimpleButtonConfigPAC_Click handles,
        ' so the button is never active for a provider that has nothing to configure.
        If PSECFDIComboBoxEdit.SelectedIndex = 3 Or PSECFDIComboBoxEdit.SelectedIndex = 2 Or PSECFDIComboBoxEdit.SelectedIndex = 6 Or PSECFDIComboBoxEdit.SelectedIndex = 5 Then
            SimpleButtonConfigPAC.Enabled = True
        Else
            SimpleButtonConfigPAC.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Changes the project id only when the picker returns OK with a non-null ProjectInfo.
    ''' Cancelling leaves the current value as it was.
    ''' </summary>
    Private Sub ProjectIdButtonEdit1_ButtonClick(sender As System.Object,
                                                 e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProjectIdButtonEdit1.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                Using ofrmProject = New xCNC120011()
                    With ofrmProject
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If .ProjectInfo IsNot Nothing Then
                                Me.ProjectIdButtonEdit1.EditValue = .ProjectInfo.Id
                            End If
                        End If
                    End With
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#Region "Utilidades"

    ''' <summary>
    ''' Uses two ways of syncing. Unbound controls are copied into GeneralConfigInfo directly, and
    ''' bound controls have their pending edits pushed through their binding manager. Everything
    ''' sits in one Try, so the first failure skips all the remaining steps. For example, a control
    ''' without the named binding makes DataBindings return Nothing, and the next member access
    ''' throws.
    ''' </summary>
    Private Sub EndCurrentEdit()
        ' Algunos elementos requieren de la invocación del método EndCurrentEdit para saber exactamente cuál debe
        ' de ser el valor de la propiedad del objeto donde lo colocan.
        Try
            ' The selected item's text is parsed back into the enum by name. With no selection,
            ' SelectedItem is Nothing and ToString throws, which stops the rest of the sync;
            ' FormIsValid then reports the missing version.
            GeneralConfigInfo.CFDVersion = CType([Enum].Parse(GetType(CLS_GeneralConfigInfo.eCFDVersion), CFDVersionComboBoxEdit.SelectedItem.ToString()), CLS_GeneralConfigInfo.eCFDVersion)

            ' The raw index is stored, so with no selection the value is -1.
            GeneralConfigInfo.ImportProcessPrefacturas = ImportProcessComboBoxEdit.SelectedIndex

            ModoAgenciaAutoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            GeneralConfigInfo.PSECFDI = PSECFDIComboBoxEdit.SelectedIndex
            GeneralConfigInfo.PSECFDIconsultas = PSECFDIConsultasComboBoxEdit.SelectedIndex

            EnProduccionCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()

            AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            If Now.Year >= 2012 Then
                RegimenFiscalTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            End If

            ValidateXMLCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            CxCContabilizaAutomaticaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            'Guardar PDF
            GuardarPDFCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            FieldsOperationTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            'Forma de imprimir Notas de crédito de anticipo y anticipo
            SerieNCAnticipoTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()

            FacturasFijasLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            'Configuración para ocultar el campo Tipo de cambio al generar Facturas automaticas
            EndControlCurrentEdit(HideExchangeRateCheckEdit, "Checked")

            'Configuración ProyectoId
            ProjectIdButtonEdit1.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

            'Enviar copia a carpeta de Zalrevik
            Send2ZalrevikCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            'Id Interfaz
            SINFIdTextEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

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
            ' Unchecking daily closes disables the history project editor. Checking the box again
            ' does not re-enable it here.
            If CierresDiariosCheckEdit.Checked = False Then
                IdProyectoHistrorialButtonEdit.Enabled = False
            End If

            ' The index is stored as text. For example, index 2 is stored as "2", and no selection
            ' is stored as "-1".
            GeneralConfigInfo.ValInterna = CStr(ValInternaTextEdit.SelectedIndex)
            EndControlCurrentEdit(ValidarSoloEnSATCheckEdit, "Checked")
            EndControlCurrentEdit(CuentaPagoDefaultLookUpEdit, "EditValue")

            ListaImportTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            ' The combo indexes are cast directly to enums, so the item order in each combo must
            ' match the enum's numeric values.
            GeneralConfigInfo.FeedBackProcess = CType(ComboRetroalimentacion.SelectedIndex, CLS_GeneralConfigInfo.eFeedBackProcessValNet)
            GeneralConfigInfo.SeriePAGDefault = SeriesPAGComboBoxEdit.Text
            GeneralConfigInfo.TipoPagoClientes = CType(TipoPagoComboBoxEdit.SelectedIndex, CLS_GeneralConfigInfo.eTipoClientePago)
            GeneralConfigInfo.CorreosPago = CorreosPagoTextEdit.Text
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Commits pending edits only when the control has bindings and the named binding exists with a
    ''' manager. Otherwise it does nothing, unlike the direct DataBindings(...) calls in
    ''' EndCurrentEdit, which throw when the binding is missing.
    ''' </summary>
    Private Sub EndControlCurrentEdit(ByVal Control As Control, ByVal PropertyName As String)
        If Control IsNot Nothing AndAlso Not String.IsNullOrEmpty(PropertyName) Then
            If Control.DataBindings.Count > 0 Then
                Dim oBinding As Binding = Control.DataBindings.Item(PropertyName)
                If oBinding IsNot Nothing AndAlso oBinding.BindingManagerBase IsNot Nothing Then
                    oBinding.BindingManagerBase.EndCurrentEdit()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a warning, focuses the control where
    ''' possible, and returns False. If an exception occurs, the message is shown and the function
    ''' ends without a Return, so it yields the default value False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
#Region "CFDVersion"
            If CFDVersionComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar la version de CFD que utilizará el programa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CFDVersionComboBoxEdit.Focus()
                Return False
            End If
#End Region
#Region "PSECFDI"
            ' The selected item is compared as text with the enum names. The provider and the
            ' fiscal regime are required only when that text is CFDI32 or CFDI33.
            If ((CFDVersionComboBoxEdit.SelectedItem = CLS_GeneralConfigInfo.eCFDVersion.CFDI32.ToString) OrElse (CFDVersionComboBoxEdit.SelectedItem = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)) AndAlso PSECFDIComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe seleccionar el proveedor de servicios de emision de CFDIs.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                PSECFDIComboBoxEdit.Focus()
                Return False
            End If

#End Region
#Region "RegimenFiscal"
            If ((CFDVersionComboBoxEdit.SelectedItem = CLS_GeneralConfigInfo.eCFDVersion.CFDI32.ToString) OrElse (CFDVersionComboBoxEdit.SelectedItem = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)) AndAlso RegimenFiscalTextEdit.Text.Trim = String.Empty Then
                MessageBox.Show("Debe teclear el régimen fiscal de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                RegimenFiscalTextEdit.Focus()
                Return False
            End If

#End Region

            ' Automatic CxC accounting is allowed only when the "eConfigGral" book exists.
            ' Recibonet skips this check.
            If Not IsRecibonet Then
                If CxCContabilizaAutomaticaCheckEdit.Checked Then
                    Dim oProjectBAL As New CLS_Book()
                    Dim oProjectInfo As CLS_BookInfo = oProjectBAL.GetBook("eConfigGral")
                    If oProjectInfo Is Nothing Then
                        MessageBox.Show("No se puede elegir CxC Contabilización Automática, dado que no está instalado CxC.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If

            'Cuenta de Pago Default
            If CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always Then
                ' Checked only while the layout item is always visible. A Nothing EditValue counts
                ' as empty, and Recibonet is exempt.
                If String.IsNullOrEmpty(CuentaPagoDefaultLookUpEdit.EditValue) AndAlso Not IsRecibonet Then
                    MessageBox.Show("Debe especificar la cuenta default de pago que se utilizará para recibir los pagos.")
                    CuentaPagoDefaultLookUpEdit.Focus()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
