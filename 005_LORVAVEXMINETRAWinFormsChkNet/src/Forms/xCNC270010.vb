' Runs an installation wizard for one satellite product, identified by name and version.
' Committing the welcome page starts a requirements check on a background thread. Committing the
' verify page settles the backup choice and starts the installation. The completion page then
' summarises the outcome together with the installer's log. All work goes through a
' CLS_SatelliteInstaller whose CallBack object runs the threads and reports back through
' CallBack_GralCallBack, which updates the two step grids and moves between pages. Fields such as
' verifyOK, IsProcessing, isCancelled, Result and PathLogFile carry state between these handlers.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports System.IO

Namespace Forms
''' <summary>
''' Callers must set SatelliteName and SatelliteVersion before the form loads, and may set
''' ProyectName, OnlyUpdateDlls, EnableForm and NameForm to shape the run.
''' </summary>
Public Class xCNC270010
    Public Property SatelliteName As String
    Public Property SatelliteVersion As String
    ''' <summary>
    ''' Passed to the installer as ProyectINFOInstall when verification starts, and to
    ''' InstallDependency when a missing dependency is installed.
    ''' </summary>
    Public Property ProyectName As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    ''' <summary>
    ''' Only when this is True does cancelling outside an installation also close NameForm.
    ''' </summary>
    Public Property EnableForm As Boolean
    Public Property NameForm As Form

#Region "Miembros"

    Private ProyectList As New List(Of CLS_SatelliteInstaller.CLS_ProjectInfo)
    ''' <summary>
    ''' The single installer instance shared by verification, installation, the backup checkbox and
    ''' every callback handler of this form.
    ''' </summary>
    Private InstalProcess As New CLS_SatelliteInstaller
    Dim proyectINFO As New CLS_SatelliteInstaller.CLS_ProjectInfo
    Private LoadingSplash As PROCNASA.Controls.CTRL_LoadingSplash
    ''' <summary>
    ''' Set from the installer's VerifyComplete after each verification run, and read when the
    ''' wizard moves to the page at index 2.
    ''' </summary>
    Dim verifyOK As Boolean = False
    Public Installdependence As Boolean = False
    Private ProcessClass As CLS_Process
    ''' <summary>
    ''' Filled by InstallSatellite and read by InstallWizardPage_PageValidating to append the log's
    ''' lines to the completion text.
    ''' </summary>
    Dim PathLogFile As String
    ''' <summary>
    ''' Set True either from installComplete or when the DeleteZip step completes at 100 percent,
    ''' and read by StatusStep and the completion page.
    ''' </summary>
    Public Result As Boolean = False
    ''' <summary>
    ''' Becomes True once the verify page is committed, so from then on Cancel asks for confirmation
    ''' instead of closing the form.
    ''' </summary>
    Dim IsProcessing As Boolean = False
    ''' <summary>
    ''' Set only by a confirmed cancel, and checked by StatusStep, the ERROR branch and the
    ''' completion text.
    ''' </summary>
    Dim isCancelled As Boolean = False

    ''' <summary>
    ''' Rows of DTVerify and DtInstall are found by their ID column when progress arrives, so each
    ''' step must map to exactly one ID.
    ''' </summary>
    Dim DTVerify As DataTable
    Dim DtInstall As DataTable
    Dim isDownloading As Boolean = False
    ''' <summary>
    ''' When True, the installer is told to update DLLs only, the large-backup prompt is skipped,
    ''' and the step table is built for that mode.
    ''' </summary>
    Public Property OnlyUpdateDlls As Boolean = False
#End Region

#Region "Methods"

    ''' <summary>
    ''' Realiza el proceso de Verificación del requerimientos previos a realizar la instalación.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VerificationRequirement()
        Try
            ' Name and version are copied on every run because verification can be repeated
            ' through VerifySimpleButton.
            InstalProcess.SatelliteName = SatelliteName
            InstalProcess.SatelliteVersion = SatelliteVersion
            InstalProcess.VerifyRequirementstInstall()
            Me.verifyOK = InstalProcess.VerifyComplete
        Catch ex As Exception
            ' Exceptions from the check are shown here, and verifyOK keeps its previous value.
            MessageBox.Show(String.Format("VerificationRequirement: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub InstallSatellite()
        Try
            ' The empty second argument is passed as is, and the resulting paths are copied into
            ' the shared CLS_Process.PathFiles before the installer starts.
            Dim PathIn As New CLS_SatelliteInstaller.CLS_Processes.CLS_PathFiles(SatelliteName, "", SatelliteVersion)

            CLS_Process.PathFiles.MainPath = PathIn.MainPath
            CLS_Process.PathFiles.DownloadFullFolderName = PathIn.DownloadFullFolderName
            CLS_Process.PathFiles.DownloadFullFileName = PathIn.DownloadFullFileName

            ' Takes the log path up to and including its last backslash, so for example
            ' C:\Logs\inst.log gives C:\Logs\, and creates that folder if it is absent.
            If Not Directory.Exists(PathIn.LogFullFileName.Substring(0, PathIn.LogFullFileName.LastIndexOf("\") + 1)) Then
                System.IO.Directory.CreateDirectory(PathIn.LogFullFileName.Substring(0, PathIn.LogFullFileName.LastIndexOf("\") + 1))
            End If
            PathLogFile = PathIn.LogFullFileName
            ' The downloaded package is not kept, and the installer is flagged as running an
            ' install rather than a check.
            InstalProcess.KeepDownloadedFile = False
            InstalProcess.isInstallProcess = True
            InstalProcess.OnlyUpdateDlls = OnlyUpdateDlls
            Dim p As New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = Me.SatelliteName, .NewVersion = Me.SatelliteVersion}
            InstalProcess.NewInstallSatellites(p)
            ' Any exception is reported as an ERROR response, so the form handles it the same way
            ' as installer-reported errors.
            Result = InstalProcess.installComplete
        Catch nEx As Exception
            InstalProcess.CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgGral = nEx.Message})
        End Try
    End Sub

    Private Function canContinue(ByVal LastStep As CLS_Process.StepType) As Boolean
        Try
            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Translates an installer step into the ID of its row in DtInstall: UnzipSatellite gives 3,
    ''' MoveFiles 4, BackupDB 5, CHK 6 and DeleteZip 7. Any other step uses its own enum value as
    ''' the ID.
    ''' </summary>
    Private Function stepInstall(ByVal Install As CLS_SatelliteInstaller.StatusStep) As Integer
        Select Case Install.CurrentStep
            Case CLS_Process.StepTypeUpdate.UnzipSatellite
                Return 3
            Case CLS_Process.StepTypeUpdate.MoveFiles
                Return 4
            Case CLS_Process.StepTypeUpdate.BackupDB
                Return 5
            Case CLS_Process.StepTypeUpdate.CHK
                Return 6
            Case CLS_Process.StepTypeUpdate.DeleteZip
                Return 7
            Case Else
                Return Install.CurrentStep
        End Select
    End Function

    ''' <summary>
    ''' Handles navigation for one installation progress report, and is called from the PROGRESS
    ''' branch after the grid row is updated.
    ''' </summary>
    Private Sub StatusStep(ByVal Install As CLS_SatelliteInstaller.StatusStep)

        Select Case Install.Status
            Case CLS_Process.StatusStepType._Completed
                ' The run counts as finished only when DeleteZip reports Completed with
                ' ProgressAmount exactly 100. Only then is Result set and the wizard sent to the
                ' completion page.
                If Install.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip Then
                    If Install.ProgressAmount = 100 Then
                        Me.InstallWizardPage.AllowNext = True
                        Me.InstallWizardPage.AllowCancel = False
                        Me.Result = True
                        Me.InstallWizardControl.SelectedPage = CompletionWizardPage1
                    End If
                End If
            Case CLS_Process.StatusStepType._Error
                ' Error statuses are re-raised as ERROR responses so the ERROR branch of the
                ' callback shows them.
                InstalProcess.CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgGral = Install.Message})
        End Select

        If Me.isCancelled Then
            ' Because Not binds looser than =, this reads as "step is not DownloadSatellite, or
            ' progress is 100". A cancelled download is therefore acted on only once it reaches
            ' 100.
            If Not Install.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite Or Install.ProgressAmount = 100 Then
                ' AndAlso binds tighter than Or, so the wizard jumps to completion when either the
                ' download step reports without a successful result, or any message contains
                ' [Revertido]. For example, a cancelled MoveFiles step with message "x
                ' [Revertido]" leads to completion.
                If Not Result AndAlso Install.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite Or
                    (Not String.IsNullOrEmpty(Install.Message) AndAlso
                     Install.Message.Contains("[Revertido]")) Then
                    Me.InstallWizardPage.AllowNext = True
                    Me.InstallWizardControl.SelectedPage = Me.CompletionWizardPage1
                End If
            End If
        End If
    End Sub

