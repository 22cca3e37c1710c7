' A DevExpress wizard form that updates one installed satellite product from oldVersion to
' SatelliteVersion, moving through a welcome page, a requirements-check page, an install page and
' a completion page. Verification and installation each run on a new thread started through
' InstalProcess.CallBack. That work reports back only through CallBack_GralCallBack, which writes
' status, progress and messages into the DTVerify and Dtupdate tables bound to the two grids and
' moves the wizard between pages. SatelliteName, SatelliteVersion, oldVersion and ProyectInfo are
' read in Load and in the welcome commit, so they are expected to be set before the form is shown.
' The flags IsProcessing, isCancelled, verifyOK and Result carry state from the worker callbacks
' to the cancel, page-change and completion handlers.
#Region "Imports"

Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Imports System.Threading
Imports System.ComponentModel

Imports DevExpress.XtraEditors

Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Controls
Imports DevExpress.Utils
Imports System.IO
Imports System.Net
Imports Ionic.Zip
Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CORE.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller.CLS_Processes
Imports LORVAVEX.MINETRA.CoreFoundation.CORE
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
#End Region

Namespace Forms
Public Class xCNC280010
    Inherits eBookGeneralRibbonForm

#Region "Properties"

    Public Property SatelliteName As String
    Public Property SatelliteVersion As String
    Public Property ProyectInfo As CLS_ProjectInfo
    Public Property oldVersion As String
    Public Property Automatic As Boolean
        Get
            Return _Automatic
        End Get
        Set(value As Boolean)
            _Automatic = value
        End Set
    End Property
    Private _Automatic As String
    Public Property EnableForm As Boolean
    Public Property NameForm As Form
    Private ProyectList As New List(Of LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller.CLS_ProjectInfo)
    Private SearchProductLocal As List(Of CLS_SatelliteInstaller.CLS_ProductInfo)
    Private InstalProcess As New CLS_SatelliteInstaller
    Private ProyectoInfo As New CLS_SatelliteInstaller.CLS_ProjectInfo
    Public Installdependence As Boolean = False
    ''' <summary>
    ''' Rows of the verification grid, one per verify step, found by their ID column when a
    ''' PROGRESS_REQUIREMENT callback arrives.
    ''' </summary>
    Private DTVerify As DataTable
    ''' <summary>
    ''' Rows of the install grid, built only when the verify page is committed; PROGRESS callbacks
    ''' look rows up in it by ID.
    ''' </summary>
    Private Dtupdate As DataTable
    ''' <summary>
    ''' Set by InstallSatellite to the log file path; until then it is Nothing, and the completion
    ''' page appends nothing because File.Exists returns False.
    ''' </summary>
    Private PathLogFile As String
    Private isDownloading As Boolean = False
    Private ProcessClass As CLS_Process
    Private myWebClient As WebClient
    Private IsReversing As Boolean = False
    Private listFiles As New List(Of String)
    Private NumIntentos As Integer = 1
    ''' <summary>
    ''' Outcome of the update; set from InstalProcess.installComplete and forced True when the
    ''' DeleteZip step reaches 100, then read to pick the completion text.
    ''' </summary>
    Public Result As Boolean
    Private InstalacionInfo As ProductsService.CLS_InstalacionInfo
    Private BoletinText As String = ""

    'historial
    Private listOldFiles As New List(Of String)
    Private Rules() As ProductsService.CLS_ReglaInfo

#End Region

