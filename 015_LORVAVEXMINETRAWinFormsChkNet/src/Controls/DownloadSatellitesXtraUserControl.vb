' Shows satellite programs as cards in a DevExpress layout view and lets the user install, update,
' uninstall and register serial keys for them, and update the ChkVersion updater itself. LoadData
' binds the product table from CLS_ProductsProcess, then GetActualAssemblies and
' GetActualSerialKeys merge the locally registered satellites into the rows, and cards with
' pending updates are moved to the top. The hyperlink click handlers share the bEnableEvents flag
' so only one action runs at a time, and each restores the flag and the cursor in its Finally
' block. The ChkVersion update runs on a background thread and reports back through string step
' codes that CallBack_GralCallBack handles. A 500 ms timer flips PaintCard so that CustomCardStyle
' makes the borders of cards with updates or expired licenses blink; GetSetTimerEvent must be
' called to attach its handler.
Imports DevExpress.XtraGrid.Views.Layout.Events
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports System.Net

Namespace Controls
Public Class DownloadSatellitesXtraUserControl

#Region "..::Variables Globales::.."

    ''' <summary>
    ''' Project whose connection strings the loader methods copy into PROCNASA.GLOBAL.CONFIG; the
    ''' install/update and serial key handlers show a message and stop when it is Nothing.
    ''' </summary>
    Dim m_Project As CLS_ProjectInfo
    ''' <summary>
    ''' Passed to the serial key dialogs and may be Nothing, in which case the install path creates
    ''' one and calls LicenseServiceActive before it registers a key.
    ''' </summary>
    Dim _LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    ''' <summary>
    ''' When False, updates whose server version differs from the newest version are refused,
    ''' uninstall is refused, and CustomCardStyle highlights fewer cards.
    ''' </summary>
    Dim _IsAdministrator As Boolean
    Dim bStart As Boolean = True
    ''' <summary>
    ''' Guards against re-entry: each click handler acts only while this is True, sets it False for
    ''' its duration and restores it in Finally; the background ChkVersion steps also toggle it.
    ''' </summary>
    Dim bEnableEvents As Boolean = True
    ''' <summary>
    ''' Address passed as ProductUrl to the serial key registration dialog.
    ''' </summary>
    Dim urlCompararLicencias As String = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")
    ''' <summary>
    ''' Address that UpdateChkVersion downloads the ChkVersion.zip package from.
    ''' </summary>
    Dim UrlChkVersion As String = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")
    ''' <summary>
    ''' Address of the text file whose first line GetLastChkVersion reads as the newest ChkVersion
    ''' version.
    ''' </summary>
    Dim UrlChkVersionTxt As String = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")
    Public UpdateSatelite As Boolean = False
    ''' <summary>
    ''' Replaced on each RunUpdateMinetra call, so the step handler is attached to a fresh object
    ''' every time; UpdateChkVersion and GetLastChkVersion fire their steps through it.
    ''' </summary>
    Dim CallBack As CLS_BackgroundCallBack
    ''' <summary>
    ''' Wait splash that is shown on BEGIN and hidden on ERROR or FINISHED; it is created together
    ''' with CallBack.
    ''' </summary>
    Dim LoadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' Enabled on creation, but its ticks do nothing until GetSetTimerEvent attaches Tick; LoadData
    ''' starts it when any row has HasUpdate and stops it otherwise.
    ''' </summary>
    Dim watch As New Timer With {.Interval = 500, .Enabled = True}
    ''' <summary>
    ''' Blink phase read by CustomCardStyle: True paints the colored border and False a transparent
    ''' one. Tick flips it every 500 ms, so a highlighted card is colored for half a second and
    ''' blank for the next half.
    ''' </summary>
    Dim PaintCard As Boolean = True

#End Region

#Region "..::Properties::.."

    ''' <summary>
    ''' Setting the project does not reload anything; LoadData has to run afterwards for the cards
    ''' and GLOBAL.CONFIG to follow it.
    ''' </summary>
    Public Property Project() As CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property

    Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return _LicenseServiceProxy
        End Get
        Set(ByVal value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            _LicenseServiceProxy = value
        End Set
    End Property

    Public Property IsAdministrator() As Boolean
        Get
            Return _IsAdministrator
        End Get
        Set(ByVal value As Boolean)
            _IsAdministrator = value
        End Set
    End Property

#End Region

#Region "..::Events::.."

    ''' <summary>
    ''' Handles the Verify link of the focused card. An installed card with HasUpdate runs the
    ''' update wizard, or the ChkVersion self-update for the "Minetra" row. A card that is not
    ''' installed runs the install flow with an optional serial key. Every Exit Sub inside the Try
    ''' still passes through Finally, which reloads the grid and re-enables events.
    ''' </summary>
    Private Sub VerifyRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) Handles VerifyRepositoryItemHyperLinkEdit.Click
        'Actualiza descargar e instala satelite
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If Project IsNot Nothing Then
                    If SatellitesLayoutView.GetFocusedRow() IsNot Nothing Then
                        ' An installed card without HasUpdate falls through without any action;
                        ' only the Else branch below handles cards that are not installed.
                        If CBool(SatellitesLayoutView.GetFocusedRowCellValue(IsInstalledLayoutViewColumn)) Then
                            If CBool(SatellitesLayoutView.GetFocusedRowCellValue(HasUpdateLayoutViewColumn)) Then
                                ' A non-administrator may still update when the server version
                                ' equals the newest version. For example, server 2.1 and newest
                                ' 2.1 passes, while server 2.0 and newest 2.1 shows the permission
                                ' message and stops.
                                If Not IsAdministrator Then
                                    Dim ServerVersion As Version = New Version(SatellitesLayoutView.GetFocusedRowCellValue(ServerVersionLayoutViewColumn))
                                    Dim LastVersion = New Version(SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                    If ServerVersion <> LastVersion Then
                                        Dim AssemblyName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                                        MessageBox.Show($"No es posible actualizar {AssemblyName} debido a sus permisos{vbNewLine}Pónganse en contacto con el administrador del sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                End If

                                SetProgramMessage($"Ejecutando asistente de actualizacion {SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)}...")
                                Dim bResult As Boolean
                                ' The "Minetra" row starts the asynchronous ChkVersion update and
                                ' returns at once. bResult therefore stays False and the card is
                                ' not marked as updated here.
                                If SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn) = "Minetra" Then
                                    RunUpdateMinetra()
                                Else
                                    Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                                    Dim SatelliteName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                                    Dim SatelliteInfo As CLS_SatelliteInfo = SatelliteBAL.GetSatellite(SatelliteName)
                                    Dim NewVersion As String = SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn)
                                    Dim actualVersion As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyVersionLayoutViewColumn)
                                    ' OnlyUpdateDlls is True only when the newest version string
                                    ' exactly equals the registered one: "3.1" against "3.1"
                                    ' updates only the DLLs, while "3.1" against "3.0" runs the
                                    ' full update. GetSatellite must return an entry for this
                                    ' name, because its Version is read directly.
                                    Dim OnlyUpdateDlls As Boolean = String.Equals(NewVersion, SatelliteInfo.Version)
                                    Using actualizar = New xCNC280010
                                        actualizar.ProyectInfo = Project
                                        actualizar.SatelliteName = SatelliteName
                                        actualizar.SatelliteVersion = NewVersion
                                        actualizar.oldVersion = actualVersion
                                        actualizar.OnlyUpdateDlls = OnlyUpdateDlls
                                        actualizar.ShowDialog()
                                        bResult = actualizar.Result
                                    End Using
                                End If
                                ' On success the card is edited in place and the new version is
                                ' registered locally; the Finally block reloads the grid from the
                                ' database anyway.
                                If bResult Then
                                    ' Not bResult is False here, which clears HasUpdate so the
                                    ' card stops blinking.
                                    SatellitesLayoutView.SetFocusedRowCellValue(HasUpdateLayoutViewColumn, Not bResult)
                                    SatellitesLayoutView.SetFocusedRowCellValue(VerifyLayoutViewColumn, "")
                                    SatellitesLayoutView.SetFocusedRowCellValue(AssemblyVersionLayoutViewColumn, SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                    Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                                    SatelliteBAL.RegisterSatellite(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                End If
                            End If
                        Else
                            ' Starts True and is cleared below in every case except one: a serial
                            ' key is already stored and the registered version is not older than
                            ' the newest one. The result is passed to the install wizard as
                            ' OnlyUpdateDlls.
                            Dim NeedUpdateAssembly As Boolean = True
                            'Actualizacion
                            Dim SerialKey As String = ""
                            ' Registered satellites get either their key or "VERSION DEMO" from
                            ' GetActualSerialKeys, so for them this value is never empty and the
                            ' serial key dialog is skipped.
                            Dim SerialKeyValue = SatellitesLayoutView.GetFocusedRowCellValue(SerialKeyLayoutViewColumn).ToString.Trim
                            Dim SatelliteName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                            If String.IsNullOrEmpty(SerialKeyValue) Then
                                ' Keeps its default value, which is not InternalServerError,
                                ' unless CanInstallMinetraCorp assigns it, so the check below can
                                ' only stop the flow after that web service call.
                                Dim StatusCode As HttpStatusCode
                                ' Only "MINETRACORP", compared without regard to case, is checked
                                ' against the web service; CanInstallMinetraCorp returns False
                                ' when a database connection already exists for the license.
                                If SatelliteName.ToUpper.Equals("MINETRACORP") Then
                                    If Not CanInstallMinetraCorp(StatusCode) Then
                                        MessageBox.Show("Solo se permite la instalación de MinetraCorp en un proyecto por licencia.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                End If

                                If StatusCode = HttpStatusCode.InternalServerError Then
                                    MessageBox.Show("No se logro conectar con el WebService.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If

                                NeedUpdateAssembly = False
                                ' On Cancel the install stops. On OK with a key that fails
                                ' validation the install continues with SerialKey empty, so no key
                                ' is registered with the license service afterwards.
                                Dim actualizarSerial As New xCNC250010 With {.LicenseServiceProxy = LicenseServiceProxy}
                                actualizarSerial.Text = $"Instalación de {SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)}"
                                Using actualizarSerial
                                    With actualizarSerial
                                        .InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
                                        .ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = SatelliteName
                                        .ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn).ToString
                                        If .ShowDialog(FindForm()) = DialogResult.OK Then
                                            If .ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                                                SerialKey = .SerialKey
                                            End If
                                        Else
                                            Exit Sub
                                        End If
                                    End With
                                End Using
                            End If

                            Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                            Dim SatelliteInfo As CLS_SatelliteInfo = SatelliteBAL.GetSatellite(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn))
                            ' A missing registration is replaced by an empty CLS_SatelliteInfo.
                            ' The IsNot Nothing test below therefore always passes, and a blank
                            ' Version takes the first branch.
                            SatelliteInfo = If(SatelliteInfo, New CLS_SatelliteInfo)

                            ' Versions are compared as System.Version. Registered "3.0" against
                            ' newest "3.1" gives 3.0 < 3.1, so NeedUpdateAssembly becomes False;
                            ' registered "3.1" against "3.1" leaves it unchanged.
                            If SatelliteInfo IsNot Nothing AndAlso String.IsNullOrWhiteSpace(SatelliteInfo.Version) Then
                                NeedUpdateAssembly = False
                            Else
                                Dim LastVersion As New Version(SatelliteInfo?.Version)
                                Dim ActualVersion As New Version(SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                If LastVersion < ActualVersion Then NeedUpdateAssembly = False
                            End If

                            SetProgramMessage($"Ejecutando asistente de instalación {SatelliteName}...")
                            ' DoEvents lets the program message paint before the modal install
                            ' wizard opens.
                            Application.DoEvents()
                            Dim bResult As Boolean
                            Using instalar As New xCNC270010
                                instalar.ProyectName = Project
                                instalar.SatelliteName = SatelliteName
                                instalar.SatelliteVersion = SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn)
                                instalar.OnlyUpdateDlls = NeedUpdateAssembly
                                instalar.ShowDialog()
                                bResult = instalar.Result
                            End Using

                            ' On success the card is marked installed and the version is
                            ' registered. Any serial key is recorded both with the license service
                            ' for Project.Id and locally.
                            If bResult Then
                                SatellitesLayoutView.SetFocusedRowCellValue(IsInstalledLayoutViewColumn, bResult)
                                SatellitesLayoutView.SetFocusedRowCellValue(VerifyLayoutViewColumn, "")
                                SatellitesLayoutView.SetFocusedRowCellValue(AssemblyVersionLayoutViewColumn, SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))
                                SatelliteBAL.RegisterSatellite(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))

                                If Not String.IsNullOrEmpty(SerialKey) Then
                                    ' The proxy is created only when a key must be registered;
                                    ' once created, it stays in the property for later dialogs.
                                    If LicenseServiceProxy Is Nothing Then
                                        LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                        LicenseServiceProxy.LicenseServiceActive()
                                    End If

                                    LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), SerialKey)
                                    SatelliteBAL.RegisterSatelliteSerialKey(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), SerialKey)
                                End If

                                ' Copies the corporate database settings read by CLS_ConfigCorp
                                ' into the global CONFIG_CORP. When a server is configured, the
                                ' product is saved there with the creation and expiration dates of
                                ' the SatelliteInfo read before the install, which are defaults if
                                ' it was the empty replacement. Any failure here is only written
                                ' to the console and does not undo the install.
                                Try
                                    Dim ProjectCode As Integer = CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                    'Buscar configuración de MinetraCorp
                                    Dim ConfigCorp As New PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp")
                                    ConfigCorp.Read()
                                    PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraDataBase = ConfigCorp.DbMinetraDataBase
                                    PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraPassword = ConfigCorp.DbMinetraPassword
                                    PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer = ConfigCorp.DbMinetraServer
                                    PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraUser = ConfigCorp.DbMinetraUser

                                    If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer) Then
                                        'Registrar producto
                                        Dim ProductoSatelliteBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL
                                        Dim ProductoSatelliteInfo = ProductoSatelliteBAL.GetEntityObjectByName(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn))
                                        ProductoSatelliteInfo.InstallationDate = SatelliteInfo.CreationDate
                                        ProductoSatelliteInfo.ExpirationDate = SatelliteInfo.ExpirationDate
                                        ProductoSatelliteBAL.SaveByNameDbMinetra(ProductoSatelliteInfo)
                                    End If
                                Catch ex As Exception
                                    'No se registro en DbMinetra
                                    Console.WriteLine("No se registro el producto en DbMinetra")
                                End Try
                                ' Refreshes the serial key cells and then sets the "Registrar
                                ' Serial Key" link text;
                                ' RegisterSerialKeyRepositoryItemHyperLinkEdit_Click acts only
                                ' when that text is not empty.
                                GetActualSerialKeys()
                                SatellitesLayoutView.SetFocusedRowCellValue(RegisterSerialKeyLayoutViewColumn, "Registrar Serial Key")
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
                End If

            Catch ex As Exception
                ' Any exception, including one rethrown by RunUpdateMinetra, is shown here with
                ' the method name, and Finally still runs.
                MessageBox.Show($"VerifyRepositoryItemHyperLinkEdit_Click:{ex.Message}")
            Finally
                ' Runs after every outcome and recomputes installed state, versions and card order
                ' from the database.
                LoadData()
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    'Actualiza ChkVersion
    Private Sub RunUpdateMinetra()
        Try
            ' Each run builds a new callback and splash. The handler is attached before the thread
            ' is handed to RunMethod, so the first BEGIN step has a listener. This method does not
            ' wait for UpdateChkVersion to finish.
            CallBack = New CLS_BackgroundCallBack
            LoadingSplash = New CTRL_LoadingSplash(Me.FindForm(), CTRL_LoadingSplash.eLoadingType.Wait, DevExpress.Utils.HorzAlignment.Default)
            AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
            CallBack.RunMethod(New Threading.Thread(AddressOf UpdateChkVersion))

        Catch ex As Exception
            ' Setup failures are rethrown with the method name and shown by the Verify click
            ' handler.
            Throw New Exception($"RunUpdateMinetra: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the step codes fired by UpdateChkVersion. BEGIN blocks clicks and shows the splash,
    ''' PROGRESS_UPDATE sets its caption and description, and INIT_CHKVERSION starts ChkVersion.exe.
    ''' ERROR shows the message, and both ERROR and FINISHED restore the cursor, hide the splash and
    ''' re-enable events. Any other code is ignored.
    ''' </summary>
    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "BEGIN"
                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor
                    LoadingSplash.Show()
                Case "PROGRESS_UPDATE"
                    LoadingSplash.SetCaption(e.Response.MssgGral)
                    LoadingSplash.SetDescription(e.Response.MssgDet)

                ' Fired only when UpdateChkVersion ends without an exception, whether or not a
                ' newer package was downloaded.
                Case "INIT_CHKVERSION"
                    RunProcessUpdateMinetra()

                Case "ERROR"
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    LoadingSplash.Hide()
                    MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' FINISHED also arrives after ERROR, so on failure the splash is hidden twice.
                Case "FINISHED"
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    LoadingSplash.Hide()
            End Select
        Catch ex As Exception
            MessageBox.Show($"CallBack_GralCallBack: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Flipping PaintCard and refreshing the grid repaints every card, so CustomCardStyle
    ''' alternates the highlighted borders; exceptions are swallowed.
    ''' </summary>
    Private Sub Tick(sender As Object, e As EventArgs)
        Try
            PaintCard = Not PaintCard
            SatellitesGridControl.Refresh()
        Catch
        End Try
    End Sub

#End Region

#Region "..::Methods::.."

    ''' <summary>
    ''' Runs on the background thread. It compares the installed ChkVersion.exe with the newest
    ''' advertised version and, when the installed one is older, downloads the zip, extracts it and
    ''' moves its files into the application folder. It reaches the UI only through
    ''' CallBack.FireEvent: INIT_CHKVERSION on success, ERROR with the message on any exception, and
    ''' always FINISHED from Finally.
    ''' </summary>
    Private Sub UpdateChkVersion()
        Try
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "BEGIN"})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Iniciando proceso", .MssgDet = ""})

            ' Without an internet connection this fires ERROR with the message and then FINISHED;
            ' nothing is downloaded or launched.
            If Not CLS_ProductsProcess.IsConectedToInternet() Then Throw New Exception($"No se tiene conexión a internet")

            'Set Directories
            Dim DownloadsPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra", "Versions", "Downloads")
            ' The package is extracted into a ChkVersion subfolder of the
            ' Minetra\Versions\Downloads folder under the user's application data.
            Dim ChkversionFolder As String = IO.Path.Combine(DownloadsPath, "ChkVersion")
            Dim ApplicationDirectory As String = Application.StartupPath

            Dim DownloadFileName = "ChkVersion.zip"
            Dim DownloadFilePath As String = IO.Path.Combine(DownloadsPath, DownloadFileName)

            Dim LastChkVersion As Version = GetLastChkVersion(DownloadsPath, CallBack)
            Dim ActualChkVersion As String = CLS_ProductsProcess.GetAssemblyVersion("ChkVersion.exe")
            ' An empty version counts as "1.0". If the remote text file is also unavailable, both
            ' sides are 1.0 and nothing is downloaded.
            Dim ActualChkVersionNum As New Version(IIf(String.IsNullOrEmpty(ActualChkVersion), "1.0", ActualChkVersion.Trim))

            ' For example, installed 1.4 and advertised 1.5 downloads the package, while installed
            ' 1.5 or newer goes straight to INIT_CHKVERSION.
            If ActualChkVersionNum < LastChkVersion Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Descargando", .MssgDet = "Descargando complemento por favor espere..."})

                ' Makes up to five attempts, swallowing each failure and deleting any earlier zip
                ' first. After five failures the loop ends without an exception, and the existence
                ' check below decides.
                Dim Attempts As Integer = 0
                Dim DownloadComplete As Boolean = False
                While Attempts < 5 AndAlso DownloadComplete = False
                    Try
                        Attempts += 1
                        If IO.File.Exists(DownloadFilePath) Then IO.File.Delete(DownloadFilePath)
                        If Attempts > 1 Then CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = $"Reintento de descarga ", .MssgDet = "Descargando complemento por favor espere..."})
                        ' Each attempt uses a new WebClient that sends the network credentials
                        ' with the request to UrlChkVersion.
                        With New Net.WebClient
                            .Credentials = New Net.NetworkCredential("<USERNAME>", "<PASSWORD>")
                            .DownloadFile(New Uri(UrlChkVersion), DownloadFilePath)
                        End With
                        DownloadComplete = True
                    Catch ex As Exception
                    End Try
                End While

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Descomprimiendo", .MssgDet = "Descomprimiendo complemento de actualización"})
                ' ExtractAll overwrites files left in the extract folder by an earlier run.
                If IO.File.Exists(DownloadFilePath) Then
                    Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(DownloadFilePath)
                        zip.ExtractAll(ChkversionFolder, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                        zip.Dispose()
                    End Using
                Else
                    Throw New Exception($"No se encontro la actualizacion del chkversion")
                End If

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Actualizando archivos", .MssgDet = "Actualizando los archivos locales"})
                'Actualizar DLLs
                Dim ChkVersionsDirectoryInfo As New IO.DirectoryInfo(ChkversionFolder)
                ' Files whose name contains "chkversion" always replace the copy in the
                ' application folder. Any other file is moved only when the folder lacks it and is
                ' discarded otherwise, so a new ChkVersion.exe overwrites the old one while a DLL
                ' that is already present keeps its current version.
                For Each File As IO.FileInfo In ChkVersionsDirectoryInfo.GetFiles
                    Dim DLLPath As String = IO.Path.Combine(ApplicationDirectory, File.Name)
                    If File.Name.ToLower.Contains("chkversion") AndAlso IO.File.Exists(DLLPath) Then IO.File.Delete(DLLPath)
                    If Not IO.File.Exists(DLLPath) Then
                        IO.File.Move(File.FullName, DLLPath)
                    Else
                        IO.File.Delete(File.FullName)
                    End If
                Next
                ' Removes the extract folder and anything left in it; the downloaded zip stays in
                ' the downloads folder until a later attempt deletes it.
                ChkVersionsDirectoryInfo.Delete(True)
            End If
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "INIT_CHKVERSION"})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgGral = ex.Message})
        Finally
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the version text file into DownloadFolder with the same five-attempt retry as the
    ''' package and returns the version on its first line. When every attempt fails it returns 1.0.
    ''' An empty file or a line that is not a version ends in an exception wrapped with the method
    ''' name, which UpdateChkVersion turns into ERROR.
    ''' </summary>
    Private Function GetLastChkVersion(ByVal DownloadFolder As String, ByRef Callback As CLS_BackgroundCallBack) As Version
        Try
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = "Buscando actualización", .MssgDet = "Verificando existencia de actualizaciones..."})

            'Descargar archivo ChkVersion.txt
            Dim Descargas As Integer = 0
            Dim DescargaExitosa As Boolean = False
            Dim LastChkVersionStringPath As String = IO.Path.Combine(DownloadFolder, "ChkVersion.txt")
            While Descargas < 5 AndAlso DescargaExitosa = False
                Try
                    Descargas += 1
                    If IO.File.Exists(LastChkVersionStringPath) Then IO.File.Delete(LastChkVersionStringPath)
                    If Descargas > 1 Then Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_UPDATE", .MssgGral = $"Reintento de verificación", .MssgDet = "Verificando actualización..."})
                    With New Net.WebClient
                        .Credentials = New Net.NetworkCredential("<USERNAME>", "<PASSWORD>")
                        .DownloadFile(New Uri(UrlChkVersionTxt), LastChkVersionStringPath)
                    End With
                    DescargaExitosa = True
                Catch ex As Exception
                End Try
            End While

            'leer ChkVersion.txt y regresar version
            Dim LastChkVersionString As String = If(IO.File.Exists(LastChkVersionStringPath), IO.File.ReadAllLines(LastChkVersionStringPath)(0), "1.0")
            Return New Version(LastChkVersionString)
        Catch ex As Exception
            Throw New Exception($"GetLastChkVersion: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Starts ChkVersion.exe from the application folder with the arguments "1 0 &lt;version&gt;",
    ''' where the version is the NewVersion of the card that is focused when INIT_CHKVERSION
    ''' arrives; newest 5.2.0 gives "1 0 5.2.0". Standard output redirection requires
    ''' UseShellExecute to be False. The Using block disposes the Process object right after Start,
    ''' without waiting for the program to exit.
    ''' </summary>
    Private Sub RunProcessUpdateMinetra()
        Using ProcessUpdate As New Process()
            ' The values are late-bound Objects; FileInfo.ToString returns the path it was built
            ' from.
            Dim objFile As Object = (New IO.FileInfo(String.Format("{0}\{1}", IO.Path.GetFullPath(Application.StartupPath), "ChkVersion.exe")))
            Dim objProcess As Object = New ProcessStartInfo()
            objProcess.FileName = objFile.ToString()
            objProcess.WorkingDirectory = Environment.CurrentDirectory
            objProcess.Arguments = String.Format("1 0 {0}", SatellitesLayoutView.GetFocusedRowCellValue(NewVersionLayoutViewColumn))

            ProcessUpdate.StartInfo = objProcess
            ProcessUpdate.StartInfo.UseShellExecute = False
            ProcessUpdate.StartInfo.RedirectStandardOutput = True
            ProcessUpdate.[Start]()
        End Using
    End Sub

    ''' <summary>
    ''' Consulta al servicio MinetraCorp si ya existe la base de Datos con MinetraCorp.
    ''' </summary>
    ''' <param name="StatusCode">Contiene el HttpStatusCode devuelto por el Web Service</param>
    Private Function CanInstallMinetraCorp(Optional ByRef StatusCode As HttpStatusCode = HttpStatusCode.Accepted) As Boolean
        ' Asks the central SOAP service whether a database connection is already configured for
        ' this installation's license. Returns False when the response parses into a DataSet with
        ' a GetDbMinetraConnectionResult table that has a Server column, and True for an empty
        ' response or any other content. StatusCode receives the HTTP status of the call; if
        ' anything throws, the empty Catch lets the function end with its default False.
        Try
            Dim Credential As New Chk_Net.Classes.Authorization.MinetraCorpServiceCredential
            Dim License As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial
            Dim req As New PROCNASA.BusinessLayer.CLS_WebService.SOAP(My.MySettings.Default.CHK_NETWinForms_CentralService_Service)
            Dim Request As New PROCNASA.BusinessLayer.CLS_WebService.SOAP.WsRequestInfo
            With Request
                ' The license serial goes in the body and the service credentials go in an
                ' AuthHeader SOAP header.
                .SoapAction = "http://tempuri.org/GetDbMinetraConnection"
                .MethodName = "GetDbMinetraConnection"
                .Params = New Dictionary(Of String, String)
                .Params.Add("License", License)
                .HeaderName = "AuthHeader"
                .HeaderParams = New Dictionary(Of String, String)
                .HeaderParams.Add("Username", Credential.Username)
                .HeaderParams.Add("Password", Credential.Password)

                Dim resp As PROCNASA.BusinessLayer.CLS_WebService.SOAP.WsResponseInfo = req.Invoke(Request)
                StatusCode = resp.StatusCode

                ' An empty body is treated as "no connection exists", so installation is allowed.
                If resp Is Nothing OrElse String.IsNullOrWhiteSpace(resp.ResponseString) Then Return True
                ' A reported service error is rethrown, caught by the empty Catch below, and the
                ' function returns False.
                If resp.ResponseExceptionInfo IsNot Nothing Then Throw New Exception($"{resp.ResponseExceptionInfo.Status}. {resp.ResponseExceptionInfo.Message}")

                Using dsResp As New DataSet
                    Using sr As New IO.StringReader(resp.ResponseString)
                        dsResp.ReadXml(sr)
                    End Using
                    ' Only the presence of a Server column matters; its value is never read.
                    If dsResp IsNot Nothing AndAlso dsResp.Tables.Contains("GetDbMinetraConnectionResult") AndAlso dsResp.Tables("GetDbMinetraConnectionResult").Columns.Contains("Server") Then
                        Return False
                    End If
                End Using

                Return True
            End With
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Shows an informational message and then opens the focused card's more-info address with
    ''' Process.Start; when the address is empty, nothing happens after the message.
    ''' </summary>
    Private Sub MoreInfoUrlRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) Handles MoreInfoUrlRepositoryItemHyperLinkEdit.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                MessageBox.Show("Redireccionando a pagina web")
                If SatellitesLayoutView.GetFocusedRow IsNot Nothing AndAlso Not String.IsNullOrEmpty(SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)) Then
                    SetProgramMessage("Abriendo pagina web...")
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
    ''' Opens the serial key validation dialog for the focused card's program. On OK it reloads the
    ''' serial keys and clears the link text, so the link stops acting.
    ''' </summary>
    Private Sub RegisterSerialKeyRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) Handles RegisterSerialKeyRepositoryItemHyperLinkEdit.Click
        'Registrar Serial Key
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim ctrl As DevExpress.XtraEditors.HyperLinkEdit = TryCast(sender, DevExpress.XtraEditors.HyperLinkEdit)
                ' The link text is set to "Registrar Serial Key" only after an install, so a card
                ' with empty text returns here, and Finally still re-enables events.
                If ctrl IsNot Nothing AndAlso String.IsNullOrEmpty(ctrl.EditValue) Then Exit Sub
                If Project IsNot Nothing Then
                    If SatellitesLayoutView.GetFocusedRow() IsNot Nothing Then
                        Dim SerialKey = SatellitesLayoutView.GetFocusedRowCellValue(SerialKeyLayoutViewColumn).ToString.Trim
                        SetProgramMessage($"Ejecutando el registro de serial key de {SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)}...")
                        ' The initializer values are assigned again in the With block below, where
                        ' ProductUrl is replaced by urlCompararLicencias rather than the card's
                        ' more-info address.
                        Dim ValidateSatelliteSerialKeyXtraForm As New xCNC240010() With {.ProjectId = Project.Id, .ProgramCode = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), .LicenseServiceProxy = LicenseServiceProxy, .ProductUrl = SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)}
                        Using ValidateSatelliteSerialKeyXtraForm
                            With ValidateSatelliteSerialKeyXtraForm
                                .ProjectId = Project.Id
                                .ProgramCode = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                                .LicenseServiceProxy = LicenseServiceProxy
                                .ProductUrl = urlCompararLicencias
                                If .ShowDialog(FindForm) = DialogResult.OK Then
                                    GetActualSerialKeys()
                                    SatellitesLayoutView.SetFocusedRowCellValue(RegisterSerialKeyLayoutViewColumn, "")
                                    MessageBox.Show("Serial Key registrado correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End With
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
    ''' Uninstalls the focused card's satellite only when it is registered locally, the user
    ''' confirms and the user is an administrator. Because the permission check comes after the
    ''' confirmation, a non-administrator is asked first and then refused.
    ''' </summary>
    Private Sub UninstallRepositoryItemHyperLinkEdit_Click(sender As Object, e As EventArgs) Handles UninstallRepositoryItemHyperLinkEdit.Click
        'Desinstalar
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim ctrl As DevExpress.XtraEditors.HyperLinkEdit = TryCast(sender, DevExpress.XtraEditors.HyperLinkEdit)
                If ctrl IsNot Nothing AndAlso String.IsNullOrEmpty(ctrl.EditValue) Then Exit Sub
                Dim AssemblyName As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)

                SetProgramMessage("Revisamos que el programa ya esté instalado...")
                Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                ' When GetSatellite returns Nothing the program is not registered, and the click
                ' ends silently.
                Dim satelliteInfo As CLS_SatelliteInfo = SatelliteBAL.GetSatellite(AssemblyName)
                If satelliteInfo IsNot Nothing Then
                    If MessageBox.Show($"¿Confirma que desea desinstalar {AssemblyName}?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        If Not IsAdministrator Then
                            MessageBox.Show($"No es posible desinstalar {AssemblyName} debido a sus permisos{vbNewLine}Pónganse en contacto con el administrador del sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        SetProgramMessage($"Desinstalando {AssemblyName}...")
                        ' UnistallSatellite returns True or throws, so on success the grid
                        ' reloads, and any failure is shown by the Catch below.
                        If UnistallSatellite(satelliteInfo) Then
                            LoadData()
                            MessageBox.Show("Programa predefinido desinstalado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"UninstallRepositoryItemHyperLinkEdit_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Chooses each card's border as the card is painted. Cards with HasUpdate get the success
    ''' color, and cards whose expiration date is today or past get the danger color, which wins
    ''' when both apply. In the PaintCard-False phase the border is transparent, which makes it
    ''' blink. Non-administrators see these borders only when ServerVersion equals NewVersion.
    ''' </summary>
    Private Sub SatellitesLayoutView_CustomCardStyle(sender As Object, e As LayoutViewCardStyleEventArgs) Handles SatellitesLayoutView.CustomCardStyle
        Try
            Dim View As DevExpress.XtraGrid.Views.Layout.LayoutView = DirectCast(sender, DevExpress.XtraGrid.Views.Layout.LayoutView)
            Dim Update As Boolean = View.GetRowCellValue(e.RowHandle, HasUpdateLayoutViewColumn)

            Dim DaysDiference As Integer = -1
            ' The cell holds "Expira: " followed by a short date, written by GetActualSerialKeys'
            ' sibling GetActualAssemblies. The prefix is stripped before CDate parses the date in
            ' the current culture. DateDiff(Day, expiration, Today) is today minus the expiration,
            ' so expiring on the 10th with today the 12th gives 2. DBNull keeps -1 and never
            ' highlights.
            If View.GetRowCellValue(e.RowHandle, ExpirationDateLayoutViewColumn) IsNot DBNull.Value Then
                DaysDiference = DateDiff(DateInterval.Day, CDate(View.GetRowCellValue(e.RowHandle, ExpirationDateLayoutViewColumn).ToString.Replace("Expira: ", "")), Today())
            End If
            ' Zero or more means the date is today or already past; a future date gives a negative
            ' count and no danger border.
            Dim EnableToExpire As Boolean = If(DaysDiference >= 0, True, False)

            ' Compares the two cell values with Object.Equals: server "2.1" against newest "2.1"
            ' is True, and server "2.0" against newest "2.1" is False.
            Dim NewVersion As Boolean = Equals(View.GetRowCellValue(e.RowHandle, ServerVersionLayoutViewColumn), View.GetRowCellValue(e.RowHandle, NewVersionLayoutViewColumn))
            If IsAdministrator Then
                If Update Then
                    If Not PaintCard Then
                        e.Appearance.BorderColor = Color.Transparent
                    Else
                        e.Appearance.BorderColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Success
                    End If
                End If

                ' Checked after the update color, so an expired license overrides it.
                If EnableToExpire Then
                    If Not PaintCard Then
                        e.Appearance.BorderColor = Color.Transparent
                    Else
                        e.Appearance.BorderColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Danger
                    End If
                End If
            Else
                If NewVersion Then
                    If Update Then
                        If Not PaintCard Then
                            e.Appearance.BorderColor = Color.Transparent
                        Else
                            e.Appearance.BorderColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Success
                        End If
                    End If

                    If EnableToExpire Then
                        If Not PaintCard Then
                            e.Appearance.BorderColor = Color.Transparent
                        Else
                            e.Appearance.BorderColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Danger
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Forwards the text to the hosting form's SetProgramMessage only when that form is an
    ''' eBookGeneralRibbonForm; in any other host, or before the control sits on a form, the message
    ''' is dropped.
    ''' </summary>
    Private Sub SetProgramMessage(ByVal Message As String)
        Dim Form As eBookGeneralRibbonForm = TryCast(FindForm(), eBookGeneralRibbonForm)
        If Form IsNot Nothing Then Form.SetProgramMessage(Message)
    End Sub

#Region "..::Metodos de Carga::.."
    ''' <summary>
    ''' Rebuilds the card list, but only when the system connection string is set and the connection
    ''' check passes. The product table is bound first, because GetActualAssemblies and
    ''' GetActualSerialKeys write through the layout view's rows. The rows are then reordered so
    ''' updates come first, and the blink timer is started or stopped. Errors are shown with the
    ''' method name.
    ''' </summary>
    Public Sub LoadData()
        Try
            If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) AndAlso PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                SatellitesGridControl.DataSource = CLS_ProductsProcess.getProductos()

                'Busca versiones actuales de satelites y las elimina duplicadas si es que existe una del programa "Minetra" que es el de escritorio
                GetActualAssemblies()

                'Obtiene seriales de satelites
                GetActualSerialKeys()

                Dim SatellitesDT As DataTable = SatellitesGridControl.DataSource
                ' If the "Minetra" row has an update, it is placed first and the other rows follow
                ' with updated ones ahead; otherwise the table is sorted by HasUpdate only when
                ' some row has it. For example, rows A (update), Minetra (update), B become
                ' Minetra, A, B.
                Dim UpdateMinetra = SatellitesDT.Select("AssemblyName='Minetra' and HasUpdate = true")

                If UpdateMinetra IsNot Nothing AndAlso UpdateMinetra.Length > 0 Then
                    Dim SatellitesDT2 = SatellitesDT.Select("AssemblyName='Minetra'").CopyToDataTable
                    ' Appends the non-"Minetra" rows, sorted by HasUpdate descending, after the
                    ' "Minetra" rows in the copy.
                    SatellitesDT.Select("AssemblyName<>'Minetra'", "HasUpdate DESC").CopyToDataTable(SatellitesDT2, LoadOption.OverwriteChanges)
                    SatellitesDT = SatellitesDT2
                Else
                    If SatellitesDT.Select("HasUpdate = true").Length > 0 Then
                        With SatellitesDT
                            .DefaultView.Sort = "HasUpdate DESC"
                            SatellitesDT = .DefaultView.ToTable()
                        End With
                    End If
                End If

                ' The reordered table is a new copy that already carries the edits made by the
                ' loaders, so binding it keeps those values.
                SatellitesGridControl.DataSource = SatellitesDT
                Me.SatellitesGridControl.Refresh()

                Dim TimerBool = CType(SatellitesGridControl.DataSource, DataTable).Select("HasUpdate = true")
                ' Blinking runs only while some row still has HasUpdate, and the timer ticks only
                ' after GetSetTimerEvent has been called.
                If TimerBool IsNot Nothing AndAlso TimerBool.Length > 0 Then
                    watch.Start()
                Else
                    watch.Stop()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format($"LoadData:{ex.Message}"))
        End Try
    End Sub

    ''' <summary>
    ''' Alimenta el timer donde refresca el borde de las tarjetas.
    ''' </summary>
    Public Sub GetSetTimerEvent()
        ' Each call adds another handler. Called twice, PaintCard is flipped twice per tick and
        ' the borders no longer blink.
        AddHandler watch.Tick, AddressOf Tick
    End Sub

    ''' <summary>
    ''' Busca versiones actuales de satelites y las elimina duplicadas si es que existe una del programa "Minetra" que es el de escritorio
    ''' </summary>
    Public Sub GetActualAssemblies()
        ' Copies the project's connection settings into GLOBAL.CONFIG first. Then, for each
        ' locally registered satellite, it finds the card with the same name without regard to
        ' case and stores the registered version as ServerVersion. If that card has an installed
        ' AssemblyVersion, the card is marked installed, shows its expiration when a serial key
        ' exists, and gets HasUpdate when that version is older than NewVersion. Finally the
        ' "Minetra" card is always marked installed.
        Try
            'Setear la conexión a la base de datos de sistema del proyecto
            Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If Project IsNot Nothing Then
                ' Replaces the process-wide connection settings; LoadData tested the previous
                ' SystemConnectionString before this runs.
                PROCNASA.GLOBAL.CONFIG = ProjectBAL.GetConnectionStringsObject(Project)
            End If

            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                If SatellitesGridControl.DataSource IsNot Nothing Then

                    'Busca los productos instalados en la base de datos
                    'Obtiene los productos instalados
                    If Project IsNot Nothing Then

                        Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                        Dim Assemblies As List(Of CLS_SatelliteInfo) = SatelliteBAL.GetSatellites

                        If Assemblies IsNot Nothing AndAlso Assemblies.Count > 0 Then
                            For Each SatInfo In Assemblies
                                If SatInfo IsNot Nothing Then
                                    For i = 0 To SatellitesLayoutView.RowCount - 1
                                        ' Only the first matching card is updated before Exit For
                                        ' moves on to the next satellite; a satellite with no card
                                        ' is ignored.
                                        If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim.ToUpper, SatInfo.ProgramCode.Trim.ToUpper, True) = 0 Then
                                            SatellitesLayoutView.SetRowCellValue(i, ServerVersionLayoutViewColumn, SatInfo.Version)
                                            ' An empty AssemblyVersion leaves the card not
                                            ' installed, even though the satellite is registered.
                                            If String.IsNullOrEmpty(SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName).ToString) Then
                                            Else
                                                SatellitesLayoutView.SetRowCellValue(i, IsInstalledLayoutViewColumn, True)
                                                If Not String.IsNullOrEmpty(SatInfo.SerialKey) Then
                                                    SatellitesLayoutView.SetRowCellValue(i, ExpirationDateLayoutViewColumn, $"Expira: {SatInfo.ExpirationDate.ToShortDateString}")
                                                End If
                                                ' Identical strings skip the numeric comparison;
                                                ' otherwise both strings must parse as
                                                ' System.Version. For example, installed "1.2"
                                                ' against newest "1.10" compares 1.2 < 1.10 and sets
                                                ' HasUpdate, although a string comparison would
                                                ' order them the other way.
                                                If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(NewVersionLayoutViewColumn.FieldName).ToString.Trim, SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim, True) = 0 Then
                                                Else
                                                    Dim AssemplyVersion As New Version(SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim)
                                                    Dim SatelliteVersion As New Version(SatellitesLayoutView.GetDataRow(i).Item(NewVersionLayoutViewColumn.FieldName).ToString.Trim)
                                                    If AssemplyVersion < SatelliteVersion Then
                                                        'Existe una actualizacion disponible
                                                        SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)
                                                    End If
                                                End If
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        ' The "Minetra" card is marked installed whether or not it is registered,
                        ' and its ServerVersion comes from the EstuderVersion of the product
                        ' entity.
                        For i = 0 To SatellitesLayoutView.RowCount - 1
                            If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim.ToUpper, "Minetra".Trim.ToUpper, True) = 0 Then
                                SatellitesLayoutView.SetRowCellValue(i, IsInstalledLayoutViewColumn, True)
                                Dim EstuderBAL As New CoreFoundation.Estuder.DataLayer.CLS_ProductInfo
                                Dim Producto = EstuderBAL.GetEntityObject()
                                Dim VersionServidor = Producto.EstuderVersion
                                SatellitesLayoutView.SetRowCellValue(i, ServerVersionLayoutViewColumn, VersionServidor)
                                ' The comparison is skipped when the versions match, NewVersion is
                                ' empty or AssemblyVersion is empty; only otherwise are both
                                ' parsed.
                                If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(NewVersionLayoutViewColumn.FieldName).ToString.Trim, SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim, True) = 0 OrElse SatellitesLayoutView.GetDataRow(i).Item(NewVersionLayoutViewColumn.FieldName).ToString = "" OrElse Not (SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName) <> "") Then
                                Else
                                    Dim AssemplyVersion As New Version(SatellitesLayoutView.GetDataRow(i).Item(AssemblyVersionLayoutViewColumn.FieldName).ToString.Trim)
                                    Dim SatelliteVersion As New Version(SatellitesLayoutView.GetDataRow(i).Item(NewVersionLayoutViewColumn.FieldName).ToString.Trim)
                                    If AssemplyVersion < SatelliteVersion Then
                                        'Existe una actualizacion disponible
                                        SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)
                                    End If
                                End If
                                Exit For
                            End If
                        Next
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"GetActualAssemblies: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Sets HasUpdate on every card whose name matches a registered satellite without regard to
    ''' case, without comparing versions. Like the other loaders it first copies the project's
    ''' connection settings, and it does nothing without a project or bound data.
    ''' </summary>
    Public Sub GetActualSatelites()
        Try
            'Setear la conexión a la base de datos de sistema del proyecto
            Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            If Project IsNot Nothing Then
                PROCNASA.GLOBAL.CONFIG = ProjectBAL.GetConnectionStringsObject(Project)
            End If
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) AndAlso SatellitesGridControl.DataSource IsNot Nothing AndAlso Project IsNot Nothing Then
                Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                Dim Assemblies As List(Of CLS_SatelliteInfo) = SatelliteBAL.GetSatellites
                If Assemblies IsNot Nothing AndAlso Assemblies.Count > 0 Then
                    'Buscar en la lista, los satelites que estan instalados
                    For Each SatInfo In Assemblies
                        If SatInfo IsNot Nothing Then
                            For i = 0 To SatellitesLayoutView.RowCount - 1
                                If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim, SatInfo.ProgramCode.Trim.ToUpper, True) = 0 Then
                                    SatellitesLayoutView.SetRowCellValue(i, HasUpdateLayoutViewColumn, True)

                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"GetActualSatelites: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene los seriales de los satelites
    ''' </summary>
    Public Sub GetActualSerialKeys()
        'Obtiene los seriales de los satelites
        'Setear la conexión a la base de datos de sistema del proyecto
        Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
        If Project IsNot Nothing Then
            PROCNASA.GLOBAL.CONFIG = ProjectBAL.GetConnectionStringsObject(Project)
        End If
        If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ' Writes each registered satellite's key into the matching card's SerialKey cell, or
            ' "VERSION DEMO" when the key is empty; cards of unregistered programs keep their
            ' value. Unlike the other loaders it has no Try, so errors reach the caller.
            Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
            Dim Assemblies As List(Of CLS_SatelliteInfo) = SatelliteBAL.GetSatellites
            If Assemblies IsNot Nothing AndAlso Assemblies.Count > 0 Then
                'Buscar en la lista cual es el serial que está guardado
                'la busqueda la haremos por la descripcion del satelite.

                For Each SatInfo In Assemblies
                    For i = 0 To SatellitesLayoutView.RowCount - 1
                        ' The inner loop stops at the first card whose name matches the
                        ' satellite's ProgramCode without regard to case.
                        Dim SerialKey = SatInfo.SerialKey
                        If String.IsNullOrEmpty(SerialKey) Then
                            SerialKey = "VERSION DEMO"
                        End If

                        If String.Compare(SatellitesLayoutView.GetDataRow(i).Item(AssemblyNameLayoutViewColumn.FieldName).ToString.Trim, SatInfo.ProgramCode.Trim, True) = 0 Then
                            SatellitesLayoutView.SetRowCellValue(i, SerialKeyLayoutViewColumn, SerialKey)
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

