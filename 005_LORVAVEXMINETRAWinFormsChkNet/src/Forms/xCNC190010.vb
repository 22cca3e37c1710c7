' A dialog that hosts a project-creation user control and forwards everything to it: license and
' project data, the read-only and create-databases flags, and the license service proxy. Set
' LicenseInfo and ProjectInfo before the form loads, because Load copies them into the control
' only once. After that, three buttons call the control to validate an existing project, validate
' the current configuration, or create the project. Each handler checks bEnableEvents, clears it
' while it works and sets it back in Finally, so events raised during the work are ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Forms
Public Class xCNC190010
    Public Property LicenseInfo() As CLS_LicenseInfo
    Public Property ProjectInfo() As CLS_ProjectInfo

    Private m_ReadOnly As Boolean

    ''' <summary>
    ''' Switches between two layouts: True shows only the validate-existing button and hides
    ''' validate-configuration and create-project; False does the reverse.
    ''' </summary>
    Public Property [ReadOnly] As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
            CreateProjectXtraUserControl1.ReadOnly = value
            ValidateExistingButtonLayoutControlItem.Visibility = IIf(value = False, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
            ValidateConfigurationLayoutControlItem.Visibility = IIf(value = True, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
            CreateProjectLayoutControlItem.Visibility = IIf(value = True, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
        End Set
    End Property


    ''' <summary>
    ''' Kept so the getter can answer without reading back from the control.
    ''' </summary>
    Private m_CreateDatabases As Boolean


    Public Property CreateDatabases As Boolean
        Get
            Return m_CreateDatabases
        End Get
        Set(ByVal value As Boolean)
            m_CreateDatabases = value
            CreateProjectXtraUserControl1.CreateDatabases = value
        End Set
    End Property


    ''' <summary>
    ''' Has no backing field, so the proxy lives only in the user control and getting it returns
    ''' whatever the control holds.
    ''' </summary>
    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return CreateProjectXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            CreateProjectXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xCNC190010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is cleared before anything else, so the copying and binding below runs on the
        ' first Load only and not on later Load events.
        If (bStart = True) Then
            bStart = False
            If (bEnableEvents = True) Then
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                UserNameBarStaticItem.Caption = ""
                Try
                    ' The license is passed only when one was supplied; otherwise the control
                    ' keeps whatever license it already has.
                    If (LicenseInfo Is Nothing = False) Then
                        CreateProjectXtraUserControl1.LicenseInfo = LicenseInfo
                    End If
                    ' A supplied project is shown by binding its data. With no project, the server
                    ' fields are cleared so a new project can be entered.
                    If (ProjectInfo Is Nothing = False) Then
                        CreateProjectXtraUserControl1.ProjectInfo = ProjectInfo
                        CreateProjectXtraUserControl1.BindControls()
                    Else
                        CreateProjectXtraUserControl1.ClearServerInfo()
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("xCNC190010_Load: {0}", ex.Message))
                Finally
                    ' Runs even after an error, so the status text, event flag and cursor are
                    ' always restored.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ValidateSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidateSimpleButton.Click
        If (bEnableEvents = True) Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                SetProgramMessage("Validando proyecto existente...")
                ' The ProjectInfo given to the form is passed on as it is. A False result shows
                ' nothing, and only an exception reports the server's message.
                If (CreateProjectXtraUserControl1.ValidateExistingProject(ProjectInfo) = True) Then
                    MessageBox.Show("Conexion OK", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("Existe un problema por lo cual no es posible realizar la conexion. El servidor regresa el siguiente mensaje: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ValidateConfigurationSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidateConfigurationSimpleButton.Click
        If (bEnableEvents = True) Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' As with the existing-project check, only True gives a confirmation and False is
                ' silent here.
                If (CreateProjectXtraUserControl1.ValidateActualConfiguration() = True) Then
                    MessageBox.Show("Configuracion OK", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateConfigurationSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CreateProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles CreateProjectSimpleButton.Click
        If (bEnableEvents = True) Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try

                ' The form closes with DialogResult.OK only when creation returns True; on False
                ' or an exception it stays open so the user can try again.
                If (CreateProjectXtraUserControl1.CreateProject()) Then
                    MessageBox.Show("Bases de datos creadas correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    MyBase.DialogResult = DialogResult.OK
                    Me.Close()
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("CreateProjectSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads LicenseInfo.SerialKey, so LicenseInfo must already be set or this throws. It returns
    ''' True whatever the control does.
    ''' </summary>
    Function SuggestDatabaseNames() As Boolean
        Me.CreateProjectXtraUserControl1.SuggestDatabaseNames(Me.LicenseInfo.SerialKey)
        Return True
    End Function

    ''' <summary>
    ''' Passes the control's result straight through.
    ''' </summary>
    Function GetNewProjectDefaultDatabase() As Boolean
        Return Me.CreateProjectXtraUserControl1.GetNewProjectDefaultDatabase()
    End Function
End Class
End Namespace
