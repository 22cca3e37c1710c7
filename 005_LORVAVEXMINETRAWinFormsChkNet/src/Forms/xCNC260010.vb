' Runs a two-step setup wizard: the first page restores databases through
' RestoreProjectDatabaseXtraUserControl1, and the second validates and creates a project through
' CreateProjectXtraUserControl1. Moving forward from either page calls its control, and the wizard
' advances only when that call returns True. Each time the create page becomes visible, it copies
' the server, credentials and database names from the restore control. bEnableEvents is cleared
' while a handler works and set again in its Finally, so events raised meanwhile skip their
' bodies.
Imports DevExpress.XtraWizard

Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects


Namespace Forms
Public Class xCNC260010

    Private m_LicenseServiceProxy As CLS_LicenseServiceProxy

    ''' <summary>
    ''' Setting this also hands the same proxy object to CreateProjectXtraUserControl1, so the form
    ''' and the control share one proxy.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return m_LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = value
            CreateProjectXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Private m_LicenseInfo As CLS_LicenseInfo

    ''' <summary>
    ''' Like LicenseServiceProxy, the setter passes the same license info object on to
    ''' CreateProjectXtraUserControl1.
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(value As CLS_LicenseInfo)
            m_LicenseInfo = value
            CreateProjectXtraUserControl1.LicenseInfo = value
        End Set
    End Property

#Region " Form Load Event "
    Private Sub xCNC260010_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' bStart is cleared at once, so this setup runs only on the first load.
        If bStart Then

            bStart = False
            Me.Cursor = Cursors.WaitCursor
            FormNameBarStaticItem.Caption = Me.Name

            If bEnableEvents Then

                bEnableEvents = False

                Try

                Finally

                    Me.SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True

                End Try

            End If

        End If

    End Sub
#End Region

#Region " RestoreMinetraDatabasesWizardPage "

    Private Sub DatabaseRestoreWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles DatabaseRestoreWizardPage.PageValidating

        ' Only forward moves run the restore; going Back leaves validation untouched and the page
        ' is left freely.
        If e.Direction = Direction.Forward Then

            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Me.SetProgramMessage("Restaurando bases de datos...")
                    ' Navigation is locked while the restore runs so the user cannot leave
                    ' mid-restore; the Finally unlocks it whether the restore succeeds, returns
                    ' False or throws.
                    DatabaseRestoreWizardPage.AllowNext = False
                    DatabaseRestoreWizardPage.AllowBack = False
                    DatabaseRestoreWizardPage.AllowCancel = False

                    If RestoreProjectDatabaseXtraUserControl1.RestoreProjectDatabases() Then
                        e.Valid = True
                        MessageBox.Show("Bases de datos restauradas correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        e.Valid = False
                    End If

                Catch ex As Exception
                    ' The message is prefixed with the handler name and shown as the page's error
                    ' text, and Valid = False keeps the wizard on this page.
                    e.ErrorText = "DatabaseRestoreWizardPage_PageValidating: " & ex.Message
                    e.Valid = False
                Finally
                    DatabaseRestoreWizardPage.AllowNext = True
                    DatabaseRestoreWizardPage.AllowBack = True
                    DatabaseRestoreWizardPage.AllowCancel = True
                    Me.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try

            End If

        End If

    End Sub
#End Region

#Region " CreateProjectWizardPage "

    Private Sub CreateProjectWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles CreateProjectWizardPage.PageValidating

        If e.Direction = Direction.Forward Then

            If bEnableEvents Then

                bEnableEvents = False

                Try

                    Me.SetProgramMessage("Validando datos del proyecto...")
                    CreateProjectWizardPage.AllowNext = False
                    CreateProjectWizardPage.AllowBack = False
                    CreateProjectWizardPage.AllowCancel = False

                    ' Two stages: the configuration is checked first, and on failure Valid is
                    ' False with no ErrorText set here, so any message comes from the control;
                    ' CreateProject runs only after validation passes.
                    If CreateProjectXtraUserControl1.ValidateActualConfiguration() Then

                        Me.SetProgramMessage("Creando el proyecto...")

                        If CreateProjectXtraUserControl1.CreateProject() Then
                            MessageBox.Show("Bases de datos creadas correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Valid = True
                        Else
                            ' A False from CreateProject, as opposed to an exception, gets this
                            ' fixed error text.
                            e.ErrorText = "El proyecto no se creó."
                            e.Valid = False

                        End If

                    Else
                        e.Valid = False
                    End If

                Catch ex As Exception
                    e.ErrorText = ex.Message
                    e.Valid = False

                Finally
                    CreateProjectWizardPage.AllowNext = True
                    CreateProjectWizardPage.AllowBack = True
                    CreateProjectWizardPage.AllowCancel = True
                    Me.SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True

                End Try

            End If

        End If

    End Sub

    Private Sub CreateProjectWizardPage_VisibleChanged(sender As Object, e As EventArgs) Handles CreateProjectWizardPage.VisibleChanged

        ' The handler fires on any visibility change but copies only while the control is visible,
        ' so any edits made here to these fields are replaced by the restore page's values each
        ' time the page reappears.
        If CreateProjectXtraUserControl1.Visible Then

            CreateProjectXtraUserControl1.Show()

            CreateProjectXtraUserControl1.ServerTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.ServerTextEdit.Text
            CreateProjectXtraUserControl1.UserNameTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.UserNameTextEdit.Text
            CreateProjectXtraUserControl1.PasswordTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.PasswordTextEdit.Text
            ' The names differ between the two controls: each ...DatabaseNameTextEdit on the
            ' restore side feeds the matching ...DatabaseTextEdit here.
            CreateProjectXtraUserControl1.PassDatabaseTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.PassDatabaseNameTextEdit.Text
            CreateProjectXtraUserControl1.EstuderDatabaseTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.EstuderDatabaseNameTextEdit.Text
            CreateProjectXtraUserControl1.eBookDatabaseTextEdit.Text = RestoreProjectDatabaseXtraUserControl1.eBookDatabaseNameTextEdit.Text

            ' CreateDatabases is reset to False on every showing, after the fields are copied.
            CreateProjectXtraUserControl1.CreateDatabases = False

        End If


    End Sub

#End Region

End Class
End Namespace
