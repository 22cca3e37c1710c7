' A wizard form that creates a project in steps: the project name and code, the database
' connection, the administrator user and the satellite installation. The form's own name and code
' fields are copied into CreateProjectXtraUserControl1, which validates them, suggests database
' names and later creates the databases. Its resulting ProjectInfo is passed to
' InstallSatellitesXtraUserControl1. The user page then saves the client configuration, including
' proxy settings taken from LicenseServiceProxy. Each handler clears the shared bEnableEvents flag
' on entry and restores it in Finally, so a handler runs only while no other guarded handler is
' running.
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Forms
Public Class xCNC230010

#Region "Properties"
    ''' <summary>
    ''' Has no backing field and is stored in the create-project control. It must be set before the
    ''' project-name page validates forward, because SerialKey is read there; a Nothing value
    ''' throws, and the page shows that error instead of advancing.
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo
        Get
            Return CreateProjectXtraUserControl1.LicenseInfo
        End Get
        Set(value As CLS_LicenseInfo)
            CreateProjectXtraUserControl1.LicenseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides the base member of the same name. The setter pushes one proxy into both child
    ''' controls, while the getter reads it back only from the create-project control.
    ''' </summary>
    Public Shadows Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return CreateProjectXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            CreateProjectXtraUserControl1.LicenseServiceProxy = value
            InstallSatellitesXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