#Region "Declarations"

    ''' <summary>
    ''' Set once the install page is committed, so Cancel stops running work instead of closing the
    ''' form.
    ''' </summary>
    Private IsProcessing As Boolean = False
    ''' <summary>
    ''' Set when the user confirms cancelling a running install; StatusStep and the ERROR branch
    ''' read it to skip the error dialog and go to the completion page.
    ''' </summary>
    Private isCancelled As Boolean = False
    ''' <summary>
    ''' False until VerificationRequirement copies VerifyComplete; leaving the verify page while
    ''' False asks the user for confirmation.
    ''' </summary>
    Private verifyOK As Boolean = False
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash
    Private completeEvent As New System.Threading.ManualResetEventSlim(False)
    ''' <summary>
    ''' When True, the backup size prompt is skipped and the flag is passed to the step table and to
    ''' the installer.
    ''' </summary>
    Public Property OnlyUpdateDlls As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Fills captions from the satellite name and versions, wires the worker callback, loads the
    ''' verify step table and chooses the initial backup setting from the client configuration; any
    ''' failure is only shown in a message box.
    ''' </summary>
    Private Sub xCNC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            FormNameBarStaticItem.Caption = Me.Name

            InstallWizardControl.NextText = "Actualización"
            Me.Text = String.Format("{0}{1}[{2}]", "Asistente de Actualización ", SatelliteName, SatelliteVersion)
            InstallWizardControl.Text = InstallWizardControl.Text.Replace("Producto", String.Format("{0} [{1}] Versión anterior[{2}]", SatelliteName, SatelliteVersion, oldVersion))
            WelcomeLabelControl.Text = String.Format(WelcomeLabelControl.Text, SatelliteName, BoletinText)
            CompletationLabelControl.Text = String.Format(CompletationLabelControl.Text, SatelliteName, SatelliteVersion)
            ' A fresh callback object is created per form, and the handler is attached before any
            ' thread can run, so no early progress event is lost.
            InstalProcess.CallBack = New CLS_BackgroundCallBack
            AddHandler InstalProcess.CallBack.GralCallBack, AddressOf CallBack_GralCallBack
            LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.GeneralWait, HorzAlignment.Default)
            ' Shared static image collection from which GetImageFromCollection picks the status
            ' icon for each grid row.
            CLS_Process.StatusImageCollection = StatusImageCollection

            ProcessClass = New CLS_Process
            DTVerify = CLS_Process.FillDefaultStepsVerify()

            VerifyGridControl.DataSource = DTVerify

            ' With no configuration, the backup checkbox and InstalProcess.doBackup keep their
            ' designer and class defaults.
            Dim config As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig
            If config IsNot Nothing Then
                ' The backup frequency chooses doBackup: None turns it off, Everytime turns it on,
                ' and OnceDaily turns it on only when the project database has no backup dated
                ' today.
                Select Case config.BackupFrecuency
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.None
                        doBackupCheckEdit.Checked = False
                        InstalProcess.doBackup = False
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.Everytime
                        doBackupCheckEdit.Checked = True
                        InstalProcess.doBackup = True
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.OnceDaily
                        Dim proxy As New CLS_LicenseServiceProxy()
                        proxy.LicenseServiceActive()
                        Dim lastbackup As DateTime = SqlHelper.VerifyLastBackup(proxy.GetProject(CONFIG.ProjectCode).EbookDatabase).Date

                        ' Only the date parts are compared, so a backup taken at any time today
                        ' counts; a backup from yesterday at 23:59 still leads to a new backup.
                        If lastbackup = DateTime.Now.Date Then
                            doBackupCheckEdit.Checked = False
                            InstalProcess.doBackup = False
                        Else
                            doBackupCheckEdit.Checked = True
                            InstalProcess.doBackup = True
                        End If
                End Select

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xCNC280010_Load:{0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Committing the welcome page hands the project info to the installer and starts the
    ''' requirement check in the background; the grid then fills through PROGRESS_REQUIREMENT
    ''' callbacks.
    ''' </summary>
    Private Sub WelcomeWizardPage1_PageCommit(sender As Object, e As EventArgs) Handles WelcomeWizardPage1.PageCommit
        Try

            InstallWizardControl.NextText = "Actualizar"
            InstallWizardControl.FinishText = "Finalizar"
            InstalProcess.ProyectINFOInstall = ProyectInfo
            InstalProcess.CallBack.RunMethod(New Thread(Sub() VerificationRequirement()))

        Catch ex As Exception
            MessageBox.Show(String.Format("WelcomeWizardPage1_PageCommit: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Committing the verify page settles the backup choice, builds the install step table and
    ''' starts the install thread.
    ''' </summary>
    Private Sub VerifyWizardPage_PageCommit(sender As Object, e As EventArgs) Handles VerifyWizardPage.PageCommit
        Try

            If InstalProcess.doBackup AndAlso Not OnlyUpdateDlls Then
                ' For example, with backupSize 7.2 the user is asked and may answer No; with 3.0
                ' there is no prompt and the backup stays on.
                If InstalProcess.backupSize >= 5.0 Then
                    If MessageBox.Show(
                        $"El respaldo de la base de datos ocupara {InstalProcess.backupSize} Gigabytes, ¿Desea realizar el respaldo?",
                        "Informacion",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Information
                    ) = DialogResult.No Then
                        InstalProcess.doBackup = False
                    End If
                End If
            End If

            IsProcessing = True
            InstallWizardControl.NextText = "Siguiente"
            ' The table is built after the backup choice is final, because both OnlyUpdateDlls and
            ' doBackup are passed in to shape the step list.
            Dtupdate = CLS_Process.FillDefaultStepsUpdate(OnlyUpdateDlls, InstalProcess.doBackup)
            ProcessGridControl.DataSource = Dtupdate
            ' Next stays disabled until the worker reports FINISHED or the last step completes.
            InstallWizardPage.AllowNext = False
            InstalProcess.CallBack.RunMethod(New Thread(Sub() InstallSatellite()))

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Opens the bulletin link; the bEnableEvents guard blocks re-entry, and disabledHere makes
    ''' sure the flag is restored only by the call that cleared it.
    ''' </summary>
    Private Sub BoletinSimpleButton_Click(sender As Object, e As EventArgs) Handles BoletinSimpleButton.Click

        Dim disabledHere As Boolean = False
        Try

            If bEnableEvents Then
                bEnableEvents = False
                disabledHere = True
                If Not String.IsNullOrEmpty(InstalacionInfo.URLBoletin) Then
                    Process.Start(InstalacionInfo.URLBoletin)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("BoletinSimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If disabledHere Then
                bEnableEvents = True
            End If
        End Try
    End Sub

    Private Sub VerifySimpleButton_Click(sender As Object, e As EventArgs) Handles VerifySimpleButton.Click

        Try
            ' A new check starts only when no worker thread exists or the previous one has ended,
            ' so two checks never run together.
            If IsNothing(InstalProcess.CallBack.ThreadToRun) OrElse Not InstalProcess.CallBack.ThreadToRun.IsAlive Then
                InstalProcess.CallBack.RunMethod(New Threading.Thread(Sub() Me.VerificationRequirement))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifySimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the version history dialog for the range between oldVersion and SatelliteVersion;
    ''' Using disposes it after it closes.
    ''' </summary>
    Private Sub VersionesSimpleButton_Click(sender As Object, e As EventArgs) Handles VersionesSimpleButton.Click

        Try
            Using historyForm As New xCNC290010

                historyForm.SatelliteName = SatelliteName
                historyForm.OldVersion = oldVersion
                historyForm.NewVersion = SatelliteVersion
                historyForm.ShowDialog()


            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("VersionesSimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub InstallWizardControl_CancelClick(sender As Object, e As CancelEventArgs) Handles InstallWizardControl.CancelClick

        Try
            ' The wizard's own cancel handling is always suppressed; this handler decides whether
            ' to close or to stop the running work.
            e.Cancel = True

            If Me.IsProcessing Then
                If MessageBox.Show("El proceso de instalación está en curso, esta seguro que desea cancelarlo." & vbCrLf & "Terminado el paso actual se revertira los cambios y a continuación se cerrará el asistente.", "Confirmacion de cancelacion.", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    isCancelled = True
                    ' Aborting the worker makes the installer revert changes after the current
                    ' step, as the prompt says; StatusStep later moves to the completion page when
                    ' it sees a [Revertido] message.
                    InstalProcess.CallBack.Abort()
                    InstallWizardPage.AllowCancel = False
                End If
            Else

                ' When the form was opened on behalf of a host form and EnableForm is set, the
                ' host form is closed instead of this one.
                If Me.EnableForm AndAlso Me.NameForm IsNot Nothing Then
                    Me.NameForm.Close()
                Else
                    Me.Close()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("InstallWizardControl_CancelClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Links in the welcome text are opened with the shell; failures are ignored.
    ''' </summary>
    Private Sub WelcomeLabelControl_HyperlinkClick(sender As Object, e As HyperlinkClickEventArgs) Handles WelcomeLabelControl.HyperlinkClick
        Try
            Process.Start(e.Link)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs when leaving the install page; it rewrites the completion text on failure and then
    ''' appends every line of the log file.
    ''' </summary>
    Private Sub InstallWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles InstallWizardPage.PageValidating

        Try

            CompletionWizardPage1.AllowCancel = False

            ' For a successful run, the designer text formatted in Load stays; otherwise a cancel
            ' or failure template is chosen from isCancelled.
            If Result = False Then
                Dim Template As String = String.Empty

                If isCancelled Then
                    Template = "<size=12>Actualización cancelada.<br><size=8>El proceso de actualización de {0}, fue interrumpido por el usuario <br>a continuación se muestra un resumen de las acciones realizadas."
                Else
                    Template = "<size=12>Actualización incompleta.<br><size=8>El proceso de actualización de {0}, no se pudo completar correctamente <br>a continuación se muestra un resumen de las acciones realizadas.  "
                End If

                CompletationLabelControl.Text = String.Format(Template, SatelliteName)
            End If

            If IO.File.Exists(PathLogFile) Then
                CompletationLabelControl.Text = $"{CompletationLabelControl.Text} {vbCrLf}{vbCrLf}Procesos realizados{vbCrLf}{String.Join(vbCrLf, IO.File.ReadAllLines(PathLogFile))}"
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Single entry point for worker reports, dispatched on StepCustom; BEGIN disables events,
    ''' FINISHED and ERROR re-enable them and hide the splash.
    ''' </summary>
    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)

        Try
            Select Case e.Response.StepCustom

                Case "BEGIN"
                    bEnableEvents = False

                ' Install progress: the row whose ID equals the step enum value is updated, then
                ' StatusStep decides page moves. For example, CurrentStep with value 4 gives the
                ' filter ID=4.
                Case "PROGRESS"
                    If e.Response.Obj Is Nothing Then
                        Exit Sub
                    End If

                    Dim Install As CLS_SatelliteInstaller.StatusStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusStep)
                    If Install Is Nothing Then
                        Exit Sub
                    End If

                    Dim firstCondition As String = String.Empty

                    firstCondition = String.Format("{0}={1}", "ID", CInt(Install.CurrentStep))

                    Dim matchRows() As DataRow = Dtupdate.Select(firstCondition)

                    If matchRows IsNot Nothing AndAlso matchRows.Count > 0 Then

                        Dim c As DataRow
                        c = matchRows(0)
                        c.BeginEdit()
                        c("Estatus") = CLS_Process.GetImageFromCollection(Install.Status)

                        ' A negative ProgressAmount leaves the row's progress as it was, so a
                        ' status-only update does not reset the bar.
                        If Install.ProgressAmount >= 0 Then
                            c("Proceso") = Install.ProgressAmount
                        End If

                        If Install.Message IsNot Nothing Then
                            c("Mensaje") = Install.Message
                        End If

                        c.EndEdit()
                    End If

                    StatusStep(Install)

                ' Verification progress updates the matching DTVerify row. Only the Dependence
                ' step can enable Next; every other step disables it.
                Case "PROGRESS_REQUIREMENT"

                    Dim Verify As CLS_SatelliteInstaller.StatusVerifyStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusVerifyStep)

                    If Verify Is Nothing Then
                        Exit Sub
                    End If

                    Dim firstCondition As String = String.Empty
                    firstCondition = String.Format("{0}={1}", "ID", CInt(Verify.CurrentStep))

                    Dim matchRows() As DataRow = DTVerify.Select(firstCondition)

                    If matchRows IsNot Nothing AndAlso matchRows.Count > 0 Then

                        Dim c As DataRow
                        c = matchRows(0)
                        c.BeginEdit()
                        c("Estatus") = CLS_Process.GetImageFromCollection(Verify.Status)
                        c("Mensaje") = Verify.Message
                        c.EndEdit()
                    End If

                    If Verify.CurrentStep = CLS_Process.VerifySteps.Dependence Then

                        If Verify.Status = CLS_Process.StatusStepType._Error Then
                            Me.VerifyWizardPage.AllowNext = False

                            If MessageBox.Show(Verify.Message, "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then

                                ' The dependency name is cut from the message text: the part after
                                ' the first comma, with a fixed-length prefix removed and spaces
                                ' trimmed.
                                Dim currentName = Verify.Message.Split(","c)(1).Remove(0, 33).Trim
                                Dim dependencyProcess As New CLS_SatelliteInstaller.CLS_Processes

                                ' The wizard is hidden, and this form is passed to
                                ' InstallDependency, which installs the missing dependency.
                                Me.Hide()
                                dependencyProcess.InstallDependency(Me.ProyectInfo, currentName, Me, False)
                            Else
                                MessageBox.Show("Instalación cancelada, A continuación se cerrará el proceso de instalación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close()
                            End If
                        Else
                            VerifyWizardPage.AllowNext = True
                            ' When the dependency check completes, the wizard jumps directly to
                            ' the install page.
                            If Verify.Status = CLS_Process.StatusStepType._Completed Then
                                InstallWizardControl.SelectedPage = InstallWizardPage
                            End If
                        End If
                    Else
                        VerifyWizardPage.AllowNext = False
                    End If


                Case "ERROR"
                    bEnableEvents = True

                    ' A thread-abort message or a user cancel means the error came from stopping
                    ' the work, so no error dialog is shown and the page is not changed.
                    If Not If(e.Response.StrValue, String.Empty).Contains("Subproceso anulado") AndAlso Not Me.isCancelled Then
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        InstallWizardPage.AllowCancel = False
                        InstallWizardControl.SelectedPage = CompletionWizardPage1
                    End If

                    LoadingSplash.Hide()
                ' FINISHED arrives when the worker ends; enabling Next lets the user reach the
                ' completion page even if DeleteZip never reported 100.
                Case "FINISHED"
                    bEnableEvents = True
                    InstallWizardPage.AllowNext = True
                    LoadingSplash.Hide()

            End Select

        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; it passes the satellite identity to the installer, runs the
    ''' checks and stores the overall result in verifyOK.
    ''' </summary>
    Private Sub VerificationRequirement()
        Try

            InstalProcess.SatelliteName = SatelliteName
            InstalProcess.SatelliteVersion = SatelliteVersion
            InstalProcess.VerifyRequirementstInstall()
            verifyOK = InstalProcess.VerifyComplete

        Catch ex As Exception
            MessageBox.Show(String.Format("VerificationRequirement: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: it sets up the shared download, backup and log paths, prepares
    ''' the installer and runs the update from oldVersion to SatelliteVersion.
    ''' </summary>
    Private Sub InstallSatellite()

        Try
            '00 INICIALIZAR CONSTANTES DE DIRECTORIO

            Dim PathFiles As New CLS_PathFiles(SatelliteName, oldVersion, SatelliteVersion)
            ' CLS_Process.PathFiles is shared static state, so these paths must be copied before
            ' NewInstallSatellites runs its steps.
            CLS_Process.PathFiles.MainPath = PathFiles.MainPath
            Me.PathLogFile = PathFiles.LogFullFileName
            CLS_Process.PathFiles.DownloadFullFolderName = PathFiles.DownloadFullFolderName
            CLS_Process.PathFiles.DownloadFullFileName = PathFiles.DownloadFullFileName
            CLS_Process.PathFiles.BackupFullFolderName = PathFiles.BackupFullFolderName
            CLS_Process.PathFiles.BackupFullFileName = PathFiles.BackupFullFileName

            'CREAR DIRECTORIOS DE LOG SI NO EXISTE

            If Not Directory.Exists(PathFiles.LogFullFileName.Substring(0, PathFiles.LogFullFileName.LastIndexOf("\") + 1)) Then
                System.IO.Directory.CreateDirectory(PathFiles.LogFullFileName.Substring(0, PathFiles.LogFullFileName.LastIndexOf("\") + 1))
            End If

            'INICIALIZAR PROCESO CLS_SatelliteInstaller

            InstalProcess.KeepDownloadedFile = False
            ' Marks this run as an update rather than a first install and drops the downloaded
            ' package afterwards.
            InstalProcess.isInstallProcess = False
            InstalProcess.OnlyUpdateDlls = OnlyUpdateDlls

            ' Version holds the installed version and NewVersion the target, which the installer
            ' uses to plan the update.
            Dim ProductInfo As New CLS_SatelliteInstaller.CLS_ProductInfo
            ProductInfo.Name = SatelliteName
            ProductInfo.Version = oldVersion
            ProductInfo.NewVersion = SatelliteVersion

            'INSTALAR SATÉLITE

            InstalProcess.NewInstallSatellites(ProductInfo)
            Result = InstalProcess.installComplete

        Catch ex As Exception
            ' An exception is turned into an ERROR callback, so it follows the same dialog and
            ' page-move path as errors reported by the installer.
            InstalProcess.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = ex.Message, .MssgGral = ex.Message})

        End Try
    End Sub

    Private Sub InstallWizardControl_SelectedPageChanging(sender As Object, e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles InstallWizardControl.SelectedPageChanging
        Try
            ' Pages(2) is the third wizard page; entering it after a failed or unfinished check
            ' needs the user's confirmation, and No keeps the current page.
            If e.Page.Equals(InstallWizardControl.Pages(2)) AndAlso Not verifyOK Then
                If MessageBox.Show("La verificacion no termino correctamente. ¿Desea continuar apesar de ello?",
               "Informacion",
               MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called from the PROGRESS callback; it moves to the completion page on success, turns step
    ''' errors into ERROR callbacks and handles the end of a cancelled run.
    ''' </summary>
    Private Sub StatusStep(Install As CLS_SatelliteInstaller.StatusStep)

        Select Case Install.Status
            Case CLS_Process.StatusStepType._Completed
                ' Success is detected only when the DeleteZip step reports Completed at exactly
                ' 100, which sets Result True before the page change.
                If Install.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip Then
                    If Install.ProgressAmount = 100 Then
                        InstallWizardPage.AllowNext = True
                        InstallWizardPage.AllowCancel = False
                        Result = True
                        InstallWizardControl.SelectedPage = CompletionWizardPage1
                    End If
                End If

            ' Re-fires the step's message as an ERROR callback, which shows the dialog unless the
            ' run was cancelled.
            Case CLS_Process.StatusStepType._Error
                InstalProcess.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgGral = Install.Message})
        End Select

        If isCancelled Then
            ' During a cancel, download progress below 100 is ignored, so the page does not move
            ' while the download is still stopping.
            If Install.CurrentStep <> CLS_Process.StepTypeUpdate.DownloadSatellite OrElse Install.ProgressAmount = 100 Then
                ' AndAlso binds tighter than OrElse. For example, a cancelled download at 100 with
                ' Result False moves on, and so does any step whose message contains [Revertido].
                If Result = False AndAlso Install.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite OrElse Not String.IsNullOrEmpty(Install.Message) AndAlso Install.Message.Contains("[Revertido]") Then
                    InstallWizardPage.AllowNext = True
                    InstallWizardControl.SelectedPage = CompletionWizardPage1
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Keeps the installer's backup flag in step with the checkbox, including changes made by Load.
    ''' </summary>
    Private Sub doBackupCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles doBackupCheckEdit.CheckedChanged
        Try
            InstalProcess.doBackup = doBackupCheckEdit.Checked
        Catch ex As Exception
            MessageBox.Show(String.Format("doBackupCheckEdit_CheckedChanged: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

End Class
End Namespace