#End Region

#Region "Events"

    Private Sub xCNC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The designer texts of the wizard and labels act as templates. "Producto" is
            ' replaced, and the {0} and {1} placeholders in the labels receive name and version.
            Me.Text = String.Format("{0}{1} [{2}]", "Asistente de Instalación ", SatelliteName, SatelliteVersion)
            Me.InstallWizardControl.Text = Me.InstallWizardControl.Text.Replace("Producto", String.Format("{0} [{1}]", SatelliteName, SatelliteVersion))

            Me.FormNameBarStaticItem.Caption = Me.Name
            InstallWizardControl.NextText = "Instalar"

            WelcomeLabelControl.Text = String.Format(WelcomeLabelControl.Text, SatelliteName)
            CompletationLabelControl.Text = String.Format(CompletationLabelControl.Text, SatelliteName, SatelliteVersion)

            ' When either value is empty, the exception jumps to the Catch below, so the callback,
            ' splash, verify table and backup settings are never set up.
            If String.IsNullOrEmpty(SatelliteName) OrElse
                String.IsNullOrEmpty(SatelliteVersion) Then
                Throw New Exception("No se recibieron el satelite y version a instalar.")
            End If
            Me.InstalProcess.CallBack = New BackgroundTask.CLS_BackgroundCallBack

            ' Every response from verification and installation threads reaches the form through
            ' this one handler.
            AddHandler Me.InstalProcess.CallBack.GralCallBack, AddressOf CallBack_GralCallBack
            LoadingSplash = New PROCNASA.Controls.CTRL_LoadingSplash(Me, PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.LoadingIndeterminated, DevExpress.Utils.HorzAlignment.Default)
            ' Hands this form's image collection to the shared CLS_Process member before any step
            ' table is filled or updated.
            CLS_Process.StatusImageCollection = StatusImageCollection
            DTVerify = CLS_Process.FillDefaultStepsVerify
            VerifyGridControl.DataSource = DTVerify

            '------------ OBTENER FRECUENCIA DE BACKUP
            Dim ConfigEstuderColl = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
            If ConfigEstuderColl IsNot Nothing Then
                ' Sets the backup default from the configured frequency: None turns it off, All
                ' turns it on, and Daly turns it on unless a backup of the project database
                ' already happened today. Any other value leaves the defaults untouched.
                Select Case ConfigEstuderColl.BackupFrecuency
                    Case CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo.backupsFrecuency.None
                        ' doBackup is set alongside the checkbox because CheckedChanged does not
                        ' fire when the checked state stays the same.
                        doBackupCheckEdit.Checked = False
                        InstalProcess.doBackup = False
                    Case CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo.backupsFrecuency.All
                        doBackupCheckEdit.Checked = True
                        InstalProcess.doBackup = True
                    Case CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo.backupsFrecuency.Daly
                        Dim licSvcClient As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        licSvcClient.LicenseServiceActive()
                        ' Only the date parts are compared, so a backup at any time today counts
                        ' and a backup yesterday at 23:59 does not.
                        If SqlHelper.VerifyLastBackup(licSvcClient.GetProject(CInt(CONFIG.ProjectCode)).EbookDatabase).Date = DateTime.Now.Date Then
                            doBackupCheckEdit.Checked = False
                            InstalProcess.doBackup = False
                        Else
                            doBackupCheckEdit.Checked = True
                            InstalProcess.doBackup = True
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xCNC270010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub WelcomeWizardPage1_PageCommit(sender As Object, e As EventArgs) Handles WelcomeWizardPage1.PageCommit
        Try
            InstallWizardControl.NextText = "Instalar"
            InstallWizardControl.FinishText = "Finalizar"
            ' Once verification starts, the user cannot go back to the welcome page.
            VerifyWizardPage.AllowBack = False
            InstalProcess.ProyectINFOInstall = Me.ProyectName
            ' Results come back as PROGRESS_REQUIREMENT responses carrying StatusVerifyStep
            ' objects, which fill DTVerify.
            InstalProcess.CallBack.RunMethod(New Threading.Thread(AddressOf VerificationRequirement))
        Catch ex As Exception
            InstallWizardPage.AllowCancel = True
            MessageBox.Show(String.Format("WelcomeWizardPage1_PageCommit: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CompletionWizardPage1_PageCommit(sender As Object, e As EventArgs) Handles CompletionWizardPage1.PageCommit
    End Sub

    Private Sub InstallWizardControl_CancelClick(sender As Object, e As ComponentModel.CancelEventArgs) Handles InstallWizardControl.CancelClick
        Try
            ' The wizard's own cancel is always suppressed. Closing or aborting is decided
            ' explicitly below.
            e.Cancel = True
            If Me.IsProcessing Then
                If MessageBox.Show("El proceso de instalación está en curso, esta seguro que desea cancelarlo." & vbCrLf &
                                "Terminado el paso actual se revertira los cambios y a continuación se cerrará el asistente.",
                                "Confirmacion de cancelacion.",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    Me.isCancelled = True
                    InstallWizardPage.AllowCancel = False
                    ' After the abort, isCancelled makes the ERROR branch stay silent and lets
                    ' StatusStep move to the completion page.
                    InstalProcess.CallBack.Abort()
                End If
            Else
                ' Outside an installation, cancelling closes the form, and also NameForm when
                ' EnableForm is set.
                If EnableForm AndAlso NameForm IsNot Nothing Then
                    NameForm.Close()
                End If
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("InstallWizardControl_CancelClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub xCNC270010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Dim pr As Object = New Process
            ' The searched process name is ChkEspirit for the Espirit satellite, and the satellite
            ' name itself otherwise.
            Dim procname As String = IIf(SatelliteName = "Espirit", "ChkEspirit", SatelliteName)
            Dim processes() As Process
            processes = System.Diagnostics.Process.GetProcesses()
            For Each pr In processes
                If pr.ProcessName = procname Then
                End If
            Next
        Catch ex As Exception
            Console.WriteLine(String.Format("xCNC270010_FormClosing: {0}", ex.Message))
        End Try
    End Sub

    Private Sub VerifySimpleButton_Click(sender As Object, e As EventArgs) Handles VerifySimpleButton.Click
        Try
            ' A new verification starts only when no thread was created yet or the last one has
            ' ended, so two checks never run at once. OrElse avoids reading IsAlive on Nothing.
            If IsNothing(InstalProcess.CallBack.ThreadToRun) OrElse Not InstalProcess.CallBack.ThreadToRun.IsAlive Then
                InstalProcess.CallBack.RunMethod(New Threading.Thread(AddressOf VerificationRequirement))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifySimpleButton_Click: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub VerifyWizardPage_PageCommit(sender As Object, e As EventArgs) Handles VerifyWizardPage.PageCommit
        Try
            ' The prompt appears only for a full install with backup enabled and a backupSize of
            ' at least 5. For example, 7 asks the user while 4 proceeds silently.
            If InstalProcess.doBackup AndAlso Not Me.OnlyUpdateDlls AndAlso InstalProcess.backupSize >= 5 Then
                If MessageBox.Show(String.Format("El respaldo de la base de datos ocupara {0} Gigabytes, ¿Desea realizar el respaldo?", Me.InstalProcess.backupSize), "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = _
                                    Windows.Forms.DialogResult.No Then
                    InstalProcess.doBackup = False
                End If
            End If
            IsProcessing = True
            Me.InstallWizardControl.NextText = "Siguiente"
            ' The step table is built after the backup decision so its rows match the final
            ' doBackup and OnlyUpdateDlls flags.
            DtInstall = CLS_Process.FillDefaultSteps(Me.OnlyUpdateDlls, InstalProcess.doBackup)

            ProcessGridControl.DataSource = DtInstall
            ' Next stays disabled until a FINISHED response or the completed DeleteZip step
            ' enables it.
            Me.InstallWizardPage.AllowNext = False
            InstalProcess.CallBack.RunMethod(New Threading.Thread(AddressOf InstallSatellite))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InstallWizardControl_SelectedPageChanging(sender As Object, e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles InstallWizardControl.SelectedPageChanging
        Try
            ' Leaving for the page at index 2 after a failed or unfinished verification requires
            ' confirmation, and answering No keeps the wizard where it is.
            If e.Page.Equals(InstallWizardControl.Pages(2)) AndAlso Not verifyOK Then
                If MessageBox.Show("La verificacion no termino correctamente. ¿Desea continuar apesar de ello?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) =
                    Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InstallWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles InstallWizardPage.PageValidating
        Try
            Me.CompletionWizardPage1.AllowCancel = False
            ' When the run did not succeed, the label's text is replaced with a cancelled or
            ' incomplete heading. The size and br tags are markup for the label.
            If Not Result Then
                Dim Saludo As String = String.Empty
                If isCancelled Then
                    Saludo = "<size=12>Instalación cancelada.<br><size=8>El proceso de instalación de {0}, fue interrumpido por el usuario <br>a continuación se muestra un resumen de las acciones realizadas."
                Else
                    Saludo = "<size=12>Instalación incompleta.<br><size=8>El proceso de instalación de {0}, no se pudo completar correctamente <br>a continuación se muestra un resumen de las acciones realizadas.  "
                End If
                CompletationLabelControl.Text = String.Format(Saludo, SatelliteName)
            End If
            If File.Exists(PathLogFile) Then
                ' Appends two line breaks, a "Procesos realizados" heading, another break and
                ' every log line joined by CRLF. A two-line log therefore adds the heading
                ' followed by those two lines.
                CompletationLabelControl.Text = String.Format("{0} {1}{1}Procesos realizados{1}{2}", CompletationLabelControl.Text, vbCrLf, String.Join(vbCrLf, File.ReadAllLines(PathLogFile)))
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub CallBack_GralCallBack(sender As Object, e As BackgroundTask.CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "BEGIN"
                    bEnableEvents = False
                Case "PROGRESS"
                    If Not IsNothing(e.Response.Obj) Then
                        Dim DBEI As CLS_SatelliteInstaller.StatusStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusStep)

                        If DBEI IsNot Nothing Then
                            Dim StrFilter As String = String.Empty

                            ' Installation rows are found through stepInstall, so a BackupDB
                            ' report updates the row filtered by ID=5.
                            Dim vlb As Integer = stepInstall(DBEI)

                            StrFilter = String.Format("{0}={1}", "ID", vlb)
                            Dim drGrid() As DataRow = DtInstall.Select(StrFilter)
                            If drGrid IsNot Nothing AndAlso drGrid.Count > 0 Then

                                Dim dr As DataRow = drGrid(0)
                                dr.BeginEdit()
                                dr.Item("Estatus") = CLS_Process.GetImageFromCollection(DBEI.Status)
                                ' Negative progress values keep the row's previous progress, and a
                                ' Nothing message keeps its previous text.
                                If DBEI.ProgressAmount >= 0 Then
                                    dr.Item("Proceso") = DBEI.ProgressAmount
                                End If
                                If DBEI.Message IsNot Nothing Then
                                    dr.Item("Mensaje") = DBEI.Message
                                End If
                                dr.EndEdit()
                            End If
                            ' StatusStep runs even when no grid row matched, so navigation still
                            ' follows every report.
                            Me.StatusStep(DBEI)
                        End If
                    End If
                Case "PROGRESS_REQUIREMENT"
                    If Not IsNothing(e.Response.Obj) Then

                        Dim DBEV As CLS_SatelliteInstaller.StatusVerifyStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusVerifyStep)

                        If DBEV IsNot Nothing Then
                            Dim StrFilter As String = String.Empty

                            ' Verification steps use their enum value directly as the row ID in
                            ' DTVerify.
                            Dim vlb As Integer = CInt(DBEV.CurrentStep)

                            StrFilter = String.Format("{0}={1}", "ID", vlb)
                            Dim drGrid() As DataRow = DTVerify.Select(StrFilter)
                            If drGrid IsNot Nothing AndAlso drGrid.Count > 0 Then

                                Dim dr As DataRow = drGrid(0)
                                dr.BeginEdit()
                                dr.Item("Estatus") = CLS_Process.GetImageFromCollection(DBEV.Status)
                                dr.Item("Mensaje") = DBEV.Message.Trim
                                dr.EndEdit()
                            End If
                            ' Only the Dependence step controls Next. An error there offers to
                            ' install the dependency or close the wizard. Any other result enables
                            ' Next, and Completed jumps straight to the install page. Every other
                            ' verification step disables Next while it reports.
                            If DBEV.CurrentStep = CLS_Process.VerifySteps.Dependence Then
                                If DBEV.Status = CLS_Process.StatusStepType._Error Then
                                    VerifyWizardPage.AllowNext = False

                                    If MessageBox.Show(DBEV.Message, "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) =
                                        Windows.Forms.DialogResult.OK Then
                                        Dim InstanceProcess As New CLS_SatelliteInstaller.CLS_Processes
                                        ' The wizard is hidden, not closed, and passed to
                                        ' InstallDependency together with the project and the
                                        ' missing product's name.
                                        Me.Hide()
                                        InstanceProcess.InstallDependency(ProyectName, DBEV.ProductName, Me, True)
                                    Else
                                        MessageBox.Show("Instalación cancelada, A continuación se cerrará el proceso de instalación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Me.Close()
                                    End If
                                Else
                                    VerifyWizardPage.AllowNext = True
                                    If DBEV.Status = CLS_Process.StatusStepType._Completed Then
                                        InstallWizardControl.SelectedPage = Me.InstallWizardPage
                                    End If
                                End If
                            Else
                                VerifyWizardPage.AllowNext = False
                            End If
                        End If
                    End If
                Case "ERROR"
                    bEnableEvents = True
                    ' If coalesces a Nothing StrValue to an empty string so Contains can run.
                    ' Responses mentioning "Subproceso anulado", and any error after a cancel,
                    ' skip the message and page change.
                    If Not If(e.Response.StrValue, String.Empty).Contains("Subproceso anulado") AndAlso
                        Not Me.isCancelled Then
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        InstallWizardPage.AllowCancel = False
                        Me.InstallWizardControl.SelectedPage = CompletionWizardPage1
                    End If
                    ' The splash is hidden on ERROR and FINISHED regardless of which branch ran
                    ' above.
                    LoadingSplash.Hide()
                Case "FINISHED"
                    bEnableEvents = True
                    InstallWizardPage.AllowNext = True
                    LoadingSplash.Hide()
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub doBackupCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles doBackupCheckEdit.CheckedChanged
        Try
            ' Keeps the installer's backup flag in step with the checkbox whenever the user
            ' changes it, before the verify page is committed.
            InstalProcess.doBackup = doBackupCheckEdit.Checked
        Catch ex As Exception
            MessageBox.Show(String.Format("doBackupCheckEdit_CheckedChanged: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

    Private Sub InstallWizardControl_Click(sender As Object, e As EventArgs) Handles InstallWizardControl.Click

    End Sub
End Class
End Namespace