#End Region

    Private Sub xCNC230010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes the setup below run on the first Load only.
        If bStart Then
            bStart = False
            Me.Cursor = Cursors.WaitCursor
            FormNameBarStaticItem.Caption = Name

            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Ejecutando la verificacion de tablas...")
                    ' In Visual Basic "\n" is a literal backslash followed by n, not an escape.
                    ' Any such pair in the designer text is turned into a real line break here.
                    WelcomeWizardPage.IntroductionText = WelcomeWizardPage.IntroductionText.Replace("\n", vbCrLf)
                    CompletionWizardPage.FinishText = CompletionWizardPage.FinishText.Replace("\n", vbCrLf)

                Catch ex As Exception
                    ' A failure is only shown; the form stays open with the texts as they were.
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub ProjectNameWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ProjectNameWizardPage.PageCommit
        ' PageCommit runs after forward validation has succeeded, so these flags are set only once
        ' the name and code are accepted.
        CreateProjectXtraUserControl1.ShowProjectInfo = False
        CreateProjectXtraUserControl1.CreateDatabases = True
    End Sub

    Private Sub ProjectNameWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles ProjectNameWizardPage.PageValidating

        ' Only forward moves are validated; going back skips all checks.
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Validando los datos del proyecto...")
                    ' The child control validates its own text edits, so the values typed on this
                    ' page must be copied in first.
                    CreateProjectXtraUserControl1.ProjectNameTextEdit.Text = ProjectNameTextEdit.Text
                    CreateProjectXtraUserControl1.ProjectCodeTextEdit.Text = ProjectCodeTextEdit.Text

                    CreateProjectXtraUserControl1.ValidateProjectNameAndCode()
                    CreateProjectXtraUserControl1.SuggestDatabaseNames(LicenseInfo.SerialKey)
                    CreateProjectXtraUserControl1.ReadOnly = False

                    ' Valid is set only if every call above returned without throwing; any
                    ' exception becomes the page's error text and keeps the wizard on this page.
                    e.Valid = True

                Catch ex As Exception
                    e.ErrorText = ex.Message
                    e.Valid = False
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub DemoDataSimpleButton_Click(sender As Object, e As EventArgs) Handles DemoDataSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' Only a Yes answer fetches the default demo connection data; No leaves the fields
                ' untouched.
                If MessageBox.Show(String.Format("Se le proporcionarán los datos del servidor para base de datos demo de minetra. IMPORTANTE: Solo utilice estos datos para instalar proyectos demos, se recomienda que proyectos importantes se hospeden en servidores con este servicio como Zalrevik. {0}{0}¿Confirma que desea utilizar los datos de conexión al servidor Minetra?", vbCrLf), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SetProgramMessage("Obteniendo los datos demo...")
                    CreateProjectXtraUserControl1.GetNewProjectDefaultDatabase()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub WhatIsThisSimpleButton_Click(sender As Object, e As EventArgs) Handles WhatIsThisSimpleButton.Click
        MessageBox.Show("Los datos de conexión a la base de datos es información relevante que se utiliza para crear las bases de datos donde se guardará la información que vaya generando en el proyecto. Minetra requiere conectarse a un servidor de SQL Server 2005 o superior y puede ser la version express. Los datos que aqui se piden son los datos del servidor y nombres de bases de datos que desea utilizar para su proyecto. Si aun no cuenta con SQL Server puede descargar la version express de la pagina de minetra, si desea crear un proyecto DEMO puede utilizar el servidor de base de datos demo haciendo click en el botón SERVIDOR MINETRA. Si su proyecto es importante y desea un servicio más completo, puede pedir informes sobre nuestros servicios de ZALREVIK.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub DBConnectionWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles DBConnectionWizardPage.PageValidating

        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Validando datos del proyecto...")
                    ' Navigation and cancel are locked while the databases are created, so the
                    ' user cannot leave mid-creation. Finally unlocks them again whether creation
                    ' succeeded, failed or threw.
                    DBConnectionWizardPage.AllowNext = False
                    DBConnectionWizardPage.AllowBack = False
                    DBConnectionWizardPage.AllowCancel = False

                    If CreateProjectXtraUserControl1.ValidateActualConfiguration() Then
                        SetProgramMessage("Creando el proyecto...")

                        If CreateProjectXtraUserControl1.CreateProject() Then
                            MessageBox.Show("Bases de datos creadas correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' The satellites control receives the new project before its data is
                            ' loaded below.
                            InstallSatellitesXtraUserControl1.Project = CreateProjectXtraUserControl1.ProjectInfo

                            ' LoadData runs only when the products table update reports success,
                            ' whereas SaveCurrentDLLs runs in either case.
                            If CLS_ProductsProcess.UpdateTableProducts(CreateProjectXtraUserControl1.ProjectInfo) Then
                                InstallSatellitesXtraUserControl1.LoadData()
                            End If

                            CLS_ProductsDLL.SaveCurrentDLLs()

                            e.Valid = True
                        Else
                            e.ErrorText = "El proyecto no se creó."
                            e.Valid = False
                        End If
                    Else
                        ' No ErrorText is set on this path, so the page stays blocked with
                        ' whatever the validation itself reported.
                        e.Valid = False
                    End If

                Catch ex As Exception
                    e.ErrorText = ex.Message
                    e.Valid = False
                Finally
                    DBConnectionWizardPage.AllowNext = True
                    DBConnectionWizardPage.AllowBack = True
                    DBConnectionWizardPage.AllowCancel = True

                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub CompletionWizardPage_PageCommit(sender As Object, e As EventArgs) Handles CompletionWizardPage.PageCommit
        ' Reports success to the caller; the cancel handler closes without setting it.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub CreateProjectWizardControl_CancelClick(sender As Object, e As ComponentModel.CancelEventArgs) Handles CreateProjectWizardControl.CancelClick
        Close()
    End Sub

    Private Sub PredefinedUserWizardPage_PageCommit(sender As Object, e As EventArgs) Handles PredefinedUserWizardPage.PageCommit
        ' Loads the satellite data and the current assemblies and serial keys once the user page
        ' is committed.
        InstallSatellitesXtraUserControl1.LoadData()
        InstallSatellitesXtraUserControl1.GetActualAssemblies()
        InstallSatellitesXtraUserControl1.GetActualSerialKeys()
    End Sub

    Private Sub PredefinedUserWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles PredefinedUserWizardPage.PageValidating
        ' Unlike the other validators, this one runs in both directions. Only a forward move with
        ' an invalid user control is blocked; moving back with invalid data still passes.
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Leyendo los datos de conexion...")

                ' A new configuration object replaces the shared global before it is read, so each
                ' validation starts from freshly read settings.
                PROCNASA.[GLOBAL].CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("LORVAVEX")
                PROCNASA.[GLOBAL].CONFIG.Read()

                SetProgramMessage("Validando datos del usuario...")

                If BasicCreateAdminUserUserControl1.ControlConfigurationIsValid Then
                    SetProgramMessage("Creando el usuario...")
                    BasicCreateAdminUserUserControl1.CreateUser()
                ElseIf e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                    e.Valid = False
                End If

                SetProgramMessage("Se guarda la configuración general...")
                ' The client configuration is read and saved whether or not a user was created
                ' above. Nothing is saved when GetConfig returns Nothing.
                Dim estConfBL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                Dim estConfEO As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = estConfBL.GetConfig

                If estConfEO IsNot Nothing Then
                    estConfEO.ClientName = ProjectNameTextEdit.Text

                    If LicenseServiceProxy IsNot Nothing Then
                        If LicenseServiceProxy.Proxy IsNot Nothing Then
                            ' Proxy values are copied only when the proxy address has a non-empty
                            ' host. Otherwise the previously stored proxy fields are kept.
                            If Not String.IsNullOrEmpty(LicenseServiceProxy.Proxy.Address.Host) Then
                                estConfEO.ProxyServer = LicenseServiceProxy.Proxy.Address.Host
                                estConfEO.ProxyPort = LicenseServiceProxy.Proxy.Address.Port
                                ' CType throws if Credentials holds another credential type, and
                                ' the Catch turns that into a page error. A Nothing credential
                                ' just skips the domain, login and password.
                                Dim proxyCredential As NetworkCredential = CType(LicenseServiceProxy.Proxy.Credentials, NetworkCredential)
                                If proxyCredential IsNot Nothing Then
                                    estConfEO.ProxyDomain = proxyCredential.Domain
                                    estConfEO.ProxyLogin = proxyCredential.UserName
                                    estConfEO.ProxyPass = proxyCredential.Password
                                End If
                            End If
                        End If
                    End If

                    estConfBL.Save(estConfEO)
                End If

            Catch ex As Exception
                e.ErrorText = ex.Message
                e.Valid = False
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            ' Index 0 of the server radio group offers the download; any other choice only shows a
            ' message.
            If CreateProjectXtraUserControl1.ServerRadioGroup.SelectedIndex = 0 Then
                'descargar sql express
                Dim servidor As String = CreateProjectXtraUserControl1.DownLoadSqlExpress
                ' A blank or whitespace-only result, for example from an abandoned download,
                ' leaves the server field unchanged.
                If Not String.IsNullOrWhiteSpace(servidor) Then
                    CreateProjectXtraUserControl1.ServerTextEdit.Text = servidor
                End If
            Else
                MessageBox.Show("En esta opcion no es necesario que cuente con un servidor propio, ya que toda su informacion será almacenada en nuestros servidores.")
            End If
        Catch ex As Exception
            ' Failures are shown as information and never propagate out of the click.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CreateProjectXtraUserControl1_ActionComplited(Sender As Object, e As EventArgs) Handles CreateProjectXtraUserControl1.ActionComplited
        ' Advancing is driven by the child control: when it raises this event, the wizard moves to
        ' the next page without a Next click.
        CreateProjectWizardControl.SetNextPage()
    End Sub

    Private Sub PredefinedUserWizardPage_VisibleChanged(sender As Object, e As EventArgs) Handles PredefinedUserWizardPage.VisibleChanged
        ' Gives focus to the initials field each time the user page's visibility changes.
        BasicCreateAdminUserUserControl1.InitialsTextEdit.Focus()
    End Sub

    Private Sub ProjectNameWizardPage_VisibleChanged(sender As Object, e As EventArgs) Handles ProjectNameWizardPage.VisibleChanged
        ' Gives focus to the child control's project name field, not to this page's
        ' ProjectNameTextEdit.
        CreateProjectXtraUserControl1.ProjectNameTextEdit.Focus()
    End Sub
End Class
End Namespace
