' A WinForms wizard that registers a database connection for a license, creates that database,
' registers a root user, offers project migration and product updates, and reports whether to open
' project administration. The database and root-user pages never advance from validation itself.
' Each validation starts a background thread whose method reports string steps (SHOWLOADING,
' FINISHED, ERROR, CANCELLED, HIDELOADING) through a callback object. The matching handler shows
' the splash, toggles the page's Next button and calls SetNextPage only on FINISHED. The shared
' flag bEnableEvents keeps handlers from reentering and stays False while a background step runs.
Imports System.Threading
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider


Namespace Forms
Public Class xCNC300010

    ''' <summary>
    ''' Receives the id returned by the remote root-user save; only a positive id lets SaveRootUser
    ''' go on to create the user.
    ''' </summary>
    Private UserInfo As New PROCNASA.Classes.CLS_USUARIO
    Private ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
    ''' <summary>
    ''' Built in DbMinetraWizardPage_PageValidating from the trimmed text boxes and later read by
    ''' CreateDbMinetra on its worker thread, so it must be assigned before that thread starts.
    ''' </summary>
    Private ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    Private MinetraWs As [CoreFoundation].DbMinetraWS.Service = New [CoreFoundation].DbMinetraWS.Service
    ''' <summary>
    ''' Reused across runs; CreateDbMinetra overwrites its fields from LicenseInfo each time before
    ''' sending it.
    ''' </summary>
    Private licenseInfoWs As New [CoreFoundation].DbMinetraWS.CLS_LicenseInfo()

    ''' <summary>
    ''' Holds the same four values as ProjectInfo, but in the web service's connection type;
    ''' SaveDbMinetraConnection receives this object.
    ''' </summary>
    Private Connection As CoreFoundation.DbMinetraWS.CLS_SQLConnectionInfo
    ''' <summary>
    ''' Zero until CreateDbMinetra stores the service result; only a value above zero lets the
    ''' database creation go on.
    ''' </summary>
    Private ConnectionId As Integer = 0

    Private CallBackDbMinetra As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    Private CallBackRevert As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    Private CallBackRootUser As PROCNASA.BackgroundTask.CLS_BackgroundCallBack

    ''' <summary>
    ''' Created in Load and shown or hidden by both callback handlers, so those handlers depend on
    ''' Load having run first.
    ''' </summary>
    Private Splash As PROCNASA.Controls.CTRL_LoadingSplash

    Private _LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    ''' <summary>
    ''' Set only in WizardControl_FinishClick from OpenProjectsCheckEdit, for the caller to read
    ''' after the dialog returns OK.
    ''' </summary>
    Private _OpenAdminProjects As Boolean
    ''' <summary>
    ''' Set when the user confirms the wizard's Cancel, so FormClosing lets that close through.
    ''' </summary>
    Private CancelConfirmed As Boolean
    Private m_LicenseServiceProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy


    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
            _LicenseInfo = value
        End Set
        Get
            Return _LicenseInfo
        End Get
    End Property

    Public Property OpenAdminProjects As Boolean
        Set(value As Boolean)
            _OpenAdminProjects = value
        End Set
        Get
            Return _OpenAdminProjects
        End Get
    End Property


    Public Property LicenseServiceProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Set(value As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = value

        End Set
        Get
            Return m_LicenseServiceProxy
        End Get
    End Property

    Private Sub xCNC300010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bEnableEvents acts as a reentrancy gate: the body runs only when it is True, clears it
        ' while working and restores it in Finally even when an exception is caught.
        If bEnableEvents = True Then
            bEnableEvents = False
            Try

                FormNameBarStaticItem.Caption = Me.Name

                CallBackDbMinetra = New PROCNASA.BackgroundTask.CLS_BackgroundCallBack()
                ' Each background task gets its own callback object and handler, so steps from the
                ' database job and the root-user job go to separate Select blocks.
                AddHandler CallBackDbMinetra.GralCallBack, AddressOf CallBack_GralCallBackMinetra

                CallBackRootUser = New PROCNASA.BackgroundTask.CLS_BackgroundCallBack()
                AddHandler CallBackRootUser.GralCallBack, AddressOf CallBack_GralCallBackSuperUser

                ' The migration control gets the license data here, so LicenseInfo and
                ' LicenseServiceProxy must already hold their values when the form is shown.
                MigrateProjectsXtraUserControl1.LicenseInfo = Me.LicenseInfo
                MigrateProjectsXtraUserControl1.LicenseServiceProxy = Me.LicenseServiceProxy

                Splash = New PROCNASA.Controls.CTRL_LoadingSplash(Me, PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.Spinner, HorzAlignment.Center)

            Catch ex As Exception
                MessageBox.Show(String.Format("xCNC300010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub DbMinetraWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles DbMinetraWizardPage.PageValidating
        If bEnableEvents = True Then
            bEnableEvents = False
            ' Validation never passes directly; the page moves forward only when the FINISHED step
            ' calls SetNextPage.
            e.Valid = False
            Try
                ProjectInfo = New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                With ProjectInfo
                    .MinetraServer = ServerHostTextEdit.Text.Trim()
                    .MinetraUser = ServerUserTextEdit.Text.Trim()
                    .MinetraPassword = ServerPasswordTextEdit.Text.Trim()
                    .MinetraDatabase = ServerDatabaseTextEdit.Text.Trim()
                End With
                ' The check signals failure by throwing, which the Catch below turns into a
                ' message box while the page stays put.
                ConfigurationMinetraIsValid()

                Connection = New CoreFoundation.DbMinetraWS.CLS_SQLConnectionInfo
                With Connection
                    .Server = ServerHostTextEdit.Text.Trim()
                    .UserName = ServerUserTextEdit.Text.Trim()
                    .Password = ServerPasswordTextEdit.Text.Trim()
                    .Database = ServerDatabaseTextEdit.Text.Trim()
                End With

                ' The worker uses CallBackDbMinetra, ProjectInfo and Connection, all assigned just
                ' above.
                CallBackDbMinetra.RunMethod(New Thread(Sub() CreateDbMinetra(CallBackDbMinetra)))

            Catch ex As Exception
                e.Valid = False
                MessageBox.Show(String.Format("DbMinetraWizardPage_PageValidating: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
                ' Clears the status text right away; the SHOWLOADING step sets it again once the
                ' worker reports.
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub SuperUsuarioWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles SuperUsuarioWizardPage.PageValidating
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                ' Same pattern as the database page: the page stays invalid here, and the FINISHED
                ' step advances the wizard.
                e.Valid = False

                ' When the control reports invalid input, no thread is started and the page stays.
                If BasicCreateSuperUserUserControl1.ControlConfigurationIsValid() Then
                    CallBackRootUser.RunMethod(New Thread(Sub() SaveRootUser(CallBackRootUser)))
                End If

            Catch ex As Exception
                e.Valid = False
                MessageBox.Show(String.Format("SuperUsuarioWizardPage_PageValidating: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub WizardControl_FinishClick(sender As Object, e As CancelEventArgs) Handles WizardControl.FinishClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                ' Cancelling the wizard's own finish handling leaves the close to DialogResult;
                ' setting it on a modal form closes it, which then passes through FormClosing.
                e.Cancel = True
                OpenAdminProjects = OpenProjectsCheckEdit.Checked
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                MessageBox.Show(String.Format("WizardControl_FinishClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub


    Private Sub WizardControl_CancelClick(sender As Object, e As CancelEventArgs) Handles WizardControl.CancelClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                If MessageBox.Show("El asistente unicamente se cerrara los cambios no seran revertidos" + Environment.NewLine + "¿Desea cerrar el asistente?",
                                   "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' Lets the following FormClosing through on the middle pages; FormClosing
                    ' clears it again afterwards.
                    CancelConfirmed = True
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("WizardControl_CancelClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub WizardPage1_PageInit(sender As Object, e As EventArgs) Handles MigrationWizardPage.PageInit
        MigrateProjectsXtraUserControl1.LoadProjects()
        ' Once the migration page is reached, Cancel is turned off for it.
        MigrationWizardPage.AllowCancel = False


    End Sub

    Private Sub MigrationWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles MigrationWizardPage.PageValidating
        ' Complete comes from the migration control. When it is False the user may still skip the
        ' import after confirming; answering No leaves e.Valid False and keeps the page.
        If MigrateProjectsXtraUserControl1.Complete Then
            e.Valid = True
        Else
            If MessageBox.Show("Saltar el proceso de importacion, el proceso puede realizarlo desde el administrador de proyecyos" + Environment.NewLine + "¿Seguro que desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                e.Valid = True
            Else
                e.Valid = False
            End If
        End If
    End Sub



    Private Sub SuperUsuarioWizardPage_PageInit(sender As Object, e As EventArgs) Handles SuperUsuarioWizardPage.PageInit
        Me.BasicCreateSuperUserUserControl1.InitialsTextEdit.Focus()
    End Sub
    Private Sub DbMinetraWizardPage_PageInit(sender As Object, e As EventArgs) Handles DbMinetraWizardPage.PageInit
        Me.ServerHostTextEdit.Focus()
    End Sub

    ''' <summary>
    ''' The indices follow the order of WizardControl.Pages: 0 is the welcome page and 5 is the
    ''' completion page. Reordering the pages changes which ones may close. On every page in
    ''' between, closing is refused unless it comes from a confirmed Cancel.
    ''' </summary>
    Private Sub xCNC300010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case WizardControl.SelectedPageIndex

            Case 0

                e.Cancel = CloseWindow()

            Case 5
                e.Cancel = False

            Case Else

                ' Example: on page 2 without a confirmed Cancel, CancelConfirmed is False, so
                ' e.Cancel becomes True and the form stays open.
                e.Cancel = Not CancelConfirmed

        End Select
        ' Reset after every attempt, so each later close on a middle page needs a fresh
        ' confirmation.
        CancelConfirmed = False
    End Sub

    ''' <summary>
    ''' Returns the value for e.Cancel: True when the user answers No (keep the form), False when
    ''' Yes (let it close).
    ''' </summary>
    Private Function CloseWindow() As Boolean
        CloseWindow = False
        If MessageBox.Show("El asistente se cerrara" + Environment.NewLine + "¿Seguro que desea cerrarlo?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            CloseWindow = False
        Else
            CloseWindow = True
        End If
    End Function


    Private Sub UpdateProductsSimpleButton_Click(sender As Object, e As EventArgs) Handles UpdateProductsSimpleButton.Click
        ' Delegates entirely to the update control.
        UpdateProductsXtraUserControl1.OpenAssistantUpdate()
    End Sub

#Region "Metodos-CallBack"
    ''' <summary>
    ''' Reports problems by throwing with a message and focusing the offending field. It checks
    ''' host, database, password and user in that order, so only the first empty one is reported.
    ''' </summary>
    Private Function ConfigurationMinetraIsValid() As Boolean

        ' The text is trimmed, so a value made only of spaces counts as empty.
        If String.IsNullOrEmpty(Me.ServerHostTextEdit.Text.Trim()) Then
            Me.ServerHostTextEdit.Focus()
            Throw New Exception("Debe especificar la Ip del Servidor")
        End If

        If String.IsNullOrEmpty(Me.ServerDatabaseTextEdit.Text.Trim()) Then
            Me.ServerDatabaseTextEdit.Focus()
            Throw New Exception("Debe especificar el Nombre de la Base de datos.")
        End If

        If String.IsNullOrEmpty(Me.ServerPasswordTextEdit.Text.Trim()) Then
            Me.ServerPasswordTextEdit.Focus()
            Throw New Exception("Debe especificar la Constraseña de Conexion al Servidor.")
        End If

        If String.IsNullOrEmpty(Me.ServerUserTextEdit.Text.Trim()) Then
            Me.ServerUserTextEdit.Focus()
            Throw New Exception("Debe especificar el Usuario de Conexion al Servidor.")
        End If

        Return True

    End Function
    ''' <summary>
    ''' Handles the steps reported by CreateDbMinetra. HIDELOADING always arrives last, after
    ''' FINISHED, ERROR or CANCELLED.
    ''' </summary>
    Private Function CallBack_GralCallBackMinetra(ByVal sender As Object, ByVal e As PROCNASA.BackgroundTask.CLS_BackgroundResponse) As Boolean
        Try
            ' The step strings must match exactly those fired in CreateDbMinetra; an unknown step
            ' falls through with no action.
            Select Case e.Response.StepCustom

                Case "ERROR"
                    MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Re-enables Next so the user can correct the fields and validate again.
                    DbMinetraWizardPage.AllowNext = True
                    Splash.Hide()

                Case "CANCELLED"
                    MessageBox.Show("Proceso cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case "SHOWLOADING"
                    ' Held False until HIDELOADING, so no other guarded wizard handler runs while
                    ' the database is being created.
                    Me.bEnableEvents = False
                    Splash.Show("Espere un momento", "Creando base de datos...")
                    SetProgramMessage("Creando base de datos")
                    Me.DbMinetraWizardPage.AllowNext = False

                Case "HIDELOADING"
                    Splash.Hide()
                    Me.bEnableEvents = True

                Case "FINISHED"
                    DbMinetraWizardPage.AllowNext = True
                    SetProgramMessage("")
                    ' The only path that moves past the database page.
                    Me.WizardControl.SetNextPage()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información")
        End Try
    End Function

    ''' <summary>
    ''' Runs on the thread started from DbMinetraWizardPage_PageValidating and reaches the form only
    ''' through callback steps. The order matters: register the connection remotely, create the
    ''' database, copy the global settings, send the license to the service, then store it locally.
    ''' An exception at any step skips the rest and reports ERROR; completed steps stay in place, as
    ''' the Cancel dialog warns.
    ''' </summary>
    Private Sub CreateDbMinetra(ByVal CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        Try
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWLOADING"})
            ConnectionId = Me.MinetraWs.SaveDbMinetraConnection(Me.LicenseInfo.SerialKey, Me.LicenseInfo.Id, Connection)
            ' A result of zero or below is reported as a connection error, and nothing is created.
            If ConnectionId > 0 Then
                ProjectBAL.CreateDbMinetraDatabase(ProjectInfo)
                ' Copies the connection values into the shared CONFIG_CORP settings.
                PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraServer = ProjectInfo.MinetraServer
                PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraUser = ProjectInfo.MinetraUser
                PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraPassword = ProjectInfo.MinetraPassword
                PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase = ProjectInfo.MinetraDatabase
                With Me.licenseInfoWs
                    .ClientId = Me.LicenseInfo.ClientId
                    .SerialKey = Me.LicenseInfo.SerialKey
                    .MaximumProjects = Me.LicenseInfo.MaximumProjects
                    .MaximumUsers = Me.LicenseInfo.MaximumUsers
                    .ExpirationDate = Me.LicenseInfo.ExpirationDate
                End With
                Me.MinetraWs.SaveLicence(Me.licenseInfoWs)
                Dim LicenseBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense()
                LicenseBAL.SaveDbMinetraLocal(Me.LicenseInfo)
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED"})
            Else
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .StrValue = String.Format("ProcessData: {0}", "No fue posible conectar con las bases de datos")})
            End If
        Catch ex As Exception
            ' An exception raised while cancellation is pending is reported as CANCELLED instead
            ' of ERROR.
            If CallBack.CancellationPending Then
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CANCELLED"})
            Else
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .StrValue = String.Format("ProcessData: {0}", ex.Message)})
            End If
        Finally
            ' Sent from Finally, so the splash is hidden and bEnableEvents restored on every path.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub

    Private Function CallBack_GralCallBackSuperUser(ByVal sender As Object, ByVal e As PROCNASA.BackgroundTask.CLS_BackgroundResponse) As Boolean
        Try
            ' Mirrors CallBack_GralCallBackMinetra, for the steps fired by SaveRootUser.
            Select Case e.Response.StepCustom

                Case "ERROR"
                    MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Leaves the page open with Next enabled, so the data can be corrected and
                    ' submitted again.
                    Me.SuperUsuarioWizardPage.AllowNext = True

                Case "CANCELLED"
                    MessageBox.Show("Proceso cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case "SHOWLOADING"
                    ' Blocks the other guarded handlers until HIDELOADING arrives from
                    ' SaveRootUser's Finally.
                    Me.bEnableEvents = False
                    Me.SuperUsuarioWizardPage.AllowNext = False
                    Splash.Show("Espere un momento", "Guardando datos del super usuario...")
                    SetProgramMessage("Guardando datos del super usuario")

                Case "HIDELOADING"
                    Splash.Hide()
                    Me.bEnableEvents = True

                Case "FINISHED"
                    Me.WizardControl.SetNextPage()
                    SetProgramMessage("")

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información")
        End Try
    End Function

    ''' <summary>
    ''' Runs on the thread started from SuperUsuarioWizardPage_PageValidating. It reads the
    ''' super-user control's entry fields and registers the user remotely under the license serial
    ''' key. Only with a positive id does it create the user through the control.
    ''' </summary>
    Private Sub SaveRootUser(ByVal CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        Try
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWLOADING"})
            Dim SuperUserInfo As New [CoreFoundation].DbMinetraWS.CLS_SuperUserInfo()
            With SuperUserInfo
                .Initials = BasicCreateSuperUserUserControl1.InitialsTextEdit.Text()
                .Name = BasicCreateSuperUserUserControl1.NameTextEdit.Text()
                .Password = BasicCreateSuperUserUserControl1.PasswordTextEdit.Text()
                .Login = BasicCreateSuperUserUserControl1.UserNameTextEdit.Text()
                .Email = BasicCreateSuperUserUserControl1.EmailTextEdit.Text()
                .Telefono = BasicCreateSuperUserUserControl1.TelefonoTextEdit.Text()
            End With
            UserInfo.ID = Me.MinetraWs.SaveRootUser(Me.LicenseInfo.SerialKey, SuperUserInfo)
            If UserInfo.ID > 0 Then
                ' The control needs the serial key before CreateUser is called.
                BasicCreateSuperUserUserControl1.License = Me.LicenseInfo.SerialKey
                BasicCreateSuperUserUserControl1.CreateUser()
                ' Fired only when the returned id was positive, so the page advances only then.
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED"})
            Else
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .StrValue = String.Format("ProcessData: {0}", "No fue posible registrar el super usuario")})
            End If
        Catch ex As Exception
            If CallBack.CancellationPending Then
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CANCELLED"})
            Else
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .StrValue = String.Format("ProcessData: {0}", ex.Message)})
            End If
        Finally
            ' Always the last step, whether the save finished, failed or was cancelled.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub
#End Region


    Private Sub UpdateProductsWizardPage_PageInit(sender As Object, e As EventArgs) Handles UpdateProductsWizardPage.PageInit
        ' Reloads the update control each time the page is initialized.
        UpdateProductsXtraUserControl1.LoadDataControl()
    End Sub
End Class
End Namespace
