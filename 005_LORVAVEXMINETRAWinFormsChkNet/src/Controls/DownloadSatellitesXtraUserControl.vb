' Shows the predefined programs (satellites) available to the current project in a grid, and lets
' the user install, update, uninstall and register serial keys for them, or open each program's
' information page. On the first Load, LoadData binds the product list to the grid.
' GetActualAssemblies then marks installed and updatable rows from the satellites registered
' through CLS_SatelliteBAL, and GetActualSerialKeys fills the key column. Every click handler
' checks bEnableEvents, clears it on entry and restores it in Finally, so clicks that arrive while
' a dialog is open are ignored. Updating the row named "Minetra" takes its own route: a worker
' thread downloads a newer ChkVersion and reports each step through CallBack events to
' CallBack_GralCallBack, which then launches ChkVersion.exe.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.IO
Imports LORVAVEX.PROCNASA.Controls
Imports System.Threading
Imports System.Net
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports Ionic.Zip
Imports System.ComponentModel

Namespace Controls
''' <summary>
''' Control que muestra los programas predefinidos (satelites) disponibles para el proyecto
''' </summary>
Public Class DownloadSatellitesXtraUserControl
    Inherits XtraUserControl

#Region "Private Properties"
    ''' <summary>
    ''' The Load handler runs its body only while this is True and sets it to False straight away,
    ''' so LoadData runs once per control instance.
    ''' </summary>
    Private bStart As Boolean = True
    ''' <summary>
    ''' Reentrancy guard shared by every click handler, by Load and by the background update. The
    ''' BEGIN step clears it and the ERROR and FINISHED steps set it again, so grid clicks are
    ''' ignored while ChkVersion is being updated.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Decrypted from an embedded resource when the control is constructed.
    ''' RegisterSerialKeyRepositoryItemHyperLinkEdit_Click passes it as ProductUrl to the serial-key
    ''' dialog.
    ''' </summary>
    Private urlCompararLicencias As String = CLS_Encryption.AES256_Decrypt(My.Resources.Clave3)
    ''' <summary>
    ''' Decrypted when the control is constructed. UpdateChkVersion downloads the ChkVersion zip
    ''' package from this address.
    ''' </summary>
    Private UrlChkVersion As String = CLS_Encryption.AES256_Decrypt(My.Resources.Clave6)
    ''' <summary>
    ''' Decrypted when the control is constructed. GetLastChkVersion downloads the text file whose
    ''' first line holds the latest ChkVersion version from this address.
    ''' </summary>
    Private UrlChkVersionTxt As String = CLS_Encryption.AES256_Decrypt(My.Resources.Clave7)
    Public UpdateSatelite As Boolean = False
    ''' <summary>
    ''' RunUpdateMinetra creates a new instance on every run. The worker thread raises GralCallBack
    ''' through it, and that is how CallBack_GralCallBack receives the progress steps.
    ''' </summary>
    Private CallBack As CLS_BackgroundCallBack
    ''' <summary>
    ''' <see cref="LoadingSplash"/>
    ''' </summary>
    Private LoadingSplash As CTRL_LoadingSplash

    ''' <summary>
    ''' Backing field for Project. While it is Nothing the install and serial-key handlers only show
    ''' a message, and the GetActual methods keep the existing CONFIG instead of reloading it from
    ''' the project.
    ''' </summary>
    Private m_Project As CLS_ProjectInfo

    ''' <summary>
    ''' May be Nothing. The install path creates one and activates it only when a serial key must be
    ''' registered. The serial-key dialogs receive whatever value it holds at that moment.
    ''' </summary>
    Private _LicenseServiceProxy As CLS_LicenseServiceProxy

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' <see cref="m_Project"/>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Project() As CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property

    ''' <summary>
    ''' <see cref="_LicenseServiceProxy"/>
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            Return _LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            _LicenseServiceProxy = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' <see cref="Project"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Evento que se dispara cuando se inicia la forma
    ''' <see cref="DownloadSatellitesXtraUserControl_Load"/>
    ''' <seealso cref="bStart"/>
    ''' </summary>
    Private Sub DownloadSatellitesXtraUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Load
        ' A second Load event does nothing, because the flag is set to False before any work
        ' starts.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                ' The wait cursor stays on for the whole of LoadData. Finally restores it even
                ' when LoadData fails.
                Me.Cursor = Cursors.WaitCursor
                Try
                    LoadData()
                Catch ex As Exception
                    ' The message is written to the Application event log under the source
                    ' "ChkNet" and also shown to the user. LoadData catches its own exceptions, so
                    ' only failures outside its Try reach this handler.
                    Dim Mssg As String = String.Format("DownloadSatellitesXtraUserControl_Load: {0}", ex.Message)
                    CLS_EventLog.WriteToEventLog(Mssg, "ChkNet", EventLogEntryType.Error, "Application")
                    MessageBox.Show(Mssg)
                Finally
                    ' Clears any status text that was set while the data was loading.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evento que permite descargar un satelite
    ''' <see cref="VerifyRepositoryItemHyperLinkEdit_Click"/>
    ''' <seealso cref="bStart"/>
    ''' <seealso cref="CLS_LicenseServiceProxy"/>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub VerifyRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) _
        Handles VerifyRepositoryItemHyperLinkEdit.Click

        ' Ignores this click while another handler or the background ChkVersion update holds the
        ' guard.
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False

        Try
            Dim bResult As Boolean

            ' Every action below needs a project, because the dialogs and the license calls use
            ' it. Without one the user gets the message in the Else branch.
            If Not Project Is Nothing Then
                If Not SatellitesLayoutView.GetFocusedRow Is Nothing Then

                    ' Chooses the path by the row's installed flag. Installed rows can only be
                    ' updated, and uninstalled rows go through installation.
                    If CBool(SatellitesLayoutView.GetFocusedRowCellValue(IsInstalledLayoutViewColumn)) Then
                        ' HasUpdate is set by GetActualAssemblies only when the installed version
                        ' is lower than the new version. An installed row without it ignores the
                        ' click.
                        If CBool(SatellitesLayoutView.GetFocusedRowCellValue(HasUpdateLayoutViewColumn)) Then
                            'DownloadSatellite
                            SetProgramMessage(
                                String.Format("Ejecutando asistente de actualizacion {0}...",
                                                SatellitesLayoutView.GetFocusedRowCellValue(
                                                    AssemblyNameLayoutViewColumn)))
                            ' The "Minetra" row is not updated through the install dialog; it goes
                            ' to the background ChkVersion updater. The Return still passes
                            ' through Finally, which resets the status text, the cursor and the
                            ' guard.
                            If SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn) = "Minetra" Then
                                RunUpdateMinetra()
                                Return

                            End If
                            Dim oSatelliteBAL = New CLS_SatelliteBAL()

                            Dim SatelliteName As String =
                                    SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                            ' Reads the locally registered record for this program. Its Version is
                            ' compared below with the version offered in the grid.
                            Dim satelliteInfo As CLS_SatelliteInfo = oSatelliteBAL.GetSatellite(SatelliteName)

                            Dim newversion As String = SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn)
                            Dim oldversion As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyVersionLayoutViewColumn)
                            ' If the version offered in the grid equals the registered version,
                            ' only the DLLs are refreshed. For example, grid 2.1.0 and registry
                            ' 2.1.0 give True, while grid 2.1.0 and registry 2.0.0 give a full
                            ' update.
                            Dim IsOnlyUpdateDll As Boolean = String.Equals(newversion, satelliteInfo.Version)
                            ' The update dialog runs modally and receives the project, the program
                            ' name, and the new and old versions. Its Result decides whether the
                            ' row and the registry are changed.
                            Using oInstallEstuCorp As New Forms.xCNC280010()
                                oInstallEstuCorp.ProyectInfo = Project
                                oInstallEstuCorp.SatelliteName = SatelliteName
                                oInstallEstuCorp.SatelliteVersion = newversion
                                oInstallEstuCorp.oldVersion = oldversion
                                oInstallEstuCorp.OnlyUpdateDlls = IsOnlyUpdateDll
                                oInstallEstuCorp.ShowDialog()
                                bResult = oInstallEstuCorp.Result
                            End Using

                            ' After a successful update the row is marked current: the update flag
                            ' and the link text are cleared, and the installed version becomes the
                            ' new one. The new version is then recorded locally with
                            ' RegisterSatellite.
                            If bResult Then
                                SatellitesLayoutView.SetFocusedRowCellValue(HasUpdateLayoutViewColumn, Not bResult)
                                SatellitesLayoutView.SetFocusedRowCellValue(VerifyLayoutViewColumn, "")
                                SatellitesLayoutView.SetFocusedRowCellValue(AssemblyVersionLayoutViewColumn, SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                Dim oSatelliteBAL2 = New CLS_SatelliteBAL()
                                oSatelliteBAL2.RegisterSatellite(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                            End If
                        End If
                    Else
                        ' An installation starts as a DLL-only refresh. It becomes a full
                        ' installation only when the serial-key cell below is empty.
                        Dim IsOnlyUpdateDll As Boolean = True
                        Dim serialkey As String = ""
                        ' This value is the serial-key cell, not a program code.
                        ' GetActualSerialKeys writes either the key or "VERSION DEMO" for every
                        ' registered satellite, so the cell is empty only for programs with no
                        ' local registration.
                        Dim ProgramCode As String = SatellitesLayoutView.GetFocusedRowCellValue(SerialKeyLayoutViewColumn).ToString.Trim()
                        Dim SatelliteName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)

                        If String.IsNullOrEmpty(ProgramCode) Then
                            ' MinetraCorp may be installed in only one project per license, and
                            ' CanInstallMinetraCorp checks this with the license web service. The
                            ' Exit Sub below still runs Finally.
                            If SatelliteName.ToUpper.Equals("MINETRACORP") Then
                                If Not CanInstallMinetraCorp() Then
                                    MessageBox.Show("Solo se permite la instalación de MinetraCorp en un proyecto por licencia.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            End If

                            'No ha realizado el registro del serial key'
                            IsOnlyUpdateDll = False
                            ' If the user cancels this dialog, the whole installation is
                            ' abandoned. If the user presses OK without a valid key, installation
                            ' continues with an empty key, and no key is registered afterwards.
                            Using oSerialCode As New Forms.xCNC250010() With {.LicenseServiceProxy = LicenseServiceProxy}
                                oSerialCode.Text =
                                    String.Format("Instalación de {0}",
                                                  SatellitesLayoutView.GetFocusedRowCellValue(
                                                      AssemblyNameLayoutViewColumn))
                                oSerialCode.InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
                                oSerialCode.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = SatelliteName
                                oSerialCode.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl =
                                    SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn).ToString()

                                If oSerialCode.ShowDialog(FindForm) = DialogResult.OK Then
                                    If oSerialCode.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                                        serialkey = oSerialCode.SerialKey
                                    End If
                                Else
                                    Exit Sub
                                End If
                            End Using

                        End If
                        'DownloadSatellite
                        SetProgramMessage(
                            String.Format("Ejecutando asistente de instalación {0}...",
                                            SatelliteName))

                        ' Lets the status bar repaint with the new message before the modal
                        ' install dialog blocks the UI thread.
                        Application.DoEvents()

                        ' The install dialog receives the project, the program name, the version
                        ' offered in the grid and the DLL-only flag worked out above. Its Result
                        ' drives the steps that follow.
                        Using oInstallEstuCorp As New Forms.xCNC270010()
                            oInstallEstuCorp.ProyectName = Project
                            oInstallEstuCorp.SatelliteName = SatelliteName
                            oInstallEstuCorp.SatelliteVersion =
                                SatellitesLayoutView.GetFocusedRowCellValue(
                                    NewVersionLayoutViewColumn)
                            oInstallEstuCorp.OnlyUpdateDlls = IsOnlyUpdateDll
                            oInstallEstuCorp.ShowDialog()
                            bResult = oInstallEstuCorp.Result
                        End Using
                        ' On success the row is marked installed, its installed version is set to
                        ' the new version, and the program is registered locally with that
                        ' version.
                        If bResult Then
                            SatellitesLayoutView.SetFocusedRowCellValue(IsInstalledLayoutViewColumn, bResult)
                            SatellitesLayoutView.SetFocusedRowCellValue(VerifyLayoutViewColumn, "")
                            SatellitesLayoutView.SetFocusedRowCellValue(AssemblyVersionLayoutViewColumn, SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))

                            Dim oSatelliteBAL = New CLS_SatelliteBAL()
                            oSatelliteBAL.RegisterSatellite(SatellitesLayoutView.GetFocusedRowCellValue(
        AssemblyNameLayoutViewColumn), SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))

                            ' A key entered in the dialog is registered twice: first with the
                            ' license service under the project id, then in the local satellite
                            ' record. The proxy is created and activated only if none was
                            ' supplied.
                            If Not String.IsNullOrEmpty(serialkey) Then
                                If LicenseServiceProxy Is Nothing Then
                                    LicenseServiceProxy = New CLS_LicenseServiceProxy()
                                    LicenseServiceProxy.LicenseServiceActive()
                                End If

                                LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), serialkey)
                                oSatelliteBAL.RegisterSatelliteSerialKey(SatellitesLayoutView.GetFocusedRowCellValue(
                                   AssemblyNameLayoutViewColumn), serialkey)
                            End If

                            'Agrego a registro Minetra Editor de Infraestructura
                            Try
                                Dim LicenseCode As Integer = CInt(CONFIG.ProjectCode)
                                Dim ConfigCorp As CLS_ConfigCorp = CONFIG_CORP
                                ' Reads the "MinetraCorp" configuration section. Its four
                                ' DbMinetra connection values are then copied into the shared
                                ' CONFIG_CORP.
                                ConfigCorp = New CLS_ConfigCorp("MinetraCorp")
                                ConfigCorp.Read()
                                CONFIG_CORP.DbMinetraDataBase = ConfigCorp.DbMinetraDataBase
                                CONFIG_CORP.DbMinetraPassword = ConfigCorp.DbMinetraPassword
                                CONFIG_CORP.DbMinetraServer = ConfigCorp.DbMinetraServer
                                CONFIG_CORP.DbMinetraUser = ConfigCorp.DbMinetraUser

                                ' The product entry in the DbMinetra database is updated only when
                                ' a server is configured. The entry is looked up by program name
                                ' and gets the creation and expiration dates of the local
                                ' satellite record.
                                If Not String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then

                                    Dim oProduct As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL
                                    Dim EntProduct As eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo = oProduct.GetEntityObjectByName(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn))
                                    Dim EntSatelite As CLS_SatelliteInfo = oSatelliteBAL.GetSatellite(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn))
                                    EntProduct.InstallationDate = EntSatelite.CreationDate
                                    EntProduct.ExpirationDate = EntSatelite.ExpirationDate
                                    oProduct.SaveByNameDbMinetra(EntProduct)

                                End If
                            Catch ex As Exception
                                ' Any failure in this block is only written to the console. The
                                ' installation still counts as done and the steps below still run.
                                Console.WriteLine("No se registro el producto en DbMinetra")
                            End Try
                            ' Refreshes the serial-key column so that the new key, or "VERSION
                            ' DEMO", shows for this row before the register link text is set.
                            GetActualSerialKeys()
                            SatellitesLayoutView.SetFocusedRowCellValue(RegisterSerialKeyLayoutViewColumn, "Registrar Serial Key")
                        End If
                    End If
                End If
            Else
                MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
            End If

        Catch ex As Exception
            ' Any other failure is shown with the handler name as a prefix. Finally then restores
            ' the UI state.
            MessageBox.Show(String.Format("VerifyRepositoryItemHyperLinkEdit_Click:{0}", ex.Message))
        Finally
            ' This runs on every exit, including the Exit Sub and Return statements above, so the
            ' guard is never left cleared by this handler.
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Starts the ChkVersion update on a worker thread and returns at once. A new callback and a
    ''' new splash are created for each run, and all further feedback comes from the events the
    ''' worker raises.
    ''' </summary>
    Private Sub RunUpdateMinetra()
        Try
            CallBack = New CLS_BackgroundCallBack
            LoadingSplash = New CTRL_LoadingSplash(FindForm, CTRL_LoadingSplash.eLoadingType.Progress, DevExpress.Utils.HorzAlignment.Default)
            ' The handler is attached to the new callback instance. Each run therefore has its own
            ' subscription, and CallBack then points at the latest instance.
            AddHandler CallBack.GralCallBack, New EventHandler(Of CLS_BackgroundResponse)(AddressOf CallBack_GralCallBack)
            ' UpdateChkVersion runs on a new thread. It reads the CallBack field to raise its
            ' events, so that field must be set before the thread starts.
            CallBack.RunMethod(New Thread(DirectCast(Sub() UpdateChkVersion(), ThreadStart)))

        Catch ex As Exception
            ' Only failures while starting the thread arrive here. They are rethrown with the
            ' method name, and the click handler's Catch shows them.
            Throw New Exception(String.Format("RunUpdateMinetra: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to the steps raised by UpdateChkVersion. In order these are BEGIN, PROGRESS_UPDATE
    ''' steps, then INIT_CHKVERSION on success or ERROR on failure, and finally FINISHED every time.
    ''' </summary>
    Private Sub CallBack_GralCallBack(ByVal sender As Object, ByVal e As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse)

        Try
            Select Case e.Response.StepCustom
                Case "BEGIN"
                    ' BEGIN clears the guard so that grid clicks are ignored until ERROR or
                    ' FINISHED sets it again.
                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor
                    LoadingSplash.Show()

                Case "PROGRESS_UPDATE"
                    ' The caption and the description take the general and the detail message of
                    ' each progress step.
                    LoadingSplash.SetCaption(e.Response.MssgGral)
                    LoadingSplash.SetDescription(e.Response.MssgDet)

                ' Raised only when the check and any download finished without an exception. It
                ' launches the local ChkVersion.exe.
                Case "INIT_CHKVERSION"
                    RunProcessUpdateMinetra()

                ' ERROR hides the splash before showing the message. FINISHED still follows and
                ' repeats the reset, which does no harm.
                Case "ERROR"
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    LoadingSplash.Hide()

                    MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Case "FINISHED"
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    LoadingSplash.Hide()
            End Select

        Catch ex As Exception
            ' Failures while handling a step are shown here instead of being passed back to the
            ' code that raised the event.
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Worker-thread body. It compares the local ChkVersion with the server version and, when the
    ''' server version is newer, downloads, unpacks and copies the package into the application
    ''' folder. Each exception becomes an ERROR step, and FINISHED is always raised last.
    ''' </summary>
    Private Sub UpdateChkVersion()
        Try
            ' BEGIN comes first so that the splash is shown and the guard is cleared before any
            ' slow work starts.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "BEGIN"})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Iniciando proceso", .MssgDet = ""})

            'Se valida la conexión a internet y se detiene el proceso en caso de no tener conexión.
            If Not CLS_ProductsProcess.IsConectedToInternet() Then
                ' Without a connection the method jumps to its Catch, which raises ERROR, and then
                ' FINISHED. INIT_CHKVERSION is skipped, so ChkVersion is not launched.
                Throw New Exception("No se tiene conexión a internet")
            End If

            'Localizamos la carpeta donde estan las actualizaciones de los programas.'
            Dim UserDownloadFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra", "Versions", "Downloads")
            ' The package is downloaded into Minetra\Versions\Downloads under the user's roaming
            ' application data folder and unpacked into a ChkVersion subfolder there.
            Dim UserDownloadUnzipFolder As String = IO.Path.Combine(UserDownloadFolder, "ChkVersion")

            'Obtenemos LAS CARPETAS DONDE ESTAN LOS PROGRAMAS DEL USUARIO, Y DE MINETRA.'
            Dim UserApplicationFolder As String = Application.StartupPath
            Dim ZipFileName As String = "ChkVersion.zip"
            Dim DownloadLastVersionPath As String = IO.Path.Combine(UserDownloadFolder, ZipFileName)

            'Buscamos la última versión del ChkVersion en el servidor de minetra.'
            Dim ChkVersionFromServer As Version = GetLastChkVersion(UserDownloadFolder, CallBack)

            'COMPARA LA VERSION LOCAL DEL CHKVERSION CON LA DEL SERVIDOR'
            Dim asmChkVersion As String = CLS_ProductsProcess.GetAssemblyVersion("ChkVersion.exe")
            ' If the local ChkVersion has no version string, "1.0" is used. For example, local ""
            ' becomes 1.0, and a server 1.2.0 triggers a download; a local version equal to or
            ' above the server version skips straight to INIT_CHKVERSION.
            Dim ChkVersionLocal As New System.Version(If(String.IsNullOrEmpty(asmChkVersion), "1.0", asmChkVersion.Trim))

            '1.- Obtenemos la última versión del chkversion (descargamos el zip con todos los archivos del chkversion).
            If ChkVersionLocal < ChkVersionFromServer Then

                ' Everything up to the copy loop runs only when the server version is newer.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Descargando", .MssgDet = "Descargando complemento por favor espere..."})

                'Evita que se atore el chkversion por si no puede bajar el archivo a la primera.'
                Dim intentos As Integer = 0
                Dim descargaCorrecta As Boolean = False

                ' Makes at most five download attempts and swallows each failure. After the loop
                ' only the existence of the zip decides whether to go on; if all five attempts
                ' fail and no file remains, the exception below is raised.
                While intentos < 5 AndAlso descargaCorrecta = False
                    Try
                        intentos += 1
                        ' Any zip left from a previous attempt or run is deleted first, so an old
                        ' package is never unpacked.
                        If IO.File.Exists(DownloadLastVersionPath) Then
                            IO.File.Delete(DownloadLastVersionPath)
                        End If

                        If intentos > 1 Then
                            ' The retry counter shown is one less than the attempt number: attempt
                            ' 2 shows "Reintento de descarga 1" and attempt 5 shows 4.
                            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = String.Format("Reintento de descarga {0}", intentos - 1), .MssgDet = "Descargando complemento por favor espere..."})
                        End If

                        Dim UrlFile As System.Uri = New Uri(UrlChkVersion)
                        Dim myWebClientUp As System.Net.WebClient = New System.Net.WebClient()
                        ' A new WebClient with fixed network credentials is built on every
                        ' attempt.
                        Dim myCredential As System.Net.NetworkCredential = New System.Net.NetworkCredential("<USER>", "<PASSWORD>")
                        myWebClientUp.Credentials = myCredential
                        myWebClientUp.DownloadFile(UrlFile, DownloadLastVersionPath)
                        descargaCorrecta = True
                    Catch ex As Exception
                    End Try
                End While

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Descomprimiendo", .MssgDet = "Descomprimiendo complemento de actualización"})
                If IO.File.Exists(DownloadLastVersionPath) Then
                    ' Existing files in the extraction folder are overwritten silently, so
                    ' leftovers from an earlier run cannot block the extraction.
                    Using zip As ZipFile = ZipFile.Read(DownloadLastVersionPath)
                        zip.ExtractAll(UserDownloadUnzipFolder, ExtractExistingFileAction.OverwriteSilently)
                        zip.Dispose()
                    End Using
                Else
                    Throw New Exception("No se encontro la actualizacion del chkversion")
                End If

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Actualizando archivos", .MssgDet = "Actualizando los archivos locales"})
                'Instalamos la actualizacion en la carpeta donde está la versión anterior'
                Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(UserDownloadUnzipFolder)

                ' Only the top-level extracted files are copied. A file whose name contains
                ' "chkversion" (any case) replaces the file already there; any other file is moved
                ' only if missing and is otherwise discarded. For example, ChkVersion.exe is
                ' replaced, and a shared DLL that is already present is kept.
                For Each fi As IO.FileInfo In di.GetFiles()
                    Dim FullReplaceFile As String = IO.Path.Combine(UserApplicationFolder, fi.Name)

                    If fi.Name.ToLower.Contains("chkversion") AndAlso IO.File.Exists(FullReplaceFile) Then
                        IO.File.Delete(FullReplaceFile)
                    End If
                    If Not IO.File.Exists(FullReplaceFile) Then
                        IO.File.Move(fi.FullName, FullReplaceFile)
                    Else
                        IO.File.Delete(fi.FullName)
                    End If
                Next
                ' The extraction folder is deleted recursively, together with any subfolders the
                ' loop did not touch.
                di.Delete(True)
            End If

            ' Also raised when no download was needed, so ChkVersion runs after every check that
            ' did not fail.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "INIT_CHKVERSION"})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgGral = ex.Message})
        Finally
            ' Raised after both INIT_CHKVERSION and ERROR, so the splash and the guard are always
            ' reset.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the version text file into DownloadFolder and returns its first line as a Version.
    ''' The callback is used only to report progress, and every failure is rethrown with the method
    ''' name.
    ''' </summary>
    Private Function GetLastChkVersion(ByVal DownloadFolder As String, ByRef ResponseCallBack As CLS_BackgroundCallBack) As Version

        Try
            ResponseCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Buscando actualización", .MssgDet = "Verificando existencia de actualizaciones..."})

            'Evita que se atore el chkversion por si no puede bajar el archivo a la primera.'
            Dim intentos_txt As Integer = 0
            Dim descargaCorrecta_txt As Boolean = False
            'Descargamos el archivo ChkVersion.txt donde tiene la última versión del chkversion'
            Dim DestinationFile As String = IO.Path.Combine(DownloadFolder, "ChkVersion.txt")

            ' Uses the same five-attempt loop as the package download. A stale text file is
            ' deleted before each attempt, so an old version number is never read.
            While intentos_txt < 5 AndAlso descargaCorrecta_txt = False
                Try
                    intentos_txt += 1

                    If IO.File.Exists(DestinationFile) Then
                        IO.File.Delete(DestinationFile)
                    End If

                    If intentos_txt > 1 Then
                        ResponseCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = String.Format("Reintento de verificación {0}", intentos_txt - 1), .MssgDet = "Verificando actualización..."})
                    End If

                    Dim UrlFile As System.Uri = New Uri(UrlChkVersionTxt)
                    Dim myWebClientUp As System.Net.WebClient = New System.Net.WebClient()
                    Dim myCredential As System.Net.NetworkCredential = New System.Net.NetworkCredential("<USER>", "<PASSWORD>")
                    myWebClientUp.Credentials = myCredential
                    myWebClientUp.DownloadFile(UrlFile, DestinationFile)
                    descargaCorrecta_txt = True
                Catch ex As Exception
                End Try
            End While

            ' If every attempt failed, the version is taken as "1.0", which is never above the
            ' local default of 1.0, so no update happens. An empty file makes the index (0) throw,
            ' and text that is not a version makes the Version constructor throw.
            Dim strVersion As String = If(IO.File.Exists(DestinationFile), IO.File.ReadAllLines(DestinationFile)(0), "1.0")
            Return New System.Version(strVersion)
        Catch ex As Exception
            ' UpdateChkVersion turns this exception into an ERROR step.
            Throw New Exception(String.Format("GetLastChkVersion: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Starts the local ChkVersion.exe without waiting for it. Disposing the Process object at End
    ''' Using releases the handle but does not stop the started program.
    ''' </summary>
    Private Sub RunProcessUpdateMinetra()
        Using myProcess As New Process()
            ' The executable path is built from the application startup folder. The working
            ' directory below comes from the current directory, which may be different.
            Dim myInfo As New IO.FileInfo(String.Format("{0}\{1}", IO.Path.GetFullPath(Application.StartupPath), "ChkVersion.exe"))
            Dim ProcessInfo As New ProcessStartInfo()
            ProcessInfo.FileName = myInfo.ToString()
            ProcessInfo.WorkingDirectory = Environment.CurrentDirectory
            ' The arguments are "1 0" followed by the new version from the focused row. For
            ' example, a new version of 3.4.0 gives "1 0 3.4.0".
            ProcessInfo.Arguments = String.Format("1 0 {0}", SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
            myProcess.StartInfo = ProcessInfo

            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.RedirectStandardOutput = True
            'Arranca '
            myProcess.Start()
        End Using

    End Sub

    ''' <summary>
    ''' Valida si puede instalar MinetraCorp en el proyecto.
    ''' </summary>
    ''' <returns></returns>
    Private Function CanInstallMinetraCorp() As Boolean
        ' Returns True only when the license service answers without a fault and its result has no
        ' Server column. An empty answer returns False; a fault, a failed call or a non-numeric
        ' license code ends in the empty Catch, and the function then returns the Boolean default,
        ' False.
        Try
            Dim LicenseCode As Integer = CInt(CONFIG.LicenseCode)

            ' Calls the GetDbMinetraConnection SOAP operation with the project's license code as
            ' LicenseId.
            Dim oSoap As New Procnasa.BusinessLayer.CLS_WebService.SOAP("http://licensing.example/DbService/service.asmx")

            Dim oInfo As New Procnasa.BusinessLayer.CLS_WebService.SOAP.WsRequestInfo

            With oInfo
                .SoapAction = "http://tempuri.org/GetDbMinetraConnection"
                .MethodName = "GetDbMinetraConnection"

                .Params = New Dictionary(Of String, String)
                .Params.Add("LicenseId", CStr(LicenseCode))
            End With

            Dim oResult As Procnasa.BusinessLayer.CLS_WebService.SOAP.WsResponseInfo = oSoap.Invoke(oInfo)

            ' With no response, or an empty one, the function returns False, so the install path
            ' refuses to install.
            If oResult Is Nothing OrElse String.IsNullOrWhiteSpace(oResult.ResponseString) Then
                Return False
            End If

            ' A service fault is turned into an exception. The empty Catch swallows it and the
            ' function ends with False.
            If Not oResult.ResponseExceptionInfo Is Nothing Then
                Throw New Exception(String.Format("{0}. {1}", oResult.ResponseExceptionInfo.Status, oResult.ResponseExceptionInfo.Message))
            Else
                Using oResponseString As New DataSet

                    Using reader As IO.StringReader = New IO.StringReader(oResult.ResponseString)
                        oResponseString.ReadXml(reader)
                    End Using

                    ' A Server column in GetDbMinetraConnectionResult means a DbMinetra connection
                    ' already exists for this license. Installing in another project is then
                    ' refused.
                    If Not oResponseString Is Nothing AndAlso oResponseString.Tables.Contains("GetDbMinetraConnectionResult") AndAlso oResponseString.Tables("GetDbMinetraConnectionResult").Columns.Contains("Server") Then
                        Return False
                    End If
                End Using
            End If

            ' Reached only when the response was parsed and carried no Server column.
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Sub MoreInfoUrlRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) _
        Handles MoreInfoUrlRepositoryItemHyperLinkEdit.Click
        ' Uses the same guard as the other handlers, so opening a page cannot overlap an install
        ' or an update.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' This notice appears before the row and the URL are checked, so it is shown even
                ' when nothing is opened.
                MessageBox.Show("Redireccionando a pagina web")

                If Not SatellitesLayoutView.GetFocusedRow Is Nothing _
                    AndAlso Not String.IsNullOrEmpty(
                        SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)) Then
                    SetProgramMessage("Abriendo pagina web...")
                    ' Passes the row's URL to Process.Start, which opens it in whatever program
                    ' the system has registered for it.
                    Process.Start(SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn))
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

    ''' <summary>
    ''' Evento que permite registrar el serial key de un satelite
    ''' <see cref="RegisterSerialKeyRepositoryItemHyperLinkEdit_Click"/>
    ''' <seealso cref="bStart"/>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RegisterSerialKeyRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) _
        Handles RegisterSerialKeyRepositoryItemHyperLinkEdit.Click

        ' Registers a serial key for the focused satellite through the registration dialog, then
        ' refreshes the key column.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim editor As HyperLinkEdit = TryCast(sender, HyperLinkEdit)

                ' Clicking a link cell that has no text does nothing. The Return still runs
                ' Finally, which restores the guard.
                If editor IsNot Nothing AndAlso String.IsNullOrEmpty(editor.EditValue) Then Return

                If Not Project Is Nothing Then
                    If Not SatellitesLayoutView.GetFocusedRow Is Nothing Then
                        Dim serialkey As String =
                                SatellitesLayoutView.GetFocusedRowCellValue(SerialKeyLayoutViewColumn).ToString.Trim()

                        SetProgramMessage(
                            String.Format("Ejecutando el registro de serial key de {0}...",
                                            SatellitesLayoutView.GetFocusedRowCellValue(
                                                AssemblyNameLayoutViewColumn)))

                        ' The property assignments after the initializer repeat the initializer
                        ' values, except ProductUrl. Because the later assignment wins, the dialog
                        ' gets urlCompararLicencias and not the row's information URL.
                        Using oSerialCode As New Forms.xCNC240010() With {
                            .ProjectId = Project.Id,
                            .ProgramCode = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn),
                            .LicenseServiceProxy = LicenseServiceProxy,
                            .ProductUrl = SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)}

                            oSerialCode.ProjectId = Project.Id
                            oSerialCode.ProgramCode = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                            oSerialCode.LicenseServiceProxy = LicenseServiceProxy
                            oSerialCode.ProductUrl = urlCompararLicencias


                            ' Only OK counts as a successful registration. The key column is then
                            ' reloaded from the local records and the link text is cleared.
                            If oSerialCode.ShowDialog(FindForm) = DialogResult.OK Then
                                GetActualSerialKeys()
                                SatellitesLayoutView.SetFocusedRowCellValue(
                                    RegisterSerialKeyLayoutViewColumn, "")

                                MessageBox.Show("Serial Key registrado correctamente.", "Informacion",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End Using
                    End If
                Else
                    MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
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

    ''' <summary>
    ''' Evento que permite desinstalar un satelite
    ''' <see cref="UninstallRepositoryItemHyperLinkEdit_Click"/>
    ''' <seealso cref="bStart"/>
    ''' <seealso cref="CLS_SatelliteBAL"/>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UninstallRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) _
        Handles UninstallRepositoryItemHyperLinkEdit.Click

        ' Removes a registered satellite after the user confirms, then reloads the whole grid.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim editor As HyperLinkEdit = TryCast(sender, HyperLinkEdit)

                ' Clicking a link cell that has no text does nothing, as in the serial-key
                ' handler.
                If editor IsNot Nothing AndAlso String.IsNullOrEmpty(editor.EditValue) Then Return

                Dim SatelliteName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                SetProgramMessage("Revisamos que el programa ya esté instalado...")

                Dim oSatelliteBAL = New CLS_SatelliteBAL()
                ' Only locally registered satellites can be uninstalled. For an unregistered
                ' program the click ends without any message.
                Dim satelliteInfo As CLS_SatelliteInfo = oSatelliteBAL.GetSatellite(SatelliteName)

                If Not satelliteInfo Is Nothing Then
                    If MessageBox.Show(String.Format("¿Confirma que desea desinstalar {0}?", SatelliteName), "Pregunta",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        SetProgramMessage(String.Format("Desinstalando {0}...", SatelliteName))

                        ' UnistallSatellite either returns True or throws, so this reload runs
                        ' after every completed uninstall. LoadData rebinds the grid, so all flags
                        ' are worked out again from the data.
                        If UnistallSatellite(satelliteInfo) Then
                            LoadData()
                            MessageBox.Show("Programa predefinido desinstalado correctamente.", "Información",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("UninstallRepositoryItemHyperLinkEdit_Click: {0}", ex.Message), "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' <see cref="SetProgramMessage"/>
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Private Sub SetProgramMessage(ByVal Message As String)
        ' The status text is shown only when the control sits on an eBookGeneralRibbonForm. On any
        ' other form, or with no form, the call does nothing.
        Dim owner As eBookGeneralRibbonForm = TryCast(Me.FindForm(), eBookGeneralRibbonForm)

        If Not owner Is Nothing Then
            owner.SetProgramMessage(Message)
        End If
    End Sub
    ''' <summary>
    ''' Metodo que carga los datos en la lista
    ''' <see cref="LoadData"/>
    ''' <seealso cref="LoadingSplash"/>
    ''' <seealso cref="SatellitesGridControl"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadData()
        ' Rebinds the grid, then marks assemblies and serial keys. The order matters because both
        ' methods walk the rows of the newly bound data source.
        Try
            ' Loads data only when a system connection string is set and the database answers.
            ' Otherwise the grid keeps whatever it showed before.
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) AndAlso SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                Me.SatellitesGridControl.DataSource = CLS_ProductsProcess.getProductos()

                GetActualAssemblies()
                GetActualSerialKeys()
            End If
        Catch ex As Exception
            ' Errors are shown and not rethrown, so the caller's own Catch never sees them.
            MessageBox.Show(String.Format(String.Format("LoadData:{0}", ex.Message)))
        End Try
    End Sub

    ''' <summary>
    ''' Metodo que obtiene los ensamblados relacionados con los satelites y
    ''' los relaciona con los que se tienen en la tabla
    ''' <see cref="GetActualAssemblies"/>
    ''' <seealso cref="SatellitesLayoutView"/>
    ''' <seealso cref="AssemblyNameLayoutViewColumn"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetActualAssemblies()
        ' Matches every registered satellite to its grid row and sets that row's server version,
        ' installed flag, expiration text and update flag. A separate pass handles the "Minetra"
        ' row.
        Dim blProject As CLS_Project
        Try
            blProject = New CLS_Project

            ' Reloads the shared CONFIG from the current project before any satellite query.
            ' Without a project the existing CONFIG is kept.
            If Not Project Is Nothing Then
                CONFIG = blProject.GetConnectionStringsObject(Project)
            End If

            If Not CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) AndAlso Not SatellitesGridControl.DataSource Is Nothing AndAlso
               Not Project Is Nothing Then
                ' Sección para verificar los satelites

                Dim oSatellitesBAL2 = New CLS_SatelliteBAL()
                Dim lsSatellite = oSatellitesBAL2.GetSatellites()
                ' Rows are matched by trimmed name without regard to case. Each satellite updates
                ' only the first row that matches.
                If Not lsSatellite Is Nothing AndAlso lsSatellite.Count > 0 Then
                    For Each oSatellite As CLS_SatelliteInfo In lsSatellite
                        If Not oSatellite Is Nothing Then
                            For i As Integer = 0 To SatellitesLayoutView.RowCount - 1 Step 1
                                If String.Compare(SatellitesLayoutView.GetDataRow(i)(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim.ToUpper, oSatellite.ProgramCode.Trim.ToUpper, True) = 0 Then
                                    ' The server version column shows the version that is
                                    ' registered locally for this satellite.
                                    SatellitesLayoutView.SetRowCellValue(i, ServerVersionLayoutViewColumn, oSatellite.Version)
                                    'Si no tiene informadas las versiones significa que no está instalado'

                                    If Not String.IsNullOrEmpty(SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName).ToString) Then
                                        ' A row counts as installed only when its own
                                        ' installed-version cell is not empty.
                                        SatellitesLayoutView.SetRowCellValue(i, IsInstalledLayoutViewColumn, True)

                                        If Not String.IsNullOrEmpty(oSatellite.SerialKey) Then
                                            ' The expiration date is shown only for satellites
                                            ' that have a serial key, in the short date format of
                                            ' the current culture.
                                            SatellitesLayoutView.SetRowCellValue(i, ExpirationDateLayoutViewColumn, String.Format("Expira: {0}", oSatellite.ExpirationDate.ToShortDateString))
                                        End If

                                        ' Identical version strings never set the update flag.
                                        ' Otherwise both strings are compared as Version values,
                                        ' so 1.2 against 1.10 counts as older, which a plain text
                                        ' comparison would not give.
                                        If String.Compare(SatellitesLayoutView.GetDataRow(i)(NewVersionLayoutViewColumn.FieldName).ToString.Trim, SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim, True) = 0 Then
                                        Else
                                            ' A version string that cannot be parsed throws here.
                                            ' The method's Catch then shows the error, and the
                                            ' rows after this one are not processed.
                                            Dim version As New System.Version(SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim)
                                            Dim newVersion As New System.Version(SatellitesLayoutView.GetDataRow(i)(NewVersionLayoutViewColumn.FieldName).ToString.Trim)
                                            If version < newVersion Then
                                                SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)
                                            End If
                                        End If
                                    End If
                                    ' Stops at the first matching row, so if a name appears twice
                                    ' only its first row is updated.
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
                ' The "Minetra" row is always marked installed, and its server version comes from
                ' EstuderVersion.
                For i As Integer = 0 To SatellitesLayoutView.RowCount - 1 Step 1
                    If String.Compare(SatellitesLayoutView.GetDataRow(i)(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim.ToUpper, "Minetra".Trim.ToUpper, True) = 0 Then
                        SatellitesLayoutView.SetRowCellValue(i, IsInstalledLayoutViewColumn, True)
                        Dim oMinetraComponentsBAL As New CoreFoundation.Estuder.DataLayer.CLS_ProductInfo
                        Dim strServerVersion As String = oMinetraComponentsBAL.GetEntityObject().EstuderVersion
                        SatellitesLayoutView.SetRowCellValue(i, ServerVersionLayoutViewColumn, strServerVersion)
                        ' The update flag is set only when both version cells are filled and
                        ' differ, and the installed version is then lower than the new one.
                        If String.Compare(SatellitesLayoutView.GetDataRow(i)(NewVersionLayoutViewColumn.FieldName).ToString.Trim, SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim, True) = 0 OrElse
                            SatellitesLayoutView.GetDataRow(i)(NewVersionLayoutViewColumn.FieldName).ToString = "" OrElse SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName) = "" Then
                        Else
                            Dim version As New System.Version(SatellitesLayoutView.GetDataRow(i)(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim)
                            Dim newVersion As New System.Version(SatellitesLayoutView.GetDataRow(i)(NewVersionLayoutViewColumn.FieldName).ToString.Trim)

                            If version < newVersion Then
                                SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)
                            End If
                        End If
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetActualAssemblies: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Metodo que marca los satelites registrados como actualizables
    ''' </summary>
    Public Sub GetActualSatelites()
        ' Sets the update flag on every grid row that matches a registered satellite, without
        ' comparing any versions.
        Dim blProject As CLS_Project
        Try
            blProject = New CLS_Project
            If Not Project Is Nothing Then
                CONFIG = blProject.GetConnectionStringsObject(Project)
            End If
            If Not CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) AndAlso Not SatellitesGridControl.DataSource Is Nothing AndAlso
               Not Project Is Nothing Then

                Dim oSatellitesBAL2 = New CLS_SatelliteBAL()
                Dim lsSatellite = oSatellitesBAL2.GetSatellites()


                If Not lsSatellite Is Nothing AndAlso lsSatellite.Count > 0 Then
                    For Each oSatellite As CLS_SatelliteInfo In lsSatellite
                        If Not oSatellite Is Nothing Then
                            For i As Integer = 0 To SatellitesLayoutView.RowCount - 1 Step 1
                                ' The row name is trimmed but not uppercased. The ignore-case
                                ' argument still makes the match independent of case.
                                If String.Compare(SatellitesLayoutView.GetDataRow(i)(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim, oSatellite.ProgramCode.Trim.ToUpper, True) = 0 Then
                                    SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetActualSatelites: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Has no Try, so its exceptions reach the caller: LoadData's Catch on load, or the click
    ''' handler's Catch after an installation or a registration.
    ''' </summary>
    Public Sub GetActualSerialKeys()
        Dim blProject As New CLS_Project
        If Not Project Is Nothing Then
            CONFIG = blProject.GetConnectionStringsObject(Project)
        End If

        If Not CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            Dim oSatellitesBAL2 = New CLS_SatelliteBAL()
            ' Reloads CONFIG from the project just as GetActualAssemblies does. The data-source
            ' check is omitted here, because only the rows already in the grid are touched.
            Dim lsSatellite = oSatellitesBAL2.GetSatellites()
            If Not lsSatellite Is Nothing AndAlso lsSatellite.Count > 0 Then
                For Each oSatellite As CLS_SatelliteInfo In lsSatellite
                    For i As Integer = 0 To SatellitesLayoutView.RowCount - 1 Step 1
                        Dim strSerialKey As String = oSatellite.SerialKey
                        If String.IsNullOrEmpty(strSerialKey) Then
                            ' A registered satellite with no key shows "VERSION DEMO". The
                            ' non-empty cell is what lets the install path tell registered
                            ' programs apart from programs never installed.
                            strSerialKey = "VERSION DEMO"
                        End If
                        ' Matches by trimmed name without regard to case, and writes only to the
                        ' first matching row.
                        If String.Compare(SatellitesLayoutView.GetDataRow(i)(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim, oSatellite.ProgramCode.Trim, True) = 0 Then
                            SatellitesLayoutView.SetRowCellValue(i, SerialKeyLayoutViewColumn, strSerialKey)
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Desinstala los satelites que van previamente configurados
    ''' <seealso cref="UnistallSatellite"/>
    ''' </summary>
    ''' <param name="satelliteInfo">estructura con los datos
    ''' del satelite configurado</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function UnistallSatellite(ByVal satelliteInfo As CLS_SatelliteInfo) As Boolean
        ' Removes a satellite in this order: menus, then the security option, assembly
        ' information, the local registration and the license-service entry, and finally files. It
        ' returns True or throws; it never returns False.
        Try
            ' Borramos menus del satelite'
            Dim oMenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            oMenuBAL.DeleteSatelliteMenu(satelliteInfo.ProgramCode)

            ' Si no quedan satelites eliminamos la seguridad'
            Dim oClientConfigurationBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            Dim TipoSeguridad As Integer = oClientConfigurationBAL.GetOptionType

            ' The security option type is reset only when one is set and, after the satellite's
            ' menus were deleted, GetIdNIVMEN00 returns 0 for it.
            If TipoSeguridad > 0 AndAlso oMenuBAL.GetIdNIVMEN00(TipoSeguridad) = 0 Then
                oClientConfigurationBAL.UpdateOptionTypeId()
            End If

            Dim oAppExtAssemblyBookConfigCommands As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig
            oAppExtAssemblyBookConfigCommands.DeleteAssemblyInformation(satelliteInfo.ProgramCode)

            Dim odalSatellite As New CLS_SatelliteBAL
            odalSatellite.UnregisterSatellite(satelliteInfo.ProgramCode)
            ' Unregistering with the license service is done on a best-effort basis. Any failure
            ' is ignored and the file cleanup still runs.
            Try
                Dim LicensesServiceProxy As New CLS_LicenseServiceProxy
                LicensesServiceProxy.LicenseServiceActive()
                LicensesServiceProxy.UnregisterSatellite(Me.Project.Id, satelliteInfo.ProgramCode)
            Catch ex As Exception
            End Try

            ' Eliminamos las dlls del satelite que no comparte ningun otro programa.
            Dim ListAllSatellites As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML()

            ' With a DLL list that has a "Minetra" entry, a DLL is deleted only when no other
            ' satellite lists it. For example, if A lists x.dll and y.dll and B lists y.dll,
            ' uninstalling A deletes only x.dll; A's entries are then removed and the list is
            ' saved.
            If Not ListAllSatellites Is Nothing AndAlso ListAllSatellites.Any(Function(x) x.NameSatelite = "Minetra") Then
                Dim NamesSatellitesDlls As List(Of CLS_ProductsDLL.SateliteInfo) = ListAllSatellites.FindAll(Function(x) x.NameSatelite = satelliteInfo.ProgramCode)

                For Each dlla As CLS_ProductsDLL.SateliteInfo In NamesSatellitesDlls
                    If Not ListAllSatellites.Find(Function(a) a.NameSatelite <> satelliteInfo.ProgramCode AndAlso a.NameDll = dlla.NameDll) Is Nothing Then
                        Continue For
                    End If

                    ' The path is the startup folder joined to the listed DLL name with a
                    ' backslash.
                    Dim aFileToErase As String = String.Format("{0}\{1}", Application.StartupPath, dlla.NameDll)

                    If File.Exists(aFileToErase) Then
                        File.Delete(aFileToErase)
                    End If
                Next
                ListAllSatellites.RemoveAll(Function(x) x.NameSatelite = satelliteInfo.ProgramCode)
                CLS_ProductsDLL.SaveXML(ListAllSatellites)
            Else
                ' Without such a list, the executable named after the program code is deleted only
                ' when the machine is offline or the web-service deletion fails. When the
                ' web-service deletion succeeds, no local file is removed here.
                If Not CLS_ProductsProcess.IsConectedToInternet() OrElse Not CLS_ProductsProcess.DeleteProductoByWs(satelliteInfo.ProgramCode, satelliteInfo.Version, "") Then
                    Dim aFileToErase As String = String.Format("{0}\{1}.exe", Application.StartupPath, satelliteInfo.ProgramCode)
                    If File.Exists(aFileToErase) Then
                        File.Delete(aFileToErase)
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Every failure before this point stops the remaining steps and is rethrown with the
            ' method name. The uninstall handler then shows it.
            Throw New Exception(String.Format("UnistallSatellite: {0}", ex.Message))
        End Try
    End Function
#End Region
End Class
End Namespace
