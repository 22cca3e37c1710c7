' Loads the import interface settings and the general settings once, binds editor controls to
' their properties, and writes both back when the user saves. On first activation the form creates
' the two business-layer objects, loads their configurations and binds the controls. Saving then
' flushes the bindings with EndCurrentEdit, validates with FormIsValid, persists the interface
' settings, copies three of their values into the general settings and persists those too. The
' shared bEnableEvents flag keeps the handlers from running while another one is busy.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC680110
    ''' <summary>
    ''' Created in the Activated handler and reused by the save handler, so saving depends on
    ''' activation having reached these assignments.
    ''' </summary>
    Private InterfaseConfigBAL As CLS_InterfaseBetaConfigBAL
    Private GeneralConfigBAL As CLS_GeneralConfigBAL
    Private GeneralConfigInfo As CLS_GeneralConfigInfo

    Private Sub xFEC680110_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' bStart lets the loading run only on the first activation; later activations, such as
        ' returning from a message box, do nothing.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                ' Cleared so handlers that check the flag ignore events raised while the controls
                ' are filled and bound; the Finally block restores it.
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    InterfaseConfigBAL = New CLS_InterfaseBetaConfigBAL()
                    gInterfaseBetaConfig = InterfaseConfigBAL.LoadConfiguration()

                    GeneralConfigBAL = New CLS_GeneralConfigBAL()
                    GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

                    ' A Nothing result is replaced by a new default object so the bindings below
                    ' always have a target.
                    If (gInterfaseBetaConfig Is Nothing) Then
                        gInterfaseBetaConfig = New EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo()
                    End If

                    'Ordenar Procesamiento
                    For Each strName As String In System.Enum.GetNames(GetType(EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor))
                        ' The combo is filled with the enum names in the order GetNames returns
                        ' them, which is by value. The selected index is treated as the enum value
                        ' here and in EndCurrentEdit, which requires the values to run 0, 1, 2 and
                        ' so on.
                        OrdenarProcesadosPorComboBoxEdit.Properties.Items.Add(strName)
                    Next

                    ' Each binding writes control edits straight into the loaded object, so the
                    ' object already holds the user's changes when the save handler runs.
                    ImportPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ImportPath")
                    ProcessedPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ProcessedPath")
                    SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
                    EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
                    AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
                    CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
                    SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")

                    GenericPdfCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "GenericPDF")

                    ' The sort order is set by index rather than bound, so EndCurrentEdit copies
                    ' it back by hand.
                    OrdenarProcesadosPorComboBoxEdit.SelectedIndex = gInterfaseBetaConfig.OrdenarProcesadosPor

                    AttachResultFileCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AttachResultFile")

                Catch ex As Exception
                    ' If loading fails, saving is disabled so that partly loaded settings cannot
                    ' be written.
                    SaveBarLargeButtonItem.Enabled = False
                    MessageBox.Show(String.Format("xFEC680010_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Commits any value still pending in a control to its bound object before
                ' validation reads the controls and the objects are saved.
                EndCurrentEdit()

                If (FormIsValid()) Then
                    ' The interface settings are saved first. The processed path, sort order and
                    ' import path are then mirrored into the general settings. If the first save
                    ' throws, the general settings are not saved and the form stays open.
                    InterfaseConfigBAL.Save(gInterfaseBetaConfig)
                    GeneralConfigInfo.ImportedDirectory = gInterfaseBetaConfig.ProcessedPath
                    GeneralConfigInfo.ImportProcessSortBy = gInterfaseBetaConfig.OrdenarProcesadosPor
                    GeneralConfigInfo.ImportInputDirectory = gInterfaseBetaConfig.ImportPath
                    GeneralConfigBAL.Save(GeneralConfigInfo)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The form closes with OK only after both saves succeed. A failed validation
                    ' leaves it open with focus on the offending field.
                    DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles both path buttons; sender is whichever edit was clicked.
    ''' </summary>
    Private Sub ImportPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportPathButtonEdit.ButtonClick, ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Seleccionar el directorio de trabajo...")
                Dim strDirectory As String

                strDirectory = WinForms.Common.Classes.CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(strDirectory) Then
                    ' The Text property is set late-bound on sender. A cancelled or empty
                    ' selection leaves the current path unchanged. The bound setting receives the
                    ' value when the binding commits.
                    sender.Text = strDirectory
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Any error is shown and then swallowed, so the save handler continues to validation even if a
    ''' commit failed.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            ImportPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            ProcessedPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SendEmailResultsCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            EmailForResultsTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            CloseWhenFinishCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendResultsToSuppliersCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            GenericPdfCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            ' This reverses the index assignment made when loading, casting the selected index
            ' back to the enum.
            gInterfaseBetaConfig.OrdenarProcesadosPor = CType(OrdenarProcesadosPorComboBoxEdit.SelectedIndex, EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor)
            AttachResultFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order, and only the first failure is reported. For example, with both paths
    ''' empty, only the input-directory message appears.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If (String.IsNullOrEmpty(ImportPathButtonEdit.Text)) Then
                MessageBox.Show("Debe seleccionar el directorio de entrada para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ImportPathButtonEdit.Focus()
                Return False
            End If

            If (String.IsNullOrEmpty(ProcessedPathButtonEdit.Text)) Then
                MessageBox.Show("Debe seleccionar el directorio de salida para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ProcessedPathButtonEdit.Focus()
                Return False
            End If

            ' The address is checked only when sending results by e-mail is on.
            If (SendEmailResultsCheckEdit.Checked AndAlso Not CLS_Email.IsValidEmailAddress(EmailForResultsTextEdit.Text)) Then
                MessageBox.Show("Debe escribir un correo electrónico válido.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                EmailForResultsTextEdit.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            ' After an exception the function ends without a Return, so it yields the Boolean
            ' default False and nothing is saved.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

End Class