#End Region

#Region "..::Metodos de Desinstalar Satelites::.."

    ''' <summary>
    ''' Removes a satellite in this order: its main menu entries, the client option type if its menu
    ''' level is gone, its eBook APPEXT information, the local registration, and the license-service
    ''' registration, whose errors are ignored. It then removes files and returns True; any other
    ''' error is rethrown with the method name.
    ''' </summary>
    Private Function UnistallSatellite(ByVal satelliteInfo As CLS_SatelliteInfo) As Boolean
        Try
            Dim ci = satelliteInfo

            'Elimina información de Menu Principal
            Dim MenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            MenuBAL.DeleteSatelliteMenu(ci.ProgramCode)

            'Elimina información de la opcion predefinida
            Dim ClientConfiguration As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            ' A positive option type whose menu level no longer exists after the menu deletion is
            ' reset through UpdateOptionTypeId.
            Dim OptionType As Integer = ClientConfiguration.GetOptionType
            If OptionType > 0 Then
                If MenuBAL.GetIdNIVMEN00(OptionType) = 0 Then
                    ClientConfiguration.UpdateOptionTypeId()
                End If
            End If

            'Elimina la información de productos satelites de la tabla APPEXT del eBook
            Dim AppExtAssemblyBookConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig
            AppExtAssemblyBookConfigBAL.DeleteAssemblyInformation(ci.ProgramCode)

            'Elimina satelite
            Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
            SatelliteBAL.UnregisterSatellite(ci.ProgramCode)

            Try
                Dim LicenseServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                LicenseServiceProxy.LicenseServiceActive()
                LicenseServiceProxy.UnregisterSatellite(Project.Id, ci.ProgramCode)
            Catch
            End Try

            'Borra dll del satelite
            Dim ProductsList As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML()
            ' The DLL list is used only when it contains a "Minetra" entry. A DLL of this
            ' satellite is deleted only if no other satellite lists the same file name. For
            ' example, if X and Y both list one shared DLL and X is removed, the DLL stays and
            ' only X's entries leave the saved list.
            If ProductsList IsNot Nothing Then
                If ProductsList.Any(Function(x) x.NameSatelite = "Minetra") Then
                    Dim SatellitesToDelete As List(Of CLS_ProductsDLL.SateliteInfo) = ProductsList.FindAll(Function(x) x.NameSatelite = ci.ProgramCode)
                    For Each ProductToDelete As CLS_ProductsDLL.SateliteInfo In SatellitesToDelete
                        If ProductsList.Find(Function(x) x.NameSatelite <> ci.ProgramCode AndAlso x.NameDll = ProductToDelete.NameDll) Is Nothing Then
                            Dim DllPath As String = $"{Application.StartupPath}\{ProductToDelete.NameDll}"
                            If IO.File.Exists(DllPath) Then IO.File.Delete(DllPath)
                        End If
                    Next
                    ProductsList.RemoveAll(Function(x) x.NameSatelite = ci.ProgramCode)
                    CLS_ProductsDLL.SaveXML(ProductsList)
                    Return True
                End If
            End If

            ' Without a usable DLL list, the product is deleted through the web service when
            ' online; if that call fails or there is no connection, the program's own .exe in the
            ' application folder is deleted instead.
            If CLS_ProductsProcess.IsConectedToInternet() Then
                If CLS_ProductsProcess.DeleteProductoByWs(ci.ProgramCode, ci.Version, "") Then
                    Return True
                Else
                    Dim ExePath As String = $"{ Application.StartupPath}\{ci.ProgramCode}.exe"
                    If IO.File.Exists(ExePath) Then IO.File.Delete(ExePath)
                End If
            Else
                Dim ExePath As String = $"{ Application.StartupPath}\{ci.ProgramCode}.exe"
                If IO.File.Exists(ExePath) Then IO.File.Delete(ExePath)
            End If

            Return True
        Catch ex As Exception
            Throw New Exception($"UnistallSatellite: {ex.Message}")
        End Try
    End Function

#End Region

End Class
End Namespace
