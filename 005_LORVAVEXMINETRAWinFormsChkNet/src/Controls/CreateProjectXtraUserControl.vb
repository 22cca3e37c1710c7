' Hosts the settings for a new project or a project copy: project name and code, database server
' credentials, and the names of the three databases the project uses. ServerRadioGroup picks where
' the credentials come from: the license service proxy, ZalrevikService, or the local SQL Express
' defaults. ValidateActualConfiguration must pass before GetProjectConfigurationObject copies the
' fields into ProjectInfo, which CreateProject and CopyProject hand to the business layer behind a
' progress form. LicenseInfo and LicenseServiceProxy must be set by the host before validation or
' creation. When no local server is found, DownLoadSqlExpress can also download and install SQL
' Server Express.
Imports LORVAVEX.EVRERA.BusinessLayer
Imports DevExpress.XtraLayout.Utils
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Net
Imports System.IO
Imports System.Data
Imports System.Diagnostics
Imports Microsoft.SqlServer.Management.Smo
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Namespace Controls
Public Class CreateProjectXtraUserControl

#Region " Variables "

    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Created in the Load handler and not before, so members that use it must run after the
    ''' control has loaded.
    ''' </summary>
    Private LicenseBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_License
    ''' <summary>
    ''' Only ValidateExistingProject uses this field. CreateProject and CopyProject declare a local
    ''' with the same name, which hides it because Visual Basic names are case-insensitive.
    ''' </summary>
    Private ProjectBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
    ''' <summary>
    ''' Set by AskZalrevikSerialKey and read by CreateProject. An empty value means no satellite
    ''' serial key gets registered.
    ''' </summary>
    Private ZalrevikSerialKey As String = ""

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Raised only by DownloadSql, after the user agreed to install SQL Server and the installer
    ''' process has exited.
    ''' </summary>
    Event ActionComplited(ByVal Sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The setter enables or disables all three creation check boxes together. The getter reads
    ''' only the password-database box, so it reflects the others only while they are kept in step.
    ''' </summary>
    Public Property AllowSelectDatabaseCreation As Boolean
        Get
            Return CreatePassDatabaseCheckEdit.Enabled
        End Get
        Set(ByVal value As Boolean)
            CreatePassDatabaseCheckEdit.Enabled = value
            CreateEstuderDatabaseCheckEdit.Enabled = value
            CreateeBookDatabaseCheckEdit.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Like AllowSelectDatabaseCreation, the setter checks or unchecks all three boxes, but the
    ''' getter reports only the password-database box.
    ''' </summary>
    Public Property CreateDatabases As Boolean
        Get
            Return Me.CreatePassDatabaseCheckEdit.Checked
        End Get
        Set(ByVal value As Boolean)
            CreatePassDatabaseCheckEdit.Checked = value
            CreateEstuderDatabaseCheckEdit.Checked = value
            CreateeBookDatabaseCheckEdit.Checked = value
        End Set
    End Property

    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    Public Property ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    ''' <summary>
    ''' The getter reflects only the project name editor. SetAsReadOnly changes the text editors and
    ''' the creation check boxes, but not WindowsAuthCheckEdit or ServerRadioGroup.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me.ProjectNameTextEdit.Properties.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            SetAsReadOnly(value)
        End Set
    End Property

    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

    ''' <summary>
    ''' The setter switches the layout group between Always and Never. Never removes the group from
    ''' the layout entirely instead of just hiding it.
    ''' </summary>
    Public Property ShowProjectInfo As Boolean
        Get
            Return ProjectInfoLayoutControlGroup.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ProjectInfoLayoutControlGroup.Visibility = LayoutVisibility.Always
            Else
                ProjectInfoLayoutControlGroup.Visibility = LayoutVisibility.Never
            End If
        End Set
    End Property

#End Region

#Region " Load "

    Private Sub CreateProjectXtraUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LicenseBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_License()
        ProjectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()

        ' Fields are bound from ProjectInfo only when a license with a non-empty serial key is
        ' present. Without one, the form starts empty apart from the connection defaults.
        If LicenseInfo IsNot Nothing Then
            If Not String.IsNullOrEmpty(LicenseInfo.SerialKey) Then
                BindControls()
            End If
        End If
        ' This runs after BindControls, so the server, user and password that were just bound are
        ' replaced by the local SQL Express defaults.
        GetSQLExpressConnectionInfo()

        ' When the project fields are hidden (ShowProjectInfo False), focus goes to the password
        ' box instead.
        If ProjectNameTextEdit.Visible Then
            ProjectNameTextEdit.Focus()
        Else
            PasswordTextEdit.Focus()
        End If

    End Sub

#End Region

#Region " Server Radio Group "

    Private Sub ServerRadioGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerRadioGroup.SelectedIndexChanged

        ' Index 1 loads credentials from the license service and index 2 from ZalrevikService. Any
        ' other index, including 0, restores the editable local defaults.
        Select Case Me.ServerRadioGroup.SelectedIndex
            Case 1

                'Servidor Minetra
                Dim Result As DialogResult = MessageBox.Show(String.Format("Se le proporcionarán los datos del servidor para base de datos demo de minetra. IMPORTANTE: Solo utilice estos datos para instalar proyectos demos, se recomienda que proyectos importantes se hospeden en servidores con este servicio como Zalrevik. {0}{0}¿Confirma que desea utilizar los datos de conexión al servidor Minetra?", ControlChars.NewLine), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                ' If the user answers No, the credential fields and their visibility stay exactly
                ' as they were before the selection changed.
                If Result = DialogResult.Yes Then
                    GetNewProjectDefaultDatabase()
                    HideConnectionControls()
                End If
            Case 2
                'Servidor Zalrevik
                ClearServerInfo()
                ' This order matters: the server field must be filled here before
                ' AskZalrevikSerialKey, which decides whether to prompt by comparing that field
                ' against two fixed host values. Exceptions from the service call are not caught
                ' in this handler.
                GetZalrevikConnectionInfo()
                HideConnectionControls()
                AskZalrevikSerialKey()

            Case Else
                'Servidor Propio
                'Muestra los controles de conexion
                ShowConnectionControls()
                ClearServerInfo()
                GetSQLExpressConnectionInfo()
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Builds three database names from the first four characters of the serial key plus a
    ''' four-digit random code. For example, with serial "ABCD-1234" and random digits 0,4,7,2, the
    ''' names are dbPABCD0472, dbSABCD0472 and dbEABCD0472. A serial shorter than four characters
    ''' makes Substring throw, and the error is shown in a message box.
    ''' </summary>
    Public Sub SuggestDatabaseNames(ByVal LicenseSerialKey As String)
        Try
            Dim ServerCode As String = ""
            Dim SerialKeyArray As Char()
            Dim SerialKeyValue As Integer
            SerialKeyArray = LicenseSerialKey
            For index = 0 To LicenseSerialKey.Length - 1
                ' Sums the character codes of the whole key. The result does not feed into the
                ' names built below.
                SerialKeyValue = SerialKeyValue + Asc(SerialKeyArray(index))
            Next

            ' Seeded from the current millisecond (0–999), so two calls within the same
            ' millisecond produce the same four-digit code.
            Dim RandomNumber As New Random(Now.Millisecond)
            ' Each pass appends one digit from 0 to 9, giving a four-character code that may start
            ' with zeros.
            For index As Integer = 1 To 4
                ServerCode = ServerCode & RandomNumber.Next(0, 10)
            Next
            SerialKeyArray = LicenseSerialKey.ToCharArray(0, 4)
            Dim ProjectKey As String = LicenseSerialKey.Substring(0, 4)
            PassDatabaseTextEdit.Text = String.Format("dbP{0}{1}", ProjectKey, ServerCode)
            EstuderDatabaseTextEdit.Text = String.Format("dbS{0}{1}", ProjectKey, ServerCode)
            eBookDatabaseTextEdit.Text = String.Format("dbE{0}{1}", ProjectKey, ServerCode)
        Catch ex As Exception
            MessageBox.Show(String.Format("SuggestDatabaseNames: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the service call completes, even if it returned Nothing and the fields
    ''' were left as they were. Any exception is swallowed and the method returns False.
    ''' </summary>
    Public Function GetNewProjectDefaultDatabase() As Boolean
        Dim Result As Boolean

        Try

            ' Requires LicenseServiceProxy to be set. A Nothing proxy raises an exception, which
            ' the empty Catch turns into a False result.
            Dim ConnectionInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = LicenseServiceProxy.GetMinetraConnectionInfo()

            If ConnectionInfo IsNot Nothing Then
                ServerTextEdit.Text = ConnectionInfo.Server
                UserNameTextEdit.Text = ConnectionInfo.UserName
                PasswordTextEdit.Text = ConnectionInfo.Password
            End If

            Result = True
        Catch ex As Exception

        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Each of the three credential values comes from the service encrypted and is passed through
    ''' CLS_Encryption.Decrypt before display. The Using block disposes the client even when a call
    ''' throws, and the exception then reaches the caller.
    ''' </summary>
    Public Function GetZalrevikConnectionInfo() As Boolean
        Using serviceProxy = New ZalrevikService.ServiceClient

            Dim serverConnectionInfo = serviceProxy.GetZalrevikConnectionInfo()

            ServerTextEdit.Text = CLS_Encryption.Decrypt(serverConnectionInfo.Server)
            UserNameTextEdit.Text = CLS_Encryption.Decrypt(serverConnectionInfo.Login)
            PasswordTextEdit.Text = CLS_Encryption.Decrypt(serverConnectionInfo.Password)
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Points at the local named instance SQLEXPRESS with the sa login. That instance name matches
    ''' the /INSTANCENAME that GetArguments passes to the installer.
    ''' </summary>
    Public Function GetSQLExpressConnectionInfo() As Boolean

        ServerTextEdit.Text = ".\SQLEXPRESS"
        UserNameTextEdit.Text = "sa"
        PasswordTextEdit.Text = "<sa-password>"

        Return True
    End Function

    ''' <summary>
    ''' Only hides the layout rows. The values stay in the editors and are still validated and saved
    ''' into ProjectInfo.
    ''' </summary>
    Public Function HideConnectionControls() As Boolean

        ServerLayoutControlItem.Visibility = LayoutVisibility.Never
        UserNameLayoutControlItem.Visibility = LayoutVisibility.Never
        PasswordLayoutControlItem.Visibility = LayoutVisibility.Never
        EmptySpaceItem1.Visibility = LayoutVisibility.Never

        Return True
    End Function

    Public Function ShowConnectionControls() As Boolean

        ServerLayoutControlItem.Visibility = LayoutVisibility.Always
        UserNameLayoutControlItem.Visibility = LayoutVisibility.Always
        PasswordLayoutControlItem.Visibility = LayoutVisibility.Always
        EmptySpaceItem1.Visibility = LayoutVisibility.Always

        Return True
    End Function

    ''' <summary>
    ''' Clearing first means that if loading the next source throws, the fields stay empty instead
    ''' of keeping the previous server's credentials.
    ''' </summary>
    Public Function ClearServerInfo() As Boolean
        ServerTextEdit.Text = String.Empty
        UserNameTextEdit.Text = String.Empty
        PasswordTextEdit.Text = String.Empty
        Return True
    End Function

    ''' <summary>
    ''' Either throws an exception whose Spanish message describes the first problem found, or
    ''' returns True. Name and code uniqueness is checked first, then license presence, server and
    ''' credentials, then each of the three databases on the server.
    ''' </summary>
    Public Function ValidateActualConfiguration() As Boolean
        Dim Result As Boolean

        If ValidateProjectNameAndCode() Then
            'Ingresó la licencia ? 
            If LicenseInfo Is Nothing Then
                Throw New Exception("No especifico la informacion de licenciamiento.")
            End If
            If String.IsNullOrEmpty(LicenseInfo.SerialKey) Then
                Throw New Exception("No ha especificado la licencia.")
            End If
            If Me.ServerTextEdit.Text.Trim() = "" Then
                Throw New Exception("No ha especificado el nombre del servidor o ip donde se instalará la base de datos.")
            End If


            ' With Windows authentication the credential fields are disabled and cleared, so they
            ' are only required for SQL authentication.
            If Not Me.WindowsAuthCheckEdit.Checked Then
                If Me.UserNameTextEdit.Text.Trim() = "" Then
                    Throw New Exception("No ha especificado el usuario con el cual se conectará al servidor de base de datos.")
                End If
                If Me.PasswordTextEdit.Text.Trim() = "" Then
                    Throw New Exception("No ha especificado la contraseña con la cual se conectará al servidor de base de datos.")
                End If
            End If

            'Database PASSWORD
            If Me.PassDatabaseTextEdit.Text.Trim() = "" Then
                Throw New Exception("No ha especificado el nombre de la base de datos para el módulo de passwords.")
            End If

            'Database Estuder
            If Me.EstuderDatabaseTextEdit.Text.Trim() = "" Then
                Throw New Exception("No ha especificado el nombre de la base de datos para el módulo de estuder.")
            End If

            'Database eBook
            If Me.eBookDatabaseTextEdit.Text.Trim() = "" Then
                Throw New Exception("No ha especificado el nombre de la base de datos para el módulo de ebook.")
            End If


            ' Both branches below follow the same rule for each database. If its create box is
            ' checked, a successful connection means the database already exists and is rejected,
            ' while a connection exception is read as "does not exist". If unchecked, the database
            ' must be reachable, and an exception becomes a "could not connect" error. When the
            ' master connection check returns False, the per-database checks are skipped and the
            ' method still returns True.
            If WindowsAuthCheckEdit.Checked Then

                If SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), "master") Then


                    'La base de datos de password no debe de existir 
                    Dim DatabaseExist As Boolean = False
                    If CreatePassDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), PassDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            ' A failed connection to a database that is about to be created is the
                            ' expected outcome, so it counts as not existing.
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", PassDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), PassDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            ' An existing database that is being reused must accept connections.
                            ' Only an exception is turned into an error, not a False result.
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", PassDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If


                    'La base de datos de Estuder no debe de existir 
                    If CreateEstuderDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), EstuderDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", EstuderDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), EstuderDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", EstuderDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If

                    'La base de datos de eBook no debe de existir 
                    If CreateeBookDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), eBookDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", eBookDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(ServerTextEdit.Text.Trim(), eBookDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", eBookDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If

                End If
            Else
                ' This is the same sequence as the Windows-authentication branch, but every
                ' connection passes the trimmed user name and password.
                If SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), "master") Then

                    'La base de datos de password no debe de existir 
                    Dim DatabaseExist As Boolean = False
                    If CreatePassDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), PassDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", PassDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), PassDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", PassDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If


                    'La base de datos de Estuder no debe de existir 
                    If CreateEstuderDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), EstuderDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", EstuderDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), EstuderDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", EstuderDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If

                    'La base de datos de eBook no debe de existir 
                    If CreateeBookDatabaseCheckEdit.Checked Then
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), eBookDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            DatabaseExist = False

                        End Try
                        If DatabaseExist Then
                            Throw New Exception(String.Format("La base de datos especificada [{0}] ya existe. Favor de especificar otro nombre de base de datos.", eBookDatabaseTextEdit.Text.Trim()))
                        End If
                    Else
                        Try
                            DatabaseExist = SqlHelper.VerifyDatabaseConnection(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), eBookDatabaseTextEdit.Text.Trim())
                        Catch ex As Exception
                            Throw New Exception(String.Format("No fue posible conectarse a la base de datos [{0}]", eBookDatabaseTextEdit.Text.Trim()))
                        End Try
                    End If

                End If
            End If

            Result = True
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Returns True or throws. It never returns False, so callers that branch on it only take the
    ''' False path through exceptions.
    ''' </summary>
    Public Function ValidateProjectNameAndCode() As Boolean

        'Escribio la clave del proyecto ?
        If Me.ProjectNameTextEdit.Text.Trim() = "" Then
            Throw New Exception("No especificó el nombre del proyecto.")
        End If

        If Me.ProjectCodeTextEdit.Text.Trim = "" Then
            Throw New Exception("No ha especificado la clave del proyecto.")
        End If

        'Validamos que no se repita clave o nombre de proyecto
        Dim ProjectList = LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)

        If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then
            For Each ExistingProject In ProjectList
                ' The third argument makes the comparison case-insensitive, so "Alpha" clashes
                ' with an existing "ALPHA". Only the typed value is trimmed, not the stored one.
                If String.Compare(ExistingProject.ConfigurationName, Me.ProjectNameTextEdit.Text.Trim, True) = 0 Then
                    Throw New Exception("El nombre de la configuración especificada ya existe. Favor de especificar otro nombre de proyecto.")
                End If
                If String.Compare(ExistingProject.ProjectKey, Me.ProjectCodeTextEdit.Text.Trim, True) = 0 Then
                    Throw New Exception("La clave de proyecto especificada ya existe. Favor de indicar otra clave de proyecto.")
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the field ProjectBAL, so the control must already have loaded.
    ''' </summary>
    Public Function ValidateExistingProject(ByVal ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As Boolean
        Return ProjectBAL.VerifyConnectionToProjectDatabases(ProjectInfo)
    End Function

    ''' <summary>
    ''' Reuses the existing ProjectInfo when there is one, so members not assigned here (such as Id)
    ''' keep their earlier values. All three database modules get the same server, user and
    ''' password.
    ''' </summary>
    Public Function GetProjectConfigurationObject() As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Try

            If ProjectInfo Is Nothing Then
                ProjectInfo = New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            End If
            'Verifica el id de la licencia
            If LicenseInfo.Id > 0 Then

                With Me.ProjectInfo

                    .ClientId = LicenseInfo.ClientId
                    .ConfigurationName = ProjectNameTextEdit.Text.Trim()
                    ' Stores local time at the moment the object is built, not when the databases
                    ' are created.
                    .CreationDate = Now
                    .EbookDatabase = Me.eBookDatabaseTextEdit.Text.Trim()
                    .EbookPassword = PasswordTextEdit.Text.Trim()
                    .EbookServer = ServerTextEdit.Text.Trim()
                    .EbookUser = UserNameTextEdit.Text.Trim()
                    .EstuderDatabase = Me.EstuderDatabaseTextEdit.Text.Trim()
                    .EstuderPassword = PasswordTextEdit.Text.Trim
                    .EstuderServer = ServerTextEdit.Text.Trim()
                    .EstuderUser = UserNameTextEdit.Text.Trim()
                    ' This is a fixed version string written into every new configuration.
                    .Exe_Version = "5.2.2.7"
                    .IdSerial = LicenseInfo.Id
                    .LicenseObjectId = LicenseInfo.LicenseKey
                    .LicenseSerial = LicenseInfo.SerialKey
                    .PasswordDatabase = Me.PassDatabaseTextEdit.Text.Trim()
                    .PasswordPassword = PasswordTextEdit.Text.Trim()
                    .PasswordServer = ServerTextEdit.Text.Trim()
                    .PasswordUser = Me.UserNameTextEdit.Text.Trim()
                    .ProjectKey = Me.ProjectCodeTextEdit.Text.Trim()

                End With

            Else
                Throw New Exception("No fue posible encontrar la configuración de la licencia.")
            End If

            Return ProjectInfo

        Catch ex As Exception
            Dim Msg As String = String.Format("CreateProjectXtraUserControl.GetProjectConfigurationObjet: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Fills the form from ProjectInfo, using the password-module server, user and password for the
    ''' shared connection fields. Returns False when ProjectInfo is Nothing or binding fails, and
    ''' shows failures in a message box.
    ''' </summary>
    Public Function BindControls() As Boolean
        Dim Result As Boolean
        Try

            If ProjectInfo IsNot Nothing Then

                Me.ProjectNameTextEdit.Text = ProjectInfo.ConfigurationName
                Me.ServerTextEdit.Text = ProjectInfo.PasswordServer
                Me.ProjectCodeTextEdit.Text = ProjectInfo.ProjectKey
                Me.UserNameTextEdit.Text = ProjectInfo.PasswordUser
                Me.PasswordTextEdit.Text = ProjectInfo.PasswordPassword
                Me.PassDatabaseTextEdit.Text = ProjectInfo.PasswordDatabase
                Me.EstuderDatabaseTextEdit.Text = ProjectInfo.EstuderDatabase
                Me.eBookDatabaseTextEdit.Text = ProjectInfo.EbookDatabase

                ' An empty user name is how configurations saved under Windows authentication come
                ' back, because the CheckedChanged handler cleared the credentials. Checking the
                ' box here disables the credential fields again.
                If Me.UserNameTextEdit.Text = "" Then
                    Me.WindowsAuthCheckEdit.Checked = True
                End If

                Result = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' The return value is never assigned, so callers always receive False.
    ''' </summary>
    Private Function SetAsReadOnly(ByVal Value As Boolean) As Boolean
        Dim Result As Boolean

        Try
            ProjectNameTextEdit.Properties.ReadOnly = Value
            ProjectCodeTextEdit.Properties.ReadOnly = Value
            ServerTextEdit.Properties.ReadOnly = Value
            UserNameTextEdit.Properties.ReadOnly = Value
            PasswordTextEdit.Properties.ReadOnly = Value
            eBookDatabaseTextEdit.Properties.ReadOnly = Value
            PassDatabaseTextEdit.Properties.ReadOnly = Value
            EstuderDatabaseTextEdit.Properties.ReadOnly = Value
            CreateeBookDatabaseCheckEdit.Properties.ReadOnly = Value
            CreatePassDatabaseCheckEdit.Properties.ReadOnly = Value
            CreateEstuderDatabaseCheckEdit.Properties.ReadOnly = Value
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Returns True or throws. When validation fails, its exception reaches the caller before
    ''' anything is created.
    ''' </summary>
    Public Function CreateProject() As Boolean

        Dim projectBAL As New Global.LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project

        If ValidateActualConfiguration() Then

            ProjectInfo = Me.GetProjectConfigurationObject()

            ' The progress form is modeless and owned by this control's form. DoEvents lets it
            ' paint before CreateProject blocks the UI thread.
            Using progressForm As New xFrmProgress(projectBAL.ProgressTable)

                progressForm.ProgressBarControl1.Properties.Maximum = 100
                progressForm.Show(FindForm())
                Application.DoEvents()

                ' The three check boxes decide which databases are created new.
                ' WindowsAuthCheckEdit decides how the business layer connects.
                projectBAL.CreateProject(LicenseInfo, ProjectInfo, Me.CreatePassDatabaseCheckEdit.Checked, Me.CreateEstuderDatabaseCheckEdit.Checked, Me.CreateeBookDatabaseCheckEdit.Checked, LicenseServiceProxy, WindowsAuthCheckEdit.Checked)

                progressForm.Close()

            End Using

            ' The same two case-insensitive host comparisons as in AskZalrevikSerialKey decide
            ' whether the project is registered as a satellite, both through the license service
            ' and locally.
            If String.Compare(Me.ServerTextEdit.Text.Trim, "www.datahost.example", True) = 0 _
            OrElse String.Compare(Me.ServerTextEdit.Text.Trim, "203.0.113.36", True) = 0 Then
                ' Uses ProjectInfo.Id as it stands after CreateProject has run.
                LicenseServiceProxy.RegisterSatellite(ProjectInfo.Id, "Zalrevik")
                If Not String.IsNullOrEmpty(ZalrevikSerialKey) Then
                    LicenseServiceProxy.RegisterSatelliteSerialKey(ProjectInfo.Id, "Zalrevik", ZalrevikSerialKey)
                End If

                Dim bal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                bal.RegisterSatellite("Zalrevik", "")
                If Not String.IsNullOrEmpty(ZalrevikSerialKey) Then
                    bal.RegisterSatelliteSerialKey("Zalrevik", ZalrevikSerialKey)
                End If
            End If

        End If


        Return True
    End Function

    ''' <summary>
    ''' Clears any earlier key first, so switching servers never keeps a key from a previous choice.
    ''' The key is kept only when the dialog returns OK and its validation control reports IsValid.
    ''' </summary>
    Private Sub AskZalrevikSerialKey()
        ZalrevikSerialKey = ""
        If String.Compare(Me.ServerTextEdit.Text.Trim, "www.datahost.example", True) = 0 _
           OrElse String.Compare(Me.ServerTextEdit.Text.Trim, "203.0.113.36", True) = 0 Then
            Using Form As New xCNC250010 With {.LicenseServiceProxy = LicenseServiceProxy}

                If Form.ShowDialog(FindForm()) = DialogResult.OK Then
                    If Form.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                        ZalrevikSerialKey = Form.SerialKey
                    End If
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Returns the value from the business-layer copy. Result stays 0 when the copy does not run.
    ''' </summary>
    Public Function CopyProject(ByVal SourceProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As Integer
        Dim projectBAL As New Global.LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
        Dim Result As Integer

        If ValidateActualConfiguration() Then

            ProjectInfo = Me.GetProjectConfigurationObject()

            Using progressForm As New xFrmProgress(projectBAL.ProgressTable)
                ' The maximum is 15 here, against 100 in CreateProject. Unlike CreateProject, the
                ' progress form is shown without an owner.
                progressForm.ProgressBarControl1.Properties.Maximum = 15
                progressForm.Show()
                Application.DoEvents()

                Result = projectBAL.CopyProject(LicenseInfo, SourceProjectInfo, ProjectInfo, LicenseServiceProxy, WindowsAuthCheckEdit.Checked)

                progressForm.Close()

            End Using

        End If


        Return Result
    End Function

    ''' <summary>
    ''' Returns the name of the first SQL Server instance SMO reports on the local machine. When
    ''' none is found, it runs the download-and-install flow and returns Nothing. Errors are logged
    ''' to the console and rethrown as a new plain Exception.
    ''' </summary>
    Public Function DownLoadSqlExpress() As String
        Try
            SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormCaption("Buscando instancias instaladas")

            SetProgresDescription("Buscando Informacion de SQL")
            ' Passing True limits the search to local servers. The first column of the first row
            ' is used as the instance name.
            Dim aux As DataTable = SmoApplication.EnumAvailableSqlServers(True)
            If aux IsNot Nothing AndAlso aux.Rows.Count <> 0 Then
                Dim sSQLServer As String = aux.Rows(0).Item(0).ToString
                MessageBox.Show(String.Format("Detectamos que tiene la siguiente instacnia de sql: {0}", sSQLServer), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SplashScreenManager1.CloseWaitForm()
                Return sSQLServer
            End If

            DownloadSql()
            SplashScreenManager1.CloseWaitForm()
            Return Nothing
        Catch ex As Exception
            Dim Messsage As String = ex.Message
            Console.WriteLine(String.Format("Error en DownLoadSqlExpress:{0}{1}", ControlChars.NewLine, Messsage))
            Throw New Exception(Messsage)
        End Try


    End Function

    ''' <summary>
    ''' Chooses between the x64 and x86 installer by operating-system bitness, not process bitness.
    ''' The two Hashtable keys must match exactly the keys DownloadSql reads back.
    ''' </summary>
    Private Function GetDownloadURl() As Hashtable
        Try

            Dim Datos As New Hashtable()

            SetProgresDescription("Comprobando la aquitectura del procesador...")

            Dim DownloadStringURL As String
            Dim value As String

            If System.Environment.Is64BitOperatingSystem Then
                DownloadStringURL = "https://www.vendor.example/Downloads/SQLEXPR_x64_ENU.exe"
                value = "SQLEXPR_x64_ENU.exe"
            Else
                DownloadStringURL = "https://www.vendor.example/Downloads/SQLEXPR_x86_ENU.exe"
                value = "SQLEXPR_x86_ENU.exe"
            End If


            Datos.Add("DownloadSQlDirection", String.Format("{0}", DownloadStringURL))
            Datos.Add("SqlName", String.Format("{0}", value))

            Return Datos
        Catch ex As Exception
            Throw New Exception(String.Format("Error en GetDownloadURl: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs the installer from the application startup folder and blocks the calling UI thread
    ''' until it exits. The exit code is not read.
    ''' </summary>
    Private Sub InstalSql(ByVal SQlName As String)
        Try
            SetProgresDescription("Instalando SQL....")
            Dim process As Process = New Process()
            Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
            Dim ProgramArguments As String
            Dim SQLPath = String.Format("{0}\{1}", Application.StartupPath, SQlName)

            ProgramArguments = GetArguments(SQlName)

            startInfo.FileName = SQLPath
            startInfo.Arguments = ProgramArguments
            startInfo.UseShellExecute = False
            process.StartInfo = startInfo
            process.Start()
            process.WaitForExit()

        Catch ex As Exception
            Throw New Exception(String.Format("Error en InstalSql: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Requests a quiet install of only the database engine as instance SQLExpress, with SQL
    ''' authentication and an sa password. The services run under built-in system accounts, and
    ''' local administrators get sysadmin rights.
    ''' </summary>
    Private Function GetArguments(ByVal SQlName As String) As String
        Dim Arguments As String = String.Format("{0} /QS /ACTION=Install /FEATURES=SQLEngine /SECURITYMODE=SQL /SAPWD=""<sa-password>"" /INSTANCENAME=SQLExpress /SQLSVCACCOUNT=""NT AUTHORITY\SYSTEM"" ", SQlName)
        Arguments = Arguments & "/SQLSYSADMINACCOUNTS=""BUILTIN\ADMINISTRATORS"" /AGTSVCACCOUNT=""NT AUTHORITY\Network Service"" /IACCEPTSQLSERVERLICENSETERMS "
        Return Arguments
    End Function

    ''' <summary>
    ''' This only works while the wait form opened by DownLoadSqlExpress is showing.
    ''' </summary>
    Private Sub SetProgresDescription(ByVal Message As String)
        SplashScreenManager1.SetWaitFormDescription(Message)
    End Sub

    ''' <summary>
    ''' Asks the user before doing anything. If the user declines, nothing is downloaded or
    ''' installed and ActionComplited is not raised.
    ''' </summary>
    Private Sub DownloadSql()


        Dim DownloadURL As String = ""
        Dim Name As String = ""
        SplashScreenManager1.SetWaitFormDescription("Obteniendo URL de descarga")
        Dim Datos As Hashtable = Me.GetDownloadURl()
        DownloadURL = Datos("DownloadSQlDirection")
        Name = Datos("SqlName")

        If Not String.IsNullOrEmpty(Name) AndAlso Not String.IsNullOrEmpty(DownloadURL) Then


            If MessageBox.Show("El asistente de configuracion de base de datos ha detectado que no cuenta con Sql, desea que lo descargemos e instalemos por usted? ", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim FilePath = String.Format("{0}\{1}", Application.StartupPath, Name)

                ' An installer already in the startup folder is reused instead of being downloaded
                ' again.
                If File.Exists(FilePath) Then
                    SplashScreenManager1.SetWaitFormCaption("Instalamos sql...")
                    InstalSql(Name)
                Else
                    Dim WC As New WebClient
                    SplashScreenManager1.SetWaitFormCaption("Descargando sql...")
                    Me.SetProgresDescription(String.Format("Descargando sql {0}", Name))
                    ' A synchronous download to the path InstalSql later runs from, so
                    ' installation starts only after the file is complete.
                    WC.DownloadFile(DownloadURL, FilePath)
                    InstalSql(Name)
                End If


                RaiseEvent ActionComplited(Me, New EventArgs)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Checking the box clears and disables the credentials. Unchecking re-enables them but does
    ''' not restore the old values.
    ''' </summary>
    Private Sub WindowsAuthCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles WindowsAuthCheckEdit.CheckedChanged
        If WindowsAuthCheckEdit.Checked = True Then
            Me.UserNameTextEdit.Enabled = False
            Me.PasswordTextEdit.Enabled = False
            Me.UserNameTextEdit.Text = ""
            Me.PasswordTextEdit.Text = ""
        Else
            Me.UserNameTextEdit.Enabled = True
            Me.PasswordTextEdit.Enabled = True
        End If
    End Sub

End Class
End Namespace
