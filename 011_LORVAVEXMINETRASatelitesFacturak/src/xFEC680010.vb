' Edits a saved import configuration through a settings form. On first activation the form loads
' the configuration object through the business layer into the shared gInterfaseBetaConfig and
' binds seven editors to its properties. The path buttons fill their editor from a directory
' picker. Saving pushes pending editor values into the object, checks that both paths are set,
' stores the object and closes the form with OK. The bEnableEvents flag stops the handlers from
' re-entering each other while one is running.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Public Class xFEC680010
    Inherits WinForms.MinetraGeneralXtraForm
    ''' <summary>
    ''' Created when the form is first activated and reused by Save, so the same instance loads and
    ''' stores the configuration.
    ''' </summary>
    Private InterfaseConfigBAL As BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL

#Region "Form Events"
    Private Sub xFEC680010_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        'Show wait cursors
        If Me.bStart Then
            Me.bStart = False
            ' Clears the flag so control events raised during setup don't run their handlers.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                Me.StatusMinetraXtraStatusBar.FormName = Me.Name

                Try
                    InterfaseConfigBAL = New BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL
                    gInterfaseBetaConfig = InterfaseConfigBAL.LoadConfiguration()

                    ' Falls back to an empty configuration when none is stored, so the bindings
                    ' below always have an object to attach to.
                    If gInterfaseBetaConfig Is Nothing Then
                        gInterfaseBetaConfig = New EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo
                    End If

                    'Binding controls
                    ImportPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ImportPath")
                    ProcessedPathButtonEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "ProcessedPath")
                    SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
                    EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
                    AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
                    CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
                    SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")

                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC680010_Activated: {0}", ex.Message))
                    ' Disables saving after a failed load, since the object and the business layer
                    ' may not be in a usable state.
                    SaveBarLargeButtonItem.Enabled = False
                Finally
                    Me.SetProgramMessage("")
                    ' Runs on success and on failure, so the flag and cursor are always restored.
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
#End Region

#Region "Bar Events"
    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        'Close current form
        Me.Close()
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor
            Try
                ' Commits values still held in the editors to the bound object, for example a path
                ' typed in but not yet left, so validation and Save see what is on screen.
                Me.EndCurrentEdit()
                If Me.FormIsValid() Then
                    ' Stores the same object the editors are bound to, so every bound property is
                    ' saved.
                    Me.InterfaseConfigBAL.Save(gInterfaseBetaConfig)

                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Tells a caller that opened this form as a dialog that the save succeeded.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Form Controls Events"
    ''' <summary>
    ''' Shared by both path editors; sender is whichever editor's button was clicked.
    ''' </summary>
    Private Sub ImportedDirectoryButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) _
    Handles ImportPathButtonEdit.ButtonClick, ProcessedPathButtonEdit.ButtonClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Seleccionar el directorio de trabajo...")
                Dim DirectoryName As String = CLS_Directory.SelectPath()

                ' An empty result means no folder was chosen, so the existing path is kept.
                If Not String.IsNullOrEmpty(DirectoryName) Then
                    ' Setting the editor's text lets the binding carry the new path into the
                    ' configuration.
                    sender.Text = DirectoryName
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Supporting Form Functions"
    ''' <summary>
    ''' An error on any binding skips the bindings listed after it.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            Me.ImportPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.ProcessedPathButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.SendEmailResultsCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.EmailForResultsTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.AutoStartCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.CloseWhenFinishCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendResultsToSuppliersCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks the input path first and then the output path, stopping at the first empty one and
    ''' focusing it; the error path assigns no return value, so the function returns False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(ImportPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de entrada para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ImportPathButtonEdit.Focus()
                Return False
            End If

            If String.IsNullOrEmpty(ProcessedPathButtonEdit.Text) Then
                MessageBox.Show("Debe seleccionar el directorio de salida para la interfase.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ProcessedPathButtonEdit.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
