' Installs, updates and checks satellite products for one or more projects, and reports every step
' to a background callback as PROGRESS, PROGRESS_REQUIREMENT or custom loading events. The
' installer class builds a CLS_Processes object and copies its settings onto it: callback,
' satellite name, old and new versions, project and backup flags. It calls Initialize to fix the
' file paths, then calls the step methods in a fixed order and stops at the first one that returns
' False. Most steps that change files or databases start a rollback chain when they fail, which
' undoes the earlier steps in reverse order; ProcessToPerform chooses between the update chain and
' the install chain. State is shared in two ways: the Installations list keeps release data found
' during downloads for later database updates, and process-wide globals are set before some
' database calls.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Ionic.Zip
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Classes
    ''' <summary>
    ''' Holds the settings a caller fills in before starting a run. Each public run method builds
    ''' its own CLS_Processes from these values, so changing a property affects only runs started
    ''' after the change.
    ''' </summary>
    Public Class CLS_SatelliteInstaller
        Public Property ProductsList As List(Of CLS_ProductoSatelliteInfo)
        Public Property SatelliteName As String
        Public Property SatelliteVersion As String
        Public Property KeepDownloadedFile As Boolean
        Public Property CallBack As CLS_BackgroundCallBack
        Public Property ProjectsList As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
        ''' <summary>
        ''' Collects the release information FindSatellite returns during downloads and installs.
        ''' UpdateSatellite(ProjectInfo) later looks entries up here by product and version, so it
        ''' can reuse them instead of asking the service again.
        ''' </summary>
        Public Property Installations As New List(Of ProductsService.CLS_InstalacionInfo)
        Public Property ProyectINFOInstall As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        ''' <summary>
        ''' Set only when an install or update run reaches its last step without an earlier step
        ''' returning False.
        ''' </summary>
        Public Property installComplete As Boolean
        ''' <summary>
        ''' Set only by VerifyRequirementInstall, when every check returned True, meaning no check
        ''' threw. Whether each requirement passed is carried in the PROGRESS_REQUIREMENT events,
        ''' not here.
        ''' </summary>
        Public Property VerifyComplete As Boolean
        ''' <summary>
        ''' Copied into CLS_Processes.ProcessToPerform, where it chooses the install rollback chain
        ''' over the update chain. NewInstallSatellites also uses it to choose which run method to
        ''' call.
        ''' </summary>
        Public Property isInstallProcess As Boolean
        ''' <summary>
        ''' When True, install and update runs skip both the database backup and ExecuteCHK, so only
        ''' files are replaced.
        ''' </summary>
        Public Property OnlyUpdateDlls As Boolean
        ''' <summary>
        ''' Filled by VerifyRequirementInstall from the disk-space check, so the UI can show the
        ''' estimated backup size after verification.
        ''' </summary>
        Public Property backupSize As Double
        ''' <summary>
        ''' Defaults to True. Combined with the release rules and OnlyUpdateDlls, it decides whether
        ''' BackupDB actually runs a backup; it also tells DiskSpace whether to measure anything at
        ''' all.
        ''' </summary>
        Public Property doBackup As Boolean = True

#Region "Verify Requirement"
        ''' <summary>
        ''' Runs the general checks in order: connection, folder permission, disk space, backup
        ''' permission. A check returns False only when it threw. A requirement that simply fails
        ''' still returns True, so the later checks run and the UI gets a status for each one.
        ''' </summary>
        Public Sub VerifyRequirement(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try
                ' A fresh CLS_Processes is built on every call, so backupSize and the running
                ' verifyOK result start again from zero and True.
                Dim CLS_Processes As New CLS_Processes With {.CallBack = CallBack, .doBackup = Me.doBackup}

                If Not CLS_Processes.CheckConnection() Then Exit Sub
                If Not CLS_Processes.DiskPermission() Then Exit Sub
                ' Without a project list, DiskSpace measures the backup size of the current global
                ' configuration only. With a list, it adds up the size of every project marked
                ' DoBackup.
                If ListProjectInfo Is Nothing Then
                    If Not CLS_Processes.DiskSpace() Then Exit Sub
                Else
                    If Not CLS_Processes.DiskSpace(ListProjectInfo) Then Exit Sub
                End If
                ' With a list, this also writes BackupPermission onto each project it reaches.
                ' UpdateSatellite(ProjectInfo) needs that flag later and skips any project where
                ' it is False.
                If Not CLS_Processes.BackupPermission(ListProjectInfo) Then Exit Sub
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Wraps VerifyRequirement in the loading events SHOWLOADING, FINISHVERIFY and HIDELOADING.
        ''' HIDELOADING is in Finally, so the loading indicator is closed on every path.
        ''' </summary>
        Public Sub VerifyRequirements(ProjectsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, "SHOWLOADING", Nothing)
                VerifyRequirement(ProjectsList)
                PostCallbackString(CallBack, "FINISHVERIFY", Nothing)
            Catch ex As Exception
                ' VerifyRequirement catches all of its own exceptions, so this branch is reached
                ' only when posting a callback event throws.
                PostCallbackString(CallBack, "ERROR", ex.Message)
            Finally
                PostCallbackString(CallBack, "HIDELOADING", Nothing)
            End Try
        End Sub
#End Region

#Region "Download Satellites"
        ''' <summary>
        ''' Replaces a satellite's files with a newer release. It does not back up the database and
        ''' does not run ExecuteCHK; UpdateSatellite(ProjectInfo) does that work per project later.
        ''' </summary>
        Public Sub DownloadSatellite(ProductInfo As CLS_ProductInfo)
            Try
                ' Initialize must come after the name and both versions are set, because
                ' CLS_PathFiles builds every download, backup and log path from those three
                ' values.
                Dim CLS_Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion}
                CLS_Processes.Initialize()

                ' The release is added to Installations as soon as it is found, before the
                ' download. The entry stays in the list even when a later step fails.
                If CLS_Processes.FindSatellite(True) Then
                    Installations.Add(CLS_Processes.InstalacionInfo)
                Else : Exit Sub
                End If
                If Not CLS_Processes.DownloadVersion() Then Exit Sub
                ' Running copies of the satellite are closed before any files are touched, since
                ' files in use by a running program could not be moved out of the install folder.
                If Not CLS_Processes.KillProcess() Then Exit Sub
                ' The old version's files are moved into the backup folder before new files
                ' arrive, so MoveFiles finds free names. CompressBackupFiles then zips that folder
                ' and deletes it.
                If Not CLS_Processes.BackCurrentVersion() Then Exit Sub
                If Not CLS_Processes.CompressBackupFiles() Then Exit Sub
                If Not CLS_Processes.unZipFile() Then Exit Sub
                If Not CLS_Processes.MoveFiles() Then Exit Sub
                ' DeleteZip also rewrites the DLL list and asks the web service to delete the old
                ' version. When KeepDownloadedFile is True, neither of those happens in this run.
                If Not KeepDownloadedFile Then CLS_Processes.DeleteZip()
            Catch ex As Exception
                ' A failure here is only written to the console. DownloadSatellites carries on
                ' with the next product and still posts FINISHED.
                Console.WriteLine(String.Format("DownloadSatellite: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Downloads each product in turn. Because DownloadSatellite swallows its own errors,
        ''' FINISHED is posted even when some products failed.
        ''' </summary>
        Public Sub DownloadSatellites(ProductsList As List(Of CLS_ProductInfo))
            Try
                PostCallbackString(CallBack, "SHOWLOADING", Nothing)
                For Each ProductInfo In ProductsList
                    DownloadSatellite(ProductInfo)
                Next
                PostCallbackString(CallBack, "FINISHED", Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, "ERROR", ex.Message)
            Finally
                PostCallbackString(CallBack, "HIDELOADING", Nothing)
            End Try
        End Sub
#End Region

#Region "Update Satellites"

#Region "Update specific origin database"
        ''' <summary>
        ''' Updates one project's databases: it saves its configuration, backs up its databases
        ''' once, then runs ExecuteCHK for each product that has a release available, recording 2
        ''' for success or 3 for failure in that product's UpdateCompleted.
        ''' </summary>
        Public Sub UpdateSatellite(ProjectInfo As CLS_ProjectInfo)
            Try
                ' BackupPermission is False on a new object and is set only by the
                ' BackupPermission check run with a project list. Verification must therefore run
                ' on this same object first, or the project is skipped.
                If Not ProjectInfo.BackupPermission Then Exit Sub
                Dim objConfig As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99
                ' The project's connection settings are loaded, completed from the XML schema and
                ' saved under a fixed configuration file name before any backup or check runs.
                objConfig = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetConnectionStringsObject(ProjectInfo)
                objConfig.LoadXMLSchema()
                objConfig.ConfigFileName = "LORVAVEX.sys"
                objConfig.Save()

                ' A single CLS_Processes instance serves the whole project. It is initialized here
                ' before any product name is known because SetProgressStatus writes its log
                ' through PathFiles.
                Dim CLS_Processes As New CLS_Processes With {.CallBack = Me.CallBack, .ProyectInfo = ProjectInfo}
                CLS_Processes.Initialize()
                ' The database backup runs once per project and before any product's ExecuteCHK.
                ' If it fails, none of the project's products are updated.
                If Not CLS_Processes.BackupDB(ProjectInfo.DoBackup) Then Exit Sub

                Dim ListInstallation = CLS_ProductsProcess.GetProducts(ProjectInfo)
                For Each product As CLS_ProductInfo In ProjectInfo.ProductsListInfo
                    Try
                        ' Products are matched to available releases by name, ignoring case. A
                        ' product with no release is skipped and keeps its current UpdateCompleted
                        ' value.
                        Dim SatelliteInfo = ListInstallation.Find(Function(x) x.Name.Equals(product.Name, StringComparison.OrdinalIgnoreCase))
                        If SatelliteInfo Is Nothing Then Continue For
                        With CLS_Processes
                            .SatelliteName = product.Name
                            .OldVersion = product.Version
                            .NewVersion = SatelliteInfo.Version
                        End With
                        ' Reuses release data cached by an earlier download. The name and version
                        ' must match exactly, including case; with no match InstalacionInfo
                        ' becomes Nothing and ExecuteCHK fetches the data again.
                        If Me.Installations IsNot Nothing Then CLS_Processes.InstalacionInfo = Me.Installations.Find(Function(x) x.Producto.Equals(CLS_Processes.SatelliteName) AndAlso x.Version.Equals(CLS_Processes.NewVersion))
                        ' Initialize runs again so the paths follow this product's name and
                        ' versions. The instance is reused, so private state such as listFiles and
                        ' NumIntentos carries over from the previous product.
                        CLS_Processes.Initialize()
                        ' CLS_ProjectInfo.UpdateCompleted reports 2 only when every product holds
                        ' 2. One product at 3, or one skipped at 0, makes the whole project report
                        ' 3.
                        If CLS_Processes.ExecuteCHK Then product.UpdateCompleted = 2 Else product.UpdateCompleted = 3

                    Catch ex As Exception
                        ' Each product has its own Catch, so an exception in one product does not
                        ' stop the rest of the project.
                        Console.WriteLine(String.Format("Updating{0}: {1}", product.Name, ex.Message))
                    End Try
                Next
            Catch ex As Exception
                Console.WriteLine(String.Format("UpdateSatellite: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Runs UpdateSatellite for each project in list order, inside the same loading events.
        ''' FINISHED is posted even if single projects or products failed, because those errors are
        ''' caught further down.
        ''' </summary>
        Public Sub UpdateSatellites(ProjectsProductsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, "SHOWLOADING", Nothing)
                For Each ProjectInfo In ProjectsProductsList
                    UpdateSatellite(ProjectInfo)
                Next
                PostCallbackString(CallBack, "FINISHED", Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, "ERROR", ex.Message)
            Finally
                PostCallbackString(CallBack, "HIDELOADING", Nothing)
            End Try
        End Sub
#End Region


        ''' <summary>
        ''' Builds one list of products to download across all projects. Every matching product gets
        ''' NewVersion set, but each name and version pair is added only once. Example: projects A
        ''' and B both have "tool" and 2.0 is available; both get NewVersion 2.0, and only A's
        ''' instance goes into the list.
        ''' </summary>
        Public Shared Function GetAllSatellitesUpdates(ProjectsList As List(Of CLS_ProjectInfo)) As List(Of CLS_ProductInfo)
            Try
                Dim ListForInstall As New List(Of CLS_ProductInfo)
                For Each ProjectInfo In ProjectsList
                    Dim ListInstallation = CLS_ProductsProcess.GetProducts(ProjectInfo)
                    ' A project whose ProductsListInfo is Nothing adds nothing to the list.
                    If ProjectInfo.ProductsListInfo IsNot Nothing Then
                        For Each product In ProjectInfo.ProductsListInfo
                            Dim SatelliteInfo = ListInstallation.Find(Function(x) x.Name.Equals(product.Name, StringComparison.OrdinalIgnoreCase))
                            If SatelliteInfo Is Nothing Then Continue For

                            product.NewVersion = SatelliteInfo.Version
                            ' The duplicate test compares name and new version, both ignoring
                            ' case, against entries already added. Whichever project comes first
                            ' supplies the instance that is kept.
                            If ListForInstall.Find(Function(x) x.Name.Equals(SatelliteInfo.Name, StringComparison.OrdinalIgnoreCase) AndAlso x.NewVersion.Equals(SatelliteInfo.Version, StringComparison.OrdinalIgnoreCase)) Is Nothing Then ListForInstall.Add(product)
                        Next
                    End If
                Next
                Return ListForInstall
            Catch ex As Exception
                ' Any failure, including GetProducts returning Nothing, is thrown again with the
                ' method name added in front of the message.
                Throw New Exception(String.Format("GetAllSatellitesUpdates: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Sends one custom step, such as SHOWLOADING, ERROR or FINISHED, with an optional text.
        ''' Callback is used with no Nothing check, so every wrapper that calls this needs CallBack
        ''' set.
        ''' </summary>
        Public Shared Sub PostCallbackString(Callback As CLS_BackgroundCallBack, StepCustom As String, str As String)
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = StepCustom, .StrValue = str})
        End Sub
#End Region

#Region "verify"

        ''' <summary>
        ''' The install-time version of VerifyRequirement. It also keeps the measured backup size
        ''' and checks the dependency rules of SatelliteName at SatelliteVersion, and only after all
        ''' of that sets VerifyComplete.
        ''' </summary>
        Public Sub VerifyRequirementInstall(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try
                Dim CLS_Processes As New CLS_Processes With {.CallBack = Me.CallBack, .doBackup = Me.doBackup}
                Dim res As Boolean
                res = CLS_Processes.CheckConnection()
                If Not res Then Exit Sub

                res = CLS_Processes.DiskPermission()
                If Not res Then Exit Sub

                ' The If operator evaluates only the branch it chooses, so exactly one DiskSpace
                ' overload runs.
                res = If(ListProjectInfo Is Nothing, CLS_Processes.DiskSpace(), CLS_Processes.DiskSpace(ListProjectInfo))
                If Not res Then Exit Sub

                ' backupSize is read right after DiskSpace, which is the only check that fills it.
                Me.backupSize = CLS_Processes.backupSize
                res = CLS_Processes.BackupPermission(ListProjectInfo)
                If Not res Then Exit Sub

                ' If SatelliteName or SatelliteVersion is Nothing, the dependency check skips its
                ' lookup. It then reports Error with an empty message, but still returns True.
                res = CLS_Processes.CheckRulesDependencia(Me.SatelliteName, Me.SatelliteVersion)
                If Not res Then Exit Sub
                Me.VerifyComplete = res
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Runs the install checks with no project list, so disk space and backup permission are
        ''' judged against the current global configuration only.
        ''' </summary>
        Public Sub VerifyRequirementstInstall()
            Try
                PostCallbackString(CallBack, "SHOWLOADING", Nothing)
                VerifyRequirementInstall()
                PostCallbackString(CallBack, "FINISHVERIFY", Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, "ERROR", ex.Message)
            Finally
                PostCallbackString(CallBack, "HIDELOADING", Nothing)
            End Try
        End Sub


#End Region

#Region "Install or Update Satellites"
        ''' <summary>
        ''' The full update of one satellite. The file steps run first (download, close, back up,
        ''' compress), then the database backup decision, then unzip, move, ExecuteCHK and cleanup.
        ''' Any step returning False ends the run, and installComplete stays False.
        ''' </summary>
        Public Sub UpdateSatellite(ProductInfo As CLS_ProductInfo)
            Try
                ' KeepDownloadedFile is forced to True on the process object, so a rollback keeps
                ' the downloaded zip. Whether the zip is deleted at the end is decided separately
                ' by this class's own KeepDownloadedFile.
                Dim CLS_Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = Me.ProyectINFOInstall, .ProcessToPerform = Me.isInstallProcess, .KeepDownloadedFile = True}
                CLS_Processes.Initialize()

                If CLS_Processes.FindSatellite(True) Then
                    Installations.Add(CLS_Processes.InstalacionInfo)
                Else : Exit Sub
                End If
                Dim res As Boolean

                res = CLS_Processes.DownloadVersion()
                If Not res Then Exit Sub
                res = CLS_Processes.KillProcess()
                If Not res Then Exit Sub
                res = CLS_Processes.BackCurrentVersion()
                If Not res Then Exit Sub
                res = CLS_Processes.CompressBackupFiles()
                If Not res Then Exit Sub

                ' Release data is fetched again to read its rules. If the service returns Nothing,
                ' reading Reglas throws, and the outer Catch ends the run.
                Dim obj1 As ProductsService.CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
                Dim doBack As Boolean = True
                ' A rule with Accion 3 turns off the database backup for this release.
                If obj1.Reglas IsNot Nothing AndAlso obj1.Reglas.Any(Function(x) x.Accion = 3) Then
                    doBack = False
                End If

                If OnlyUpdateDlls Then
                    doBack = False
                End If

                ' A backup runs only if doBackup is True, no Accion 3 rule exists and
                ' OnlyUpdateDlls is False. Example: doBackup True with an Accion 3 rule gives
                ' False, and BackupDB reports the backup as skipped.
                If Not Me.doBackup OrElse Not doBack Then
                    doBack = False
                Else
                    doBack = True
                End If
                ' The database backup comes after the file backup and before unzipping. If it
                ' fails, ReverseStep(BackupDB) restores the old files from the backup zip.
                res = CLS_Processes.BackupDB(doBack)
                If Not res Then Exit Sub
                res = CLS_Processes.unZipFile()
                If Not res Then Exit Sub
                res = CLS_Processes.MoveFiles()
                If Not res Then Exit Sub

                ' With OnlyUpdateDlls the database checker is not run, so only files are swapped.
                If Not OnlyUpdateDlls Then
                    res = CLS_Processes.ExecuteCHK()
                    If Not res Then Exit Sub
                End If

                If Not KeepDownloadedFile Then
                    res = CLS_Processes.DeleteZip()
                    If Not res Then Exit Sub
                End If
                ' When KeepDownloadedFile is True the zip is kept, and res still holds True from
                ' the last step that ran.
                Me.installComplete = res
            Catch ex As Exception
                Console.WriteLine(String.Format("DownloadSatellite: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' The first installation of a satellite. There are no old files to close, back up or
        ''' compress, so the new files go straight into place and the database backup and ExecuteCHK
        ''' follow.
        ''' </summary>
        Public Sub NewInstallSatellite(ProductInfo As CLS_ProductInfo)
            Try
                ' ProcessToPerform comes from isInstallProcess. It is what makes unZipFile,
                ' MoveFiles and ExecuteCHK roll back with the install chain when they fail.
                Dim CLS_Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = Me.ProyectINFOInstall, .ProcessToPerform = Me.isInstallProcess, .KeepDownloadedFile = True}
                CLS_Processes.Initialize()

                If CLS_Processes.FindSatellite(True) Then
                    Installations.Add(CLS_Processes.InstalacionInfo)
                Else : Exit Sub
                End If
                Dim res As Boolean

                res = CLS_Processes.DownloadVersion()
                If Not res Then Exit Sub
                ' Here unzip and move run before the backup decision, the reverse of the update
                ' order, because the install path has no earlier file backup to wait for.
                res = CLS_Processes.unZipFile()
                If Not res Then Exit Sub
                res = CLS_Processes.MoveFiles()
                If Not res Then Exit Sub

                Dim obj1 As ProductsService.CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
                Dim doBack As Boolean = True
                ' Same backup rules as the update path: an Accion 3 rule, OnlyUpdateDlls or
                ' doBackup False each turn the backup off.
                If obj1.Reglas IsNot Nothing AndAlso obj1.Reglas.Any(Function(x) x.Accion = 3) Then
                    doBack = False
                End If

                If OnlyUpdateDlls Then
                    doBack = False
                End If

                If Not Me.doBackup OrElse Not doBack Then
                    doBack = False
                Else
                    doBack = True
                End If
                res = CLS_Processes.BackupDB(doBack)
                If Not res Then Exit Sub
                ' With OnlyUpdateDlls the install ends after the backup step, without running
                ' ExecuteCHK.
                If Not OnlyUpdateDlls Then
                    res = CLS_Processes.ExecuteCHK()
                    If Not res Then Exit Sub
                End If

                If Not KeepDownloadedFile Then
                    res = CLS_Processes.DeleteZip()
                    If Not res Then Exit Sub
                End If
                ' installComplete is set only if every earlier step succeeded.
                Me.installComplete = res
            Catch ex As Exception
                Console.WriteLine(String.Format("NewInstallSatellite: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Picks the install path or the update path from isInstallProcess and wraps it in the
        ''' loading events. FINISHED is posted even after a failed run, since both paths catch their
        ''' own errors.
        ''' </summary>
        Public Sub NewInstallSatellites(ProductInfo As CLS_ProductInfo)
            Try
                PostCallbackString(CallBack, "SHOWLOADING", Nothing)
                If isInstallProcess Then
                    NewInstallSatellite(ProductInfo)
                Else
                    UpdateSatellite(ProductInfo)
                End If
                PostCallbackString(CallBack, "FINISHED", Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, "ERROR", ex.Message)
            Finally
                PostCallbackString(CallBack, "HIDELOADING", Nothing)
            End Try
        End Sub
#End Region

#Region "Structures"
        ''' <summary>
        ''' The payload of each PROGRESS event. SetProgressStatus always fills ProductName, Version
        ''' and, when a project is set, ProyectId, so callers fill only the step, status, progress
        ''' and message.
        ''' </summary>
        Public Class StatusStep
            Public Property ProyectId As Integer
            Public Property ProductName As String
            Public Property Version As String
            Public Property CurrentStep As CLS_Process.StepTypeUpdate
            Public Property Status As CLS_Process.StatusStepType
            Public Property ProgressAmount As Integer
            Public Property Message As String
        End Class
        ''' <summary>
        ''' The payload of each PROGRESS_REQUIREMENT event. ProductName is filled only by the
        ''' dependency check, where it names the missing dependency the UI can offer to install.
        ''' </summary>
        Public Class StatusVerifyStep
            Public Property ProductName As String
            Public Property CurrentStep As CLS_Process.VerifySteps
            Public Property ProgressAmount As Integer
            Public Property Message As String
            Public Property Status As CLS_Process.StatusStepType
        End Class
#End Region

#Region "Inherit Class"

        ''' <summary>
        ''' A project with the extra fields the installer needs: its products, its backup choice and
        ''' the backup permission found during verification. Instances usually come from Convert.
        ''' </summary>
        Public Class CLS_ProjectInfo
            Inherits LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

            Public Property ProductsListInfo As List(Of CLS_ProductInfo)
            ''' <summary>
            ''' Written by CLS_Processes.BackupPermission when it is given a project list, and read
            ''' by UpdateSatellite(ProjectInfo) as a gate.
            ''' </summary>
            Public Property BackupPermission As Boolean
            ''' <summary>
            ''' Computed from the products on every read and never stored. Example: products at 2
            ''' and 2 give 2; 2 and 3 give 3; 2 and 0 give 3. A list that is Nothing or empty gives
            ''' 2.
            ''' </summary>
            Public Property UpdateCompleted As Integer
                Get
                    Dim completa As Boolean = True
                    If ProductsListInfo IsNot Nothing AndAlso ProductsListInfo.Count > 0 Then
                        For Each product In ProductsListInfo
                            If product.UpdateCompleted <> 2 Then
                                completa = False
                                Exit For
                            End If
                        Next
                    End If
                    If completa = False Then Return 3 Else Return 2
                End Get
                Private Set(value As Integer)

                End Set
            End Property
            ''' <summary>
            ''' Read by DiskSpace, BackupPermission and UpdateSatellite(ProjectInfo). When False,
            ''' the project's size is not counted, its permission is treated as granted and its
            ''' BackupDB call is told to skip.
            ''' </summary>
            Public Property DoBackup As Boolean
            ''' <summary>
            ''' Copies every writable property from a base project onto a new derived instance using
            ''' reflection. The derived-only properties stay at their defaults, so ProductsListInfo,
            ''' BackupPermission and DoBackup must be set afterwards.
            ''' </summary>
            Public Shared Function Convert(SourceObject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As CLS_ProjectInfo
                Try
                    If SourceObject Is Nothing Then Throw New Exception("No recibí una instancia del objeto.")

                    Dim Target As New CLS_ProjectInfo
                    ' Properties are read from the source's runtime type. The target derives from
                    ' that base, so each property declared on the base can be set on it.
                    Dim properties = SourceObject.GetType().GetProperties()

                    If properties IsNot Nothing AndAlso properties.Length > 0 Then
                        For i As Integer = 0 To properties.Length - 1
                            Dim propertyChange = properties(i)
                            If propertyChange.CanWrite Then
                                propertyChange.SetValue(Target, propertyChange.GetValue(SourceObject, Nothing), Nothing)
                            End If
                        Next
                    End If
                    Return Target
                Catch ex As Exception
                    ' The error is written to the console and thrown again with a "Convert:"
                    ' prefix. A source of Nothing reaches this point through the exception thrown
                    ' above.
                    Dim msg As String = String.Format("Convert: {0}", ex.Message)
                    Console.WriteLine(msg)
                    Throw New Exception(msg)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' A satellite product that also carries the release offered for it and the result of its
        ''' database update.
        ''' </summary>
        Public Class CLS_ProductInfo
            Inherits CLS_ProductoSatelliteInfo

            ''' <summary>
            ''' Set by GetAllSatellitesUpdates to the version the service offers. Run methods pass
            ''' it on to CLS_Processes.NewVersion.
            ''' </summary>
            Public Property NewVersion As String

            ''' <summary>
            ''' 0 until an update is tried, then 2 for success or 3 for failure, as set by
            ''' UpdateSatellite(ProjectInfo).
            ''' </summary>
            Public Property UpdateCompleted As Integer

            ''' <summary>
            ''' The same reflection copy as CLS_ProjectInfo.Convert. NewVersion and UpdateCompleted
            ''' start empty and 0 on the new instance.
            ''' </summary>
            Public Shared Function Convert(SourceObject As CLS_ProductoSatelliteInfo) As CLS_ProductInfo
                Try
                    If SourceObject Is Nothing Then Throw New Exception("No recibí una instancia del objeto.")

                    Dim Target As New CLS_ProductInfo
                    Dim properties = SourceObject.GetType().GetProperties()

                    If properties IsNot Nothing AndAlso properties.Length > 0 Then
                        For i As Integer = 0 To properties.Length - 1
                            Dim propertyChange = properties(i)
                            If propertyChange.CanWrite Then
                                propertyChange.SetValue(Target, propertyChange.GetValue(SourceObject, Nothing), Nothing)
                            End If
                        Next
                    End If
                    Return Target
                Catch ex As Exception
                    Dim msg As String = String.Format("Convert: {0}", ex.Message)
                    Console.WriteLine(msg)
                    Throw New Exception(msg)
                End Try
            End Function

        End Class
#End Region

#Region "Process"


        ''' <summary>
        ''' Carries out the single steps of a verification, install or update, and rolls them back.
        ''' Initialize must run after SatelliteName, OldVersion and NewVersion are set and before
        ''' any step that uses PathFiles, including the logging inside SetProgressStatus.
        ''' </summary>
        Public Class CLS_Processes
            ''' <summary>
            ''' Names of the files and folders MoveFiles placed in the install folder. The rollback
            ''' uses this list to move exactly those entries back into the extraction folder.
            ''' </summary>
            Dim listFiles As New List(Of String)
            ''' <summary>
            ''' Download attempt counter, starting at 1. tryReDownload raises it on each retry, and
            ''' DownloadVersion shows it in the retry message.
            ''' </summary>
            Dim NumIntentos As Integer = 1
            Dim listOldFiles As New List(Of String)
            Dim IsProcessing As Boolean = False
            ''' <summary>
            ''' Every file and database step checks this at its start. When True, the step throws
            ''' and goes through its normal error and rollback path.
            ''' </summary>
            Dim isCancelled As Boolean = False

            ''' <summary>
            ''' Turns the asynchronous WebClient download into a blocking call: DownloadVersion
            ''' resets it, starts the download, then waits until DownloadFileCompleted sets it.
            ''' </summary>
            Dim completeEvent As New Threading.ManualResetEventSlim(False)
            Dim PathFiles As CLS_PathFiles
            Dim myWebClient As WebClient
            ''' <summary>
            ''' The running result of the verification checks. Each check after the first combines
            ''' its own result with this one, so once a check fails it stays False.
            ''' </summary>
            Dim verifyOK As Boolean = False
            Public Property SatelliteName As String
            Public Property OldVersion As String
            Public Property NewVersion As String
            Public Property ProyectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Public Property InstalacionInfo As ProductsService.CLS_InstalacionInfo
            Public Property Automatic As Boolean
            Public Property CallBack As CLS_BackgroundCallBack
            ''' <summary>
            ''' Read only by DeleteDownloadedFiles during rollback. When True, the downloaded zip
            ''' survives a rollback; the extraction folder is still removed.
            ''' </summary>
            Public Property KeepDownloadedFile As Boolean
            ''' <summary>
            ''' True for a first installation. unZipFile, MoveFiles and ExecuteCHK then roll back
            ''' with ReverseStepInstall instead of ReverseStep.
            ''' </summary>
            Public Property ProcessToPerform As Boolean
            ''' <summary>
            ''' Added to for each project marked DoBackup when DiskSpace is given a list, or set to
            ''' one measurement when it is not. The total is compared with the free whole gigabytes.
            ''' </summary>
            Public Property backupSize As Double
            Public Property doBackup As Boolean

#Region "Verificación"
            ''' <summary>
            ''' Runs only the connection check.
            ''' </summary>
            Public Sub StartVerify()
                CheckConnection()
            End Sub

            ''' <summary>
            ''' 1.El equipo esta conectado a internet
            ''' </summary>
            ''' <returns></returns>
            Public Function CheckConnection() As Boolean
                Dim status As New StatusVerifyStep()
                Try
                    status.CurrentStep = CLS_Process.VerifySteps.Connection
                    status.Status = CLS_Process.StatusStepType._Waiting
                    status.Message = "Revisando conexión."
                    SetRequirementStatus(status)

                    Dim res As Boolean
                    Dim msg As String = String.Empty
                    ' Return True below only means the check ran. Being offline is reported as an
                    ' Error status and by setting verifyOK to False, so the later checks still
                    ' run.
                    res = CLS_ProductsProcess.IsConectedToInternet()
                    msg = IIf(res, "OK", "El equipo no esta conectado a internet. Favor de verificar su conexion y que esta tenga acceso a internet.")

                    verifyOK = res
                    With status
                        status.Status = If(res, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = msg
                    End With
                    SetRequirementStatus(status)
                    Return True
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.Connection
                    status.Message = String.Format("No se pudo validar el requerimiento: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 2. Que tenga permiso de lectura y escritura en las carpetas de instalación, por ejemplo C:Isios
            ''' </summary>
            ''' <returns></returns>
            Public Function DiskPermission() As Boolean
                Dim status As New StatusVerifyStep()
                Try
                    status.CurrentStep = CLS_Process.VerifySteps.PermissionFolder
                    status.Status = CLS_Process.StatusStepType._Waiting
                    status.Message = "Revisando permiso a la carpeta."
                    SetRequirementStatus(status)

                    Dim hasPermission As Boolean = False

                    Try
                        ' Permission is judged by whether the access-control list of the startup
                        ' folder can be read. Any exception, such as access denied, counts as no
                        ' permission.
                        Dim di = IO.Directory.GetAccessControl(Application.StartupPath)
                        hasPermission = True
                    Catch ex As Exception
                        hasPermission = False
                    End Try

                    Dim msg As String
                    msg = IIf(hasPermission, "OK", "No se tiene permisos de escritura en la ruta principal de instalación.")
                    ' IIf(verifyOK, hasPermission, verifyOK) works as verifyOK And hasPermission.
                    ' Example: True and False gives False; once False, it stays False whatever
                    ' this check finds.
                    verifyOK = IIf(verifyOK, hasPermission, verifyOK)
                    With status
                        .Status = If(hasPermission, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = msg
                    End With
                    SetRequirementStatus(status)
                    Return True
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.PermissionFolder
                    status.Message = String.Format("No se pudo validar el requerimiento: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 3. Por lo menos con uno Gb de espacio disponible
            ''' </summary>
            ''' <returns></returns>
            Public Function DiskSpace(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim status As New StatusVerifyStep()
                Try
                    status.CurrentStep = CLS_Process.VerifySteps.AvaliableSpace
                    status.Status = CLS_Process.StatusStepType._Waiting
                    status.Message = "Revisando cantidad de espacio disponible."
                    SetRequirementStatus(status)

                    'Bandera para validar si el sistema debe realizar el respaldo de la bd
                    If Not doBackup Then
                        With status
                            .Status = CLS_Process.StatusStepType._Completed
                            .Message = "Validación omitida al no requerir respaldo."
                        End With
                        SetRequirementStatus(status)

                        Return True
                    End If


                    'Calcular el espacio necesario parah realizar el bacup de las bases de datos pasadas                    
                    If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then

                        Dim clsProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        For Each proyect In ProjectList
                            ' Each project's connection settings are put into the shared global
                            ' configuration before its backup size is measured. When the loop
                            ' ends, the last project's settings are still the global
                            ' configuration.
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = clsProject.GetConnectionStringsObject(proyect)
                            If proyect.DoBackup Then backupSize += CLS_ProductsProcess.CheckSizeBackupDB()
                        Next
                    Else
                        backupSize = CLS_ProductsProcess.CheckSizeBackupDB()
                    End If


                    ' The drive is taken from the first character of the startup path, for example
                    ' C. A network path starting with a backslash gives a name DriveInfo rejects;
                    ' the exception lands in the Catch and the check returns False.
                    Dim diskName As String = Application.StartupPath.Substring(0, 1)
                    Dim disk As New System.IO.DriveInfo(diskName)

                    Dim hasPermission As Boolean = False
                    Dim msg As String = String.Empty

                    If disk.IsReady Then
                        ' Free space is rounded to whole gigabytes of 1024³ bytes, with VB
                        ' rounding sending halves to the even number. Example: 1.4 GB gives 1 and
                        ' fails the check below; 1.6 GB gives 2 and passes.
                        Dim gigas As Long = Math.Round(disk.AvailableFreeSpace / (1024 * 1024 * 1024))
                        If gigas > 1 Then
                            hasPermission = True
                        Else
                            msg = "El equipo no cuenta con la memoria necesaria. Se recomienda tener al menos 1Gb disponible para un correcto funcionamiento."
                        End If

                        ' The backup must fit on this drive only when the database is local. For a
                        ' remote database a shortage only adds an advisory message and the step
                        ' stays Completed if the 1 GB test passed.
                        If gigas < backupSize Then
                            If CLS_ProductsProcess.IsLocalDB Then
                                hasPermission = False
                                msg = String.Format("El equipo no cuenta con la memoria necesaria para el respaldo de base de datos. Espacio requerido {0} Gigabytes aprox.", backupSize)
                            Else
                                msg = String.Format("Considere tener al menos {0} Gigabytes de espacio diponible en el servidor de base dedatos para los respaldos", backupSize)
                            End If
                        End If
                    End If

                    verifyOK = IIf(verifyOK, hasPermission, verifyOK)

                    With status
                        .Status = If(hasPermission, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        ' A drive that is not ready leaves hasPermission False and msg empty, so
                        ' the status is Error while the message text reads OK.
                        .Message = If(String.IsNullOrEmpty(msg), "OK", msg)
                    End With
                    SetRequirementStatus(status)
                    Return True
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.AvaliableSpace
                    status.Message = String.Format("No se pudo validar el requerimiento: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 4. Con permiso de respaldo
            ''' </summary>
            Public Function BackupPermission(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim status As New StatusVerifyStep()
                Try
                    status.CurrentStep = CLS_Process.VerifySteps.BackupPermission
                    status.Status = CLS_Process.StatusStepType._Waiting
                    status.Message = "Revisando permisivo de respaldo de BD."
                    SetRequirementStatus(status)

                    Dim backuppermisssion As Boolean
                    Dim msg As String = String.Empty

                    ' Each project marked DoBackup is checked against its own connection settings;
                    ' a project without DoBackup counts as permitted. The result is stored on the
                    ' project for UpdateSatellite(ProjectInfo).
                    If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then
                        Dim clsProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        For Each proyect In ProjectList
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = clsProject.GetConnectionStringsObject(proyect)
                            If Not proyect.DoBackup Then
                                backuppermisssion = True
                            Else
                                backuppermisssion = CLS_ProductsProcess.HasBackupPermission()
                            End If
                            proyect.BackupPermission = backuppermisssion
                            ' The loop stops at the first project without permission. Example: for
                            ' A granted, B denied, C, project C is never checked and keeps the
                            ' BackupPermission it already had, which is False on a fresh object.
                            If Not proyect.BackupPermission Then Exit For
                        Next
                    Else
                        ' With no list, only the current global configuration is checked and
                        ' nothing is stored on any project.
                        backuppermisssion = CLS_ProductsProcess.HasBackupPermission()
                    End If

                    msg = IIf(backuppermisssion, "OK", "El usuario actual no tiene permisos para respaldar la Base de datos. Poder realizar un respaldo permite la restauracion del sitema en caso de un error.")

                    verifyOK = IIf(verifyOK, backuppermisssion, verifyOK)

                    With status

                        .Status = If(backuppermisssion, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = msg
                    End With
                    SetRequirementStatus(status)
                    Return True
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.BackupPermission
                    status.Message = String.Format("No se pudo validar el requerimiento: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                    Return False
                End Try
            End Function


            ''' <summary>
            ''' 5. Validacion de reglas de dependecia, DEPENDENCIA debe de tener un valor para que se valide.
            ''' </summary>
            Public Function CheckRulesDependencia(SatelliteName As String, NewVersion As String) As Boolean
                Dim status As New StatusVerifyStep()
                Try

                    status.CurrentStep = CLS_Process.VerifySteps.Dependence
                    status.Status = CLS_Process.StatusStepType._Waiting
                    status.Message = "Revisando si depende otro producto."
                    SetRequirementStatus(status)
                    Dim res As Boolean
                    Dim msg As String = String.Empty
                    Dim finalMsg As String = String.Empty
                    Dim productName As String = String.Empty

                    If SatelliteName IsNot Nothing AndAlso NewVersion IsNot Nothing Then
                        ' The release data is kept in InstalacionInfo, so later steps on this same
                        ' instance can use it without asking the service again.
                        Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                        res = True
                        finalMsg = "Ok"

                        ' Only rules with Accion 1 are dependency rules. The installed satellite
                        ' list is loaded once, and only when at least one such rule exists.
                        If Me.InstalacionInfo IsNot Nothing AndAlso Me.InstalacionInfo.Reglas IsNot Nothing AndAlso Me.InstalacionInfo.Reglas.Any(Function(x) x.Accion = 1) Then
                            Dim projects As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()
                            Dim satellites = projects.GetSatellites()
                            For i = 0 To Me.InstalacionInfo.Reglas.Length - 1

                                ' A dependency rule with an empty Parametros is ignored.
                                If Me.InstalacionInfo.Reglas(i).Accion = 1 AndAlso Not String.IsNullOrEmpty(Me.InstalacionInfo.Reglas(i).Parametros) Then

                                    'validar que el programa de dependencia, enviado en el parametro sea uno real
                                    If satellites.Find(Function(x) x.ProgramCode.ToUpper() = Me.InstalacionInfo.Reglas(i).Parametros.ToUpper.Trim()) Is Nothing Then
                                        res = False
                                        ' When several dependencies are missing, each one
                                        ' overwrites the message and productName, so the last one
                                        ' in rule order is the one reported.
                                        finalMsg = String.Format("{2}Para poder instalar {0}, primero necesita tener instalado {1}.{2}¿Desea instalar {1}?", SatelliteName, Me.InstalacionInfo.Reglas(i).Parametros.Trim(), vbCrLf)

                                        productName = Me.InstalacionInfo.Reglas(i).Parametros.Trim()
                                    End If
                                End If
                            Next
                        End If
                    End If

                    msg = IIf(res, finalMsg, finalMsg)
                    verifyOK = IIf(verifyOK, res, verifyOK)

                    Dim new123 = New CLS_Processes

                    With status

                        .Status = If(res, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = msg
                        .ProductName = productName

                    End With
                    SetRequirementStatus(status)
                    Return True
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.Dependence
                    status.Message = String.Format("No se pudo validar el requerimiento: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Offers to install a missing dependency through a login dialog. On success it
            ''' registers the satellite, reloads the download list control, shows the calling form
            ''' again and starts that form's verification on a new callback thread. No Return is
            ''' reached, so the function gives False.
            ''' </summary>
            Public Function InstallDependency(ProyectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, NameProduct As String, NameForm As Object, processToPerform As Boolean) As Boolean
                Dim status As New StatusVerifyStep()
                Try
                    If ProyectInfo IsNot Nothing AndAlso NameProduct IsNot Nothing Then
                        Dim clsProduct As New CLS_ProductsProcess
                        ' The dependency must be one of the project's available products, matched
                        ' by exact name. Otherwise nothing happens.
                        Dim ProductInfo = CLS_ProductsProcess.GetProducts(ProyectInfo).Find(Function(x) x.Name = NameProduct)
                        Dim Result As Boolean = False
                        If ProductInfo IsNot Nothing Then

                            Dim SecureLogin As New Forms.xCNC270010 With {.SatelliteName = ProductInfo.Name,
                                                                          .SatelliteVersion = ProductInfo.Version,
                                                                          .ProyectName = ProyectInfo
                                                                          }
                            Using frm As Forms.xCNC270010 = SecureLogin
                                frm.NameForm = frm
                                frm.EnableForm = True
                                frm.ShowDialog()
                                Result = frm.Result
                            End Using
                            ' The satellite is registered only when the dialog reports success;
                            ' the form is shown again either way.
                            If Result Then
                                Dim NewCLS As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                                NewCLS.RegisterSatellite(ProductInfo.Name, ProductInfo.Version)
                                Dim Control As New Controls.DownloadSatellitesXtraUserControl
                                Control.LoadData()
                            End If

                            ' NameForm is typed Object, so Show and VerificationRequirement are
                            ' late-bound calls that are resolved at run time.
                            NameForm.Show()

                            ' A new callback replaces the old one, so events from this instance go
                            ' to whoever listens on the new object.
                            Me.CallBack = New CLS_BackgroundCallBack

                            Me.CallBack.RunMethod(New System.Threading.Thread(Sub() NameForm.VerificationRequirement()))

                        End If
                    End If
                Catch ex As Exception
                    status.CurrentStep = CLS_Process.VerifySteps.Dependence
                    status.Message = String.Format("InstallDependency: [{0}]", ex.Message)
                    status.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(status)
                End Try
            End Function
#End Region
            ''' <summary>
            ''' 1
            ''' </summary>
            ''' <param name="CompleteInstall"></param>
            ''' <returns></returns>
            Public Function FindSatellite(CompleteInstall As Boolean) As Boolean
                ' Gets the release data for SatelliteName at NewVersion and reports progress at 0,
                ' 40, 80 and 100. When the release has a bulletin it also sends a BOLETIN event.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.SearchSatellite, .Status = CLS_Process.StatusStepType._Waiting, .ProgressAmount = 0, .Message = "Buscando satelite..."}
                Try
                    SetProgressStatus(status, "Buscando producto...")

                    ' An offline machine fails the search at once, before the service is asked.
                    If Not CLS_ProductsProcess.IsConectedToInternet Then Throw New Exception("No se ha establecido conexión con www.updates.example")
                    status.ProgressAmount = 40
                    SetProgressStatus(status)

                    Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                    status.ProgressAmount = 80
                    SetProgressStatus(status)

                    ' A release with no download URL counts as not found, since DownloadVersion
                    ' needs that URL.
                    If InstalacionInfo Is Nothing OrElse String.IsNullOrEmpty(InstalacionInfo.URLDescarga) Then
                        Throw New Exception("No se pudo recuperar la información del producto a descargar.")
                    Else
                        If Not String.IsNullOrEmpty(InstalacionInfo.Boletin) Then
                            ' BoolValue tells the UI whether the bulletin also has a link, which
                            ' is True when URLBoletin is not empty.
                            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "BOLETIN", .StrValue = SatelliteName, .MssgGral = String.Format("Boletin: {0}{1}", vbCrLf, InstalacionInfo.Boletin), .BoolValue = If(String.IsNullOrEmpty(InstalacionInfo.URLBoletin), False, True)})
                        End If
                    End If

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Búsqueda finalizada"
                    SetProgressStatus(status, "Búsqueda finalizada")
                    ' With CompleteInstall False the function ends without a Return and gives
                    ' False even when the search succeeded, so callers pass True.
                    If CompleteInstall Then Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 2
            ''' </summary>
            ''' <returns></returns>
            Public Function DownloadVersion() As Boolean
                ' Makes sure a valid zip of the new version exists in the download folder. An
                ' existing non-empty file is reused; otherwise the file is downloaded. The result
                ' counts only if the zip can be opened, and any failure goes to tryReDownload.
                Try
                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                    status.Message = If(NumIntentos = 1, "Descargando...", String.Format("Reintento {0}...", NumIntentos))
                    SetProgressStatus(status, "Descargando producto...")

                    ' The download folder lives under the application-data folder and is created
                    ' on first use.
                    If Not IO.Directory.Exists(PathFiles.DownloadFullFolderName) Then IO.Directory.CreateDirectory(PathFiles.DownloadFullFolderName)

                    Dim validDownload As Boolean = False

                    ' A file left over from an earlier run is reused without downloading. If it is
                    ' damaged, the zip check below fails and the retry deletes it.
                    If IO.File.Exists(PathFiles.DownloadFullFileName) AndAlso New IO.FileInfo(PathFiles.DownloadFullFileName).Length > 0 Then
                        validDownload = True
                    Else
                        ' An empty file counts as a failed earlier download, so it is removed
                        ' before downloading again.
                        If IO.File.Exists(PathFiles.DownloadFullFileName) Then
                            IO.File.Delete(PathFiles.DownloadFullFileName)
                        End If

                        Dim client = New WebClient()
                        AddHandler client.DownloadProgressChanged, AddressOf DownloadProgressChanged
                        AddHandler client.DownloadFileCompleted, AddressOf DownloadFileCompleted
                        ' Fixed credentials are sent with every download request.
                        client.Credentials = New NetworkCredential("download_user", "<PASSWORD>")
                        completeEvent.Reset()
                        client.DownloadFileAsync(New Uri(InstalacionInfo.URLDescarga), PathFiles.DownloadFullFileName)

                        ' Blocks this thread until DownloadFileCompleted fires. WebClient raises
                        ' that event on success, on error and on cancel, so the wait always ends
                        ' and a broken file is caught by the zip check.
                        completeEvent.Wait()
                    End If

                    Try
                        ' Opening the archive is the only validity test. Any exception, such as a
                        ' cut-off or non-zip file, marks the download as invalid.
                        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(PathFiles.DownloadFullFileName)
                        End Using
                        validDownload = True
                    Catch ex As Exception
                        validDownload = False
                    End Try


                    If validDownload Then
                        status.Status = CLS_Process.StatusStepType._Completed
                        status.ProgressAmount = 100
                        status.Message = "Descarga Finalizada"
                        SetProgressStatus(status, status.Message)
                        Return True
                    Else
                        Return tryReDownload()
                    End If
                Catch ex As Exception
                    Return tryReDownload()
                End Try
            End Function

            ''' <summary>
            ''' Tries again while the counter is 5 or less. Example: attempts run with counter
            ''' values 1 through 6, six downloads in all, then an Error status is sent and the
            ''' function gives False.
            ''' </summary>
            Private Function tryReDownload() As Boolean
                Try
                    If NumIntentos <= 5 Then
                        NumIntentos += 1
                        ' Waits three seconds between attempts. This blocks the calling thread.
                        System.Threading.Thread.Sleep(3000)

                        If IO.File.Exists(PathFiles.DownloadFullFileName) Then
                            IO.File.Delete(PathFiles.DownloadFullFileName)
                        End If
                        ' The retry calls DownloadVersion again, so each attempt nests one call
                        ' deeper; the counter limits that depth.
                        Return DownloadVersion()
                    Else
                        IsProcessing = False
                        Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Error, .ProgressAmount = 0, .Message = "[Error en la descarga...]"}
                        SetProgressStatus(status, String.Format("Error al descargar el producto <{0}>", SatelliteName))
                    End If
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Forwards WebClient's percentage straight to the progress event, with no message.
            ''' </summary>
            Private Sub DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
                Try
                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = e.ProgressPercentage, .Message = Nothing}
                    SetProgressStatus(status)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Sub

            Private Sub DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
                completeEvent.Set()
            End Sub
            ''' <summary>
            ''' 3
            ''' </summary>
            ''' <returns></returns>
            Public Function KillProcess() As Boolean
                ' Finds running copies of the satellite that were started from the install folder.
                ' If there are any, it asks the user for permission to close them, and on a Cancel
                ' answer it stops the update and rolls back.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.KillProcess, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, "Finalizando procesos...")

                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                    Dim runningProcesses As List(Of Process) = Me.GetRunningSatellite()
                    If runningProcesses IsNot Nothing AndAlso runningProcesses.Count > 0 Then
                        'Aqui requerimos la respuesta del usuario     
                        If MessageBox.Show(String.Format("Es necesario cerrar el programa <{0}.exe>, No podrá  utilizar este programa hasta concluir la actualización.{1}Presione ""Aceptar"" para cerrar el programa <{0}.exe> y continuar con la actualización.{1}Presione Cancelar para detener el proceso de actualización.", Me.SatelliteName, Environment.NewLine), "Confirmación", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                            ' Each process is waited on after Kill, so its files are free before
                            ' BackCurrentVersion moves them.
                            For Each p As Process In runningProcesses
                                p.Kill()
                                p.WaitForExit()
                            Next
                        Else : Throw New Exception("Cancelado por Usuario")
                        End If
                    End If


                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Procesos finalizados"
                    SetProgressStatus(status, status.Message)

                    Return True

                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ' Rolling back from this step only marks the download and search as reverted,
                    ' since no files have changed yet.
                    ReverseStep(CLS_Process.StepTypeUpdate.KillProcess)
                    Return False

                End Try
            End Function

            ''' <summary>
            ''' Returns only processes whose exe path is exactly the satellite's exe in the install
            ''' folder, ignoring case. A program with the same name started from another folder is
            ''' left alone.
            ''' </summary>
            Private Function GetRunningSatellite() As List(Of Process)
                Dim PList As New List(Of Process)
                Try
                    Dim Processes = Process.GetProcessesByName(SatelliteName, Environment.MachineName)
                    If Processes IsNot Nothing AndAlso Processes.Length > 0 Then
                        Dim ExeFullName As String = IO.Path.GetFullPath(IO.Path.Combine(PathFiles.MainPath, String.Format("{0}.exe", Me.SatelliteName)))
                        For Each p As Process In Processes
                            Dim SatelliteFullname As String
                            Try
                                ' A process whose main module can't be read, for example because
                                ' access is denied, is skipped and not closed.
                                SatelliteFullname = IO.Path.GetFullPath(p.MainModule.FileName)
                            Catch
                                Continue For
                            End Try
                            If (SatelliteFullname.Equals(ExeFullName, StringComparison.OrdinalIgnoreCase)) Then PList.Add(p)
                        Next
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("GetRunningSatelite: {0}", ex.Message))
                End Try
                Return PList
            End Function


            ''' <summary>
            ''' 4
            ''' </summary>
            ''' <returns></returns>
            Public Function BackCurrentVersion() As Boolean
                ' Moves, not copies, the old version's files out of the install folder into the
                ' satellite's backup folder. Only files listed in the old release's manifest are
                ' moved, so other programs' files stay where they are.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, "Respaldando archivos de versión previa...")

                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")
                    If Not IO.Directory.Exists(PathFiles.BackupSatelliteFullFolderName) Then IO.Directory.CreateDirectory(PathFiles.BackupSatelliteFullFolderName)

                    Dim mainDirectory As New IO.DirectoryInfo(PathFiles.MainPath)
                    Dim files = mainDirectory.GetFiles
                    ' The old version's release data supplies the file list. If it has no files,
                    ' nothing is moved and the step still completes.
                    Dim InstallationList = CLS_ProductsProcess.GetURLBySatelliteVersion(Me.SatelliteName, Me.OldVersion)
                    Dim ListFilesVersion As New List(Of IO.FileInfo)
                    If InstallationList IsNot Nothing AndAlso InstallationList.Archivos IsNot Nothing AndAlso InstallationList.Archivos.Length > 0 Then
                        For Each fileItem As IO.FileInfo In files
                            ' A file in the install folder is backed up when its name matches a
                            ' manifest entry, ignoring case.
                            Dim file2 = InstallationList.Archivos.Where(Function(x) x.Nombre.Equals(fileItem.Name, StringComparison.OrdinalIgnoreCase)).ToArray
                            If file2 IsNot Nothing AndAlso file2.Length > 0 Then ListFilesVersion.Add(fileItem)
                        Next
                    End If
                    ' Each moved file adds an equal share of 100, and Math.Max keeps an empty list
                    ' from dividing by zero. Example: 3 files give 33, 67 and 100.
                    Dim Porcent As Double = 100 / Math.Max(1, ListFilesVersion.Count)
                    Dim cont As Object = 0
                    For Each f As IO.FileInfo In ListFilesVersion
                        ' DeleteExistFile is True, so a backup file with the same name from an
                        ' earlier run is replaced.
                        MoveFileToDirectory(f.FullName, PathFiles.BackupSatelliteFullFolderName, False, True)
                        cont += Porcent
                        status.Status = CLS_Process.StatusStepType._Processing
                        status.ProgressAmount = Integer.Parse(Math.Round(cont))
                        status.Message = String.Format("Copiando ""{0}""", f.Name)
                        SetProgressStatus(status)
                    Next

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Respaldo finalizado"
                    SetProgressStatus(status, status.Message)

                    Return True

                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ReverseStep(CLS_Process.StepTypeUpdate.BackupFiles)
                    Return False
                End Try
            End Function

            Private Overloads Sub CopyFileToDirectory(ByVal FileName As String, _Directory As String)
                If String.IsNullOrEmpty(_Directory) OrElse Not IO.File.Exists(FileName) Then Exit Sub
                Dim FileInfo = New IO.FileInfo(FileName)

                If Not IO.Directory.Exists(_Directory) Then IO.Directory.CreateDirectory(_Directory)
                Dim destPath = IO.Path.Combine(_Directory, FileInfo.Name)
                If String.Compare(FileName, destPath, True) = 0 Then Exit Sub
                If IO.File.Exists(destPath) Then IO.File.Delete(destPath)

                IO.File.Copy(FileName, destPath)
            End Sub

            ''' <summary>
            ''' Moves a file into a folder and returns True only when a move actually happened. A
            ''' blank folder, a missing source or a source that is already the destination returns
            ''' False without doing anything.
            ''' </summary>
            Private Overloads Function MoveFileToDirectory(ByVal FileName As String, _Directory As String, Optional DeleteUnmovedFiles As Boolean = False, Optional DeleteExistFile As Boolean = False) As Boolean
                If String.IsNullOrEmpty(_Directory) OrElse Not IO.File.Exists(FileName) Then Exit Function
                Dim FileInfo = New IO.FileInfo(FileName)

                If Not IO.Directory.Exists(_Directory) Then IO.Directory.CreateDirectory(_Directory)
                Dim destPath = IO.Path.Combine(_Directory, FileInfo.Name)
                If String.Compare(FileName, destPath, True) = 0 Then Exit Function

                ' With DeleteExistFile the destination is cleared first, so the move below always
                ' runs.
                If DeleteExistFile Then IO.File.Delete(destPath)
                If Not IO.File.Exists(destPath) Then
                    IO.File.Move(FileName, destPath)
                    Return True
                Else
                    ' When the destination exists and is kept, the source can be deleted so it
                    ' doesn't stay behind. The result is still False, which MoveFiles uses to
                    ' leave the name out of listFiles.
                    If DeleteUnmovedFiles Then IO.File.Delete(FileName)
                    Return False
                End If
            End Function

            ''' <summary>
            ''' 5
            ''' </summary>
            ''' <returns></returns>
            Public Function CompressBackupFiles() As Boolean
                ' Zips the satellite's backup folder into the backup zip for the old version and
                ' then deletes the folder. The zip becomes the only copy of the old files that
                ' unZipBackup can restore.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, "Comprimiendo archivos respaldados...")

                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                    ' If a zip for this old version already exists, a time stamp is added to the
                    ' name. Example: "tool.v1.0.zip" exists, so the new file is "tool.v1.0_" plus
                    ' yyMMddhhmm plus ".zip".
                    Dim newBackupFullFileName As String = PathFiles.BackupFullFileName
                    If IO.File.Exists(PathFiles.BackupFullFileName) Then
                        newBackupFullFileName = String.Format("{0}_{1}.zip", PathFiles.BackupFullFileName.Replace(".zip", ""), Date.Now.ToString("yyMMddhhmm"))
                    End If
                    'para no crear backups cuando no se hallan realizado actualizaciones, es decir el zip ocuoa un nombre unico, por ende si esta declarada no se puede crear, no el zip
                    If Not IO.File.Exists(newBackupFullFileName) Then

                        ' Runs only when the chosen name is free. If a stamped zip from the same
                        ' minute already exists, nothing is zipped and the backup folder stays in
                        ' place.
                        Using zp As New ZipFile
                            AddHandler zp.SaveProgress, AddressOf ZipProgress
                            zp.AddDirectory(PathFiles.BackupSatelliteFullFolderName)
                            zp.Save(newBackupFullFileName)
                        End Using

                        Try
                            Dim diBack As New IO.DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)
                            ' The folder is deleted only after the zip is saved. A delete failure
                            ' is only logged to the console, and the step still succeeds.
                            diBack.Delete(True)
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                    End If

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Compresión finalizada"
                    SetProgressStatus(status, status.Message)

                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ' From here the update chain continues: restore from the zip, return the
                    ' backed-up files, then mark the download as reverted.
                    ReverseStep(CLS_Process.StepTypeUpdate.CompressFiles)

                    Return False

                End Try
            End Function

            ''' <summary>
            ''' Reports the share of entries saved. Example: 1 of 3 gives 33.33, which becomes 33
            ''' when assigned to Integer.
            ''' </summary>
            Private Sub ZipProgress(sender As Object, e As SaveProgressEventArgs)
                If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then
                    Dim _progress As Integer = (e.EntriesSaved * 100) / e.EntriesTotal
                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = _progress, .Message = String.Format("Comprimiendo ""{0}""", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(status)
                End If
            End Sub
            ''' <summary>
            ''' Backs up the project's databases when DoBackup is True. A False flag still goes
            ''' through the cancel check and then reports a skipped backup as Completed.
            ''' </summary>
            Public Function BackupDB(DoBackup As Boolean) As Boolean
                'DoBackup es la bandera que dice si se hace el respaldo o no de las bases de datos
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupDB, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, String.Format("Respaldando bases de datos..."))

                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")
                    If DoBackup Then
                        ' A backup needs a project; without one the step fails and rolls back.
                        If Me.ProyectInfo Is Nothing Then Throw New Exception("No se recibió correctamente la información del proyecto")


                        Dim clsProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        Dim ConnectionResult As Boolean
                        Try
                            status.ProgressAmount = 10
                            status.Message = "Verificando la conectividad con el proyecto."
                            SetProgressStatus(status)
                            ' Any connection error is replaced by a general message, so the
                            ' original exception text is not shown.
                            ConnectionResult = clsProject.VerifyConnectionToProjectDatabases(ProyectInfo)

                        Catch ex As Exception
                            Throw New Exception("No fue posible conectarse a las bases de datos de este proyecto, por el momento no es posible realizar el respaldo.")
                        End Try

                        Dim configSchem = clsProject.GetConnectionStringsObject(ProyectInfo)

                        Dim ResultBackup As Boolean
                        ' If BackupCanBeDone returns False, no backup is taken and the step still
                        ' reports Completed.
                        ResultBackup = clsProject.BackupCanBeDone(ProyectInfo.PasswordServer, ProyectInfo.PasswordUser, ProyectInfo.PasswordPassword, ProyectInfo.EbookDatabase, ProyectInfo.PasswordDatabase, ProyectInfo.EstuderDatabase)
                        If ResultBackup Then
                            status.ProgressAmount = 20
                            status.Message = "Respaldando BD del proyecto..."
                            SetProgressStatus(status)
                            ' The backup uses the connection settings built from the project just
                            ' above.
                            clsProject.BackupProject(configSchem)
                        End If
                    End If

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "BD Respaldado correctamente."
                    If DoBackup = False Then status.Message = String.Format("OK - Respaldo omitido.")
                    SetProgressStatus(status, status.Message)

                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ' Always uses the update rollback, which restores the old files from the
                    ' backup zip, even when the process is an install.
                    ReverseStep(CLS_Process.StepTypeUpdate.BackupDB)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 6
            ''' </summary>
            ''' <returns></returns>
            Public Function unZipFile() As Boolean
                ' Extracts the downloaded zip into the satellite's own folder under the download
                ' folder, overwriting files left there by an earlier run.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.UnzipSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, "Descomprimiendo archivos de la nueva versión...")
                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")
                    ' The zip must still exist. DeleteZip or a rollback that ran before this step
                    ' would have removed it.
                    If Not IO.File.Exists(PathFiles.DownloadFullFileName) Then Throw New Exception("No se encontró el archivo zip descargado.")

                    Using zip As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)
                        AddHandler zip.ExtractProgress, AddressOf ExtractProgress
                        zip.ExtractAll(PathFiles.UncompressedFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                        zip.Dispose()
                    End Using

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Archivos descomprimidos"
                    SetProgressStatus(status, status.Message)
                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ' The install chain only deletes the download, while the update chain goes on
                    ' to restore the backed-up old version.
                    If ProcessToPerform Then
                        ReverseStepInstall(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    Else
                        ReverseStep(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    End If

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Same percentage formula as ZipProgress, counting extracted entries.
            ''' </summary>
            Private Sub ExtractProgress(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    Dim _progress As Integer = (e.EntriesExtracted * 100) / e.EntriesTotal
                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.UnzipSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = _progress, .Message = String.Format("Descomprimiendo ""{0}""", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(status)
                End If
            End Sub

            ''' <summary>
            ''' 7
            ''' </summary>
            ''' <returns></returns>
            Public Function MoveFiles() As Boolean
                ' Moves the extracted files and then the top-level folders into the install
                ' folder, recording each one it places in listFiles so a rollback can take exactly
                ' those back out.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.MoveFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = "Moviendo archivos..."}
                Try
                    SetProgressStatus(status, "Moviendo archivos...")
                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                    Dim sourceDirectory As New IO.DirectoryInfo(PathFiles.UncompressedFullFolderName)
                    Dim files = sourceDirectory.GetFiles
                    Dim progress As Double = (100 / (Math.Max(1, files.Count)))
                    Dim cont As Double = 0
                    For Each f As IO.FileInfo In files
                        ' A zip named after the satellite, if the download contains one, is left
                        ' in the extraction folder.
                        If f.Name <> Me.SatelliteName + ".zip" Then
                            ' Exe files replace existing ones. For any other file that already
                            ' exists, the installed copy is kept and the extracted copy is deleted
                            ' and not recorded. On updates, the old manifest files were already
                            ' moved out, so this only affects files outside that manifest.
                            If MoveFileToDirectory(f.FullName, PathFiles.MainPath, True, (f.Extension = ".exe")) Then listFiles.Add(f.Name)
                        End If
                        cont += progress
                        status.Status = CLS_Process.StatusStepType._Processing
                        status.ProgressAmount = Math.Round(cont)
                        status.Message = String.Format("Moviendo ""{0}""", f.Name)
                        SetProgressStatus(status, status.Message)
                    Next

                    Dim dir2 = sourceDirectory.GetDirectories()
                    progress = (100 / (Math.Max(1, files.Count)))
                    cont = 0
                    For Each d As IO.DirectoryInfo In dir2
                        ' A folder is moved only if no folder with that name exists in the install
                        ' folder. Otherwise it stays in the extraction folder and is not recorded.
                        Dim DestinationPath As String = PathFiles.MainPath & "\" & d.Name
                        If Not IO.Directory.Exists(DestinationPath) Then
                            My.Computer.FileSystem.MoveDirectory(d.FullName, DestinationPath)
                            listFiles.Add(d.Name)
                        End If
                        cont += progress
                        status.Status = CLS_Process.StatusStepType._Processing
                        status.ProgressAmount = Math.Round(cont)
                        status.Message = String.Format("Moviendo ""{0}""", d.Name)
                        SetProgressStatus(status, status.Message)
                    Next

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Movimiento Finalizado"
                    SetProgressStatus(status, status.Message)
                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    ' Install failures only take the placed files back and delete the download.
                    ' Update failures also restore the old version from its backup zip.
                    If ProcessToPerform = True Then
                        ReverseStepInstall(CLS_Process.StepTypeUpdate.MoveFiles)
                    Else
                        ReverseStep(CLS_Process.StepTypeUpdate.MoveFiles)
                    End If
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' 8
            ''' </summary>
            ''' <returns></returns>
            Public Function ExecuteCHK() As Boolean
                ' Runs the database checker named by each Accion 2 rule of the release. The value
                ' "SKIP" only posts a notice; the in-process verifier name runs that verifier; any
                ' other exe is started with arguments and followed through a named pipe.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CHK, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}
                Try
                    SetProgressStatus(status, "Actualizando bases de datos...")
                    If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                    Dim run As New ProcessStartInfo
                    ' The release data is fetched only when no earlier step or cache supplied it.
                    If InstalacionInfo Is Nothing Then
                        InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                    End If
                    ' At least one Accion 2 rule is required; without one the step fails and rolls
                    ' back.
                    If Not (InstalacionInfo.Reglas IsNot Nothing AndAlso InstalacionInfo.Reglas.Any(Function(x) x.Accion = 2)) Then
                        Throw New Exception("No se especificó el CHK a correr en la información de la actualzación.")
                    End If
                    Try
                        Dim clsProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        ' The project's databases must be reachable before any checker runs; the
                        ' real error is replaced by a general message.
                        clsProject.VerifyConnectionToProjectDatabases(Me.ProyectInfo)
                    Catch ex As Exception
                        Throw New Exception("No fue posible conectarse a las bases de datos de este proyecto, por el momento no es posible realizar la actualización.")
                    End Try

                    Dim ResultCHK As Boolean
                    For Each r In Me.InstalacionInfo.Reglas
                        If r.Accion = 2 Then

                            ' The program name is the text up to and including ".exe". Example:
                            ' "tool.exe /a &USR &PSS" gives "tool.exe". For "SKIP", IndexOf
                            ' returns -1, so Substring(0, 3) gives "SKI" and no exception is
                            ' thrown.
                            Dim ProgramCHK As String = r.Parametros.Substring(0, r.Parametros.IndexOf(".exe") + 4)
                            ' The check matches only "SKIP" in that exact case; a rule with "skip"
                            ' is treated as a program.
                            If r.Parametros.Trim.Equals("SKIP") Then
                                status.Status = CLS_Process.StatusStepType._Processing
                                status.ProgressAmount = 0
                                status.Message = String.Format("Verificacion de tablas de {0} no se ejecuto, posiblemente se requerira la futura ejecucion manual.", Me.InstalacionInfo.Producto)
                                SetProgressStatus(status, status.Message)
                            Else
                                If ProgramCHK.Equals("CHK_NET.exe") Then
                                    Dim cls As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                                    Dim error2 = ""
                                    ' The in-process verifier is run again for as long as it fails
                                    ' and the user answers Yes. error2 holds the last exception
                                    ' text, and stays empty if the verifier only returned False.
                                    Do
                                        Try
                                            ResultCHK = cls.VerifyProjectDatabases(ProyectInfo)
                                        Catch ex As Exception
                                            error2 = ex.Message
                                        End Try

                                        If ResultCHK = True Then Exit Do
                                    Loop While MessageBox.Show(String.Format("El proceso de verificación no se completó, ¿Desea volver a intentar desde el paso en el que se interrumpió?{0}{0}El Error: {1}", vbCrLf, error2), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                                    ' Answering No after a failure ends the step with an error,
                                    ' which starts the rollback.
                                    If Not ResultCHK Then Throw New Exception(String.Format("El proceso de verificación no se completó. {0}", error2))

                                Else
                                    ' The arguments are the rule text without the program name,
                                    ' trimmed. The &USR and &PSS tokens are replaced below.
                                    Dim Full_Path_and_Name_of_Chk As String, UsernameDataBase As String, PasswordDataBase As String
                                    Full_Path_and_Name_of_Chk = r.Parametros.Replace(ProgramCHK, "").Trim
                                    UsernameDataBase = "LORVAVEX"
                                    PasswordDataBase = "XXXX"


                                    ' The database login comes from a fixed user, or the first
                                    ' user if that one is missing. That user is also stored as the
                                    ' global current user, which stays in effect after this method
                                    ' returns.
                                    Dim userCurrent As LORVAVEX.PROCNASA.Classes.CLS_USUARIO = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
                                    If userCurrent Is Nothing Then
                                        userCurrent = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetFirstUser
                                    End If
                                    LORVAVEX.PROCNASA.[GLOBAL].gUsuario = userCurrent
                                    If LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login IsNot Nothing Then UsernameDataBase = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                                    If LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Password IsNot Nothing Then PasswordDataBase = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Password
                                    ' Only the tokens &USR and &PSS are replaced; other text is
                                    ' passed through as it is. Example: "/a &USR &PSS" becomes
                                    ' "/a", the login and the password.
                                    Full_Path_and_Name_of_Chk = Full_Path_and_Name_of_Chk.Replace("&USR", UsernameDataBase)
                                    Full_Path_and_Name_of_Chk = Full_Path_and_Name_of_Chk.Replace("&PSS", PasswordDataBase)

                                    Dim argumentos As String = Full_Path_and_Name_of_Chk
                                    Dim Proceso = New Process


                                    Using Proceso

                                        Dim cts As New Threading.CancellationTokenSource
                                        Dim ConsoleTask As Threading.Tasks.Task
                                        Dim ctcn As Threading.CancellationToken = cts.Token

                                        ' The checker exe is taken from the install folder, while
                                        ' the working directory is the current process's
                                        ' directory.
                                        run.FileName = New IO.FileInfo(String.Format("{0}\{1}", PathFiles.MainPath, ProgramCHK)).ToString
                                        run.WorkingDirectory = Environment.CurrentDirectory
                                        run.Arguments = argumentos
                                        Proceso.StartInfo = run
                                        ' Redirecting standard output requires UseShellExecute
                                        ' False.
                                        Proceso.StartInfo.UseShellExecute = False
                                        Proceso.StartInfo.RedirectStandardOutput = True

                                        Proceso.Start()

                                        Try
                                            ' The checker reports back over a message-mode pipe
                                            ' with a fixed name and at most one instance. A second
                                            ' checker run on the same machine can't create its
                                            ' server while this one is open.
                                            Using ntpService As New System.IO.Pipes.NamedPipeServerStream("ConnectionServer", IO.Pipes.PipeDirection.InOut, 1, IO.Pipes.PipeTransmissionMode.Message)

                                                'wait for connection 
                                                ConsoleTask = Threading.Tasks.Task.Factory.StartNew(
                                                Sub()
                                                    '10 segundos 
                                                    Threading.Thread.Sleep(10000)
                                                    ' If the checker does not connect within 10 seconds,
                                                    ' FakeChk connects to the pipe itself, so
                                                    ' WaitForConnection below returns instead of
                                                    ' blocking for good. Cancelling the token stops this
                                                    ' after a real connection.
                                                    If ctcn.IsCancellationRequested = False Then
                                                        FakeChk()
                                                    End If
                                                End Sub, ctcn)

                                                ' Blocks until a client connects, either the checker
                                                ' or FakeChk.
                                                ntpService.WaitForConnection()
                                                cts.Cancel()

                                                Dim strToPrint As String = String.Empty
                                                Dim strToSave = String.Empty
                                                ' A VB array declared with upper bound 1024 holds
                                                ' 1025 bytes. It is replaced after each read so no
                                                ' old bytes remain for the next message.
                                                Dim messageBuffer = New Byte(1024) {}
                                                Dim cont As Int16 = 0
                                                While (True)
                                                    ntpService.Read(messageBuffer, 0, messageBuffer.Length)
                                                    strToPrint = System.Text.Encoding.UTF8.GetString(messageBuffer)
                                                    messageBuffer = New Byte(messageBuffer.Length - 1) {}
                                                    cont += 1
                                                    ' Text is handled only when a whole message has
                                                    ' arrived. The loop ends after a complete message
                                                    ' once the client has disconnected.
                                                    If ntpService.IsMessageComplete Then
                                                        strToSave = strToPrint.Replace("\0", "")
                                                        MessageClientProduct(strToSave, status)
                                                        If Not ntpService.IsConnected Then
                                                            Exit While
                                                        End If
                                                    End If
                                                End While
                                                If ConsoleTask IsNot Nothing Then
                                                    ' cont counts every read. A session that ends after
                                                    ' a single read is treated as the checker never
                                                    ' connecting.
                                                    If cont <= 1 Then Throw New Exception("No se logro conectar al proceso del CHK")
                                                End If
                                            End Using
                                        Catch ex As Exception
                                            Throw New Exception(ex.Message)
                                        Finally
                                            ' After the pipe closes, the checker gets up to 10
                                            ' seconds to exit and is then killed, so it doesn't
                                            ' keep running after a failure.
                                            Dim exited = Proceso.WaitForExit(10000)

                                            If ConsoleTask IsNot Nothing Then
                                                If ConsoleTask.IsCompleted Then
                                                    ConsoleTask.Dispose()
                                                End If
                                            End If

                                            If exited = False Then
                                                Proceso.Kill()
                                            End If
                                        End Try
                                    End Using
                                End If

                            End If

                        End If
                    Next

                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Actualización Finalizada"
                    SetProgressStatus(status, status.Message)
                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    If ProcessToPerform Then
                        ReverseStepInstall(CLS_Process.StepTypeUpdate.CHK)
                    Else
                        ReverseStep(CLS_Process.StepTypeUpdate.CHK)
                    End If

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Connects to the pipe for one second and closes again at once; any error is ignored.
            ''' Its only purpose is to release WaitForConnection.
            ''' </summary>
            Private Sub FakeChk()
                Try
                    Dim o As New IO.Pipes.NamedPipeClientStream("ConnectionServer")
                    o.Connect(1000)
                    o.Dispose()
                Catch ex As Exception

                End Try
            End Sub

            ''' <summary>
            ''' Reads the checker's protocol: "[PROGRESS] n" updates progress, "[ERROR] text" throws
            ''' that text, and any other message is ignored.
            ''' </summary>
            Private Sub MessageClientProduct(Message As String, status As StatusStep)

                If Message.Contains("[PROGRESS]") Then
                    ' A progress value that is not a whole number makes Integer.Parse throw, which
                    ' ends the checker run like an error message. At 100 or more a wait message is
                    ' shown.
                    Dim _Progress As Integer = Integer.Parse(Message.Replace("[PROGRESS]", "").Trim)
                    status.Status = CLS_Process.StatusStepType._Processing
                    status.ProgressAmount = _Progress
                    status.Message = If(_Progress >= 100, "Espere un momento...", Nothing)
                    SetProgressStatus(status)

                ElseIf Message.Contains("[ERROR]") Then
                    ' This exception leaves the pipe loop and ExecuteCHK, so the checker is killed
                    ' and the step rolls back.
                    Throw New Exception(Message.Replace("[ERROR]", String.Empty).Trim)
                Else
                    Exit Sub
                End If
            End Sub

            ''' <summary>
            ''' Cleans up after a successful run. It empties the download folder except for the
            ''' newest versioned zip of each satellite, records the new release's DLLs, then asks
            ''' the service to remove the old version.
            ''' </summary>
            Public Function DeleteZip() As Boolean
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = "Eliminando..."}
                Try
                    SetProgressStatus(status, "Eliminado archivo ZIP descargado...")

                    ' The extraction folders sit inside the download folder, so deleting its
                    ' subfolders also removes every extracted copy.
                    If IO.Directory.Exists(PathFiles.DownloadFullFolderName) Then
                        Dim Folder As New IO.DirectoryInfo(PathFiles.DownloadFullFolderName)
                        Dim files As IO.FileInfo() = Folder.GetFiles
                        Dim directories As IO.DirectoryInfo() = Folder.GetDirectories

                        'excluir los respaldos
                        ExcludeLastZip(files)

                        ' Progress is spread over the files left after filtering plus all
                        ' subfolders, with at least one share.
                        Dim progress As Double = (100 / (Math.Max(1, files.Count() + directories.Count)))
                        Dim cont As Object = 0
                        For Each f As IO.FileInfo In files
                            IO.File.Delete(f.FullName)
                            cont += progress
                            status.Status = CLS_Process.StatusStepType._Processing
                            status.ProgressAmount = cont
                            status.Message = Nothing
                            SetProgressStatus(status)
                        Next

                        For Each f As IO.DirectoryInfo In directories
                            IO.Directory.Delete(f.FullName, True)
                            cont += progress
                            status.Status = CLS_Process.StatusStepType._Processing
                            status.ProgressAmount = cont
                            status.Message = Nothing
                            SetProgressStatus(status)
                        Next
                    End If

                    ' The DLL list is rewritten even when the download folder was missing.
                    AddListDLL()
                    If Not String.IsNullOrWhiteSpace(OldVersion) AndAlso Not String.IsNullOrWhiteSpace(NewVersion) Then
                        ' Called only when both versions are known, which is not the case for a
                        ' first install without an old version. A False answer only posts a
                        ' warning at 99 percent and does not fail the step.
                        Dim response = CLS_ProductsProcess.DeleteProductoByWs(SatelliteName, OldVersion, NewVersion)
                        If response = False Then

                            status.Status = CLS_Process.StatusStepType._Processing
                            status.ProgressAmount = 99
                            status.Message = "No se logro eliminar los archivos de la version anterior."
                            SetProgressStatus(status)

                        End If
                    End If


                    status.Status = CLS_Process.StatusStepType._Completed
                    status.ProgressAmount = 100
                    status.Message = "Eliminación Finalizada"
                    SetProgressStatus(status, status.Message)

                    Return True
                Catch ex As Exception
                    status.Status = CLS_Process.StatusStepType._Error
                    status.Message = String.Format("Proceso interrumpido. Error: {0}", ex.Message)
                    SetProgressStatus(status, status.Message)
                    Return False
                End Try
            End Function

            Private Sub ExcludeLastZip(ByRef files() As IO.FileInfo)
                Try
                    If files IsNot Nothing AndAlso files.Length > 0 Then
                        Dim BackupFiles As List(Of IO.FileInfo) = files.ToList
                        ' Zip files are found by the text ".zip" anywhere in the name. Files
                        ' without ".v" are never kept.
                        Dim ZipBackup = BackupFiles.FindAll(Function(x) x.Name.Contains(".zip"))
                        If ZipBackup IsNot Nothing AndAlso ZipBackup.Count > 0 Then
                            Dim ListOfFileToKeep As New List(Of String)
                            For Each zip In ZipBackup
                                If zip.Name.Contains(".v") Then

                                    'nasare.zip
                                    'nasare.v5.2.2.5.zip
                                    'nasare.v5.2.2.6.zip
                                    'nasare.v5.2.2.7.zip 

                                    Dim SatelliteName = zip.Name.Substring(0, zip.Name.IndexOf(".v"))
                                    ' The satellite name is the text before the first ".v". The
                                    ' first zip of a satellite is kept without parsing; later ones
                                    ' are compared by version.
                                    If ListOfFileToKeep.Count > 0 AndAlso ListOfFileToKeep.Any(Function(x) x.Substring(0, x.IndexOf(".v")).Equals(SatelliteName)) Then
                                        Dim fileNameToKeep = ListOfFileToKeep.First(Function(x) x.Substring(0, x.IndexOf(".v")).Equals(SatelliteName))
                                        Dim Version As New Version(zip.Name.Replace(SatelliteName, "").Replace(".v", "").Replace(".zip", ""))

                                        Dim VersionToKeep As New Version(fileNameToKeep.Replace(SatelliteName, "").Replace(".v", "").Replace(".zip", ""))
                                        If Version > VersionToKeep Then
                                            ListOfFileToKeep.Remove(fileNameToKeep)
                                            ListOfFileToKeep.Add(zip.Name)
                                        End If
                                    Else
                                        ListOfFileToKeep.Add(zip.Name)
                                    End If
                                End If
                            Next
                            If ListOfFileToKeep IsNot Nothing AndAlso ListOfFileToKeep.Count > 0 Then
                                For Each fileName In ListOfFileToKeep
                                    ' Names are matched exactly, including case.
                                    BackupFiles.RemoveAll(Function(x) x.Name.Equals(fileName))
                                Next
                            End If
                            ' The caller's array is replaced only when zip files were found;
                            ' otherwise it stays as it was.
                            files = BackupFiles.ToArray
                        End If
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("ExcludeLastZip: {0}", ex.Message))
                End Try

            End Sub

            ''' <summary>
            ''' Replaces this satellite's entries in the saved DLL list with one entry per file of
            ''' the new release, each stamped with the release's product and version.
            ''' </summary>
            Private Sub AddListDLL()
                Try
                    Dim ListSatellites As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML
                    If ListSatellites Is Nothing Then ListSatellites = New List(Of CLS_ProductsDLL.SateliteInfo)
                    ' Old entries are removed by SatelliteName, while new ones are stored under
                    ' InstalacionInfo.Producto. The two only line up when those names are the
                    ' same.
                    ListSatellites.RemoveAll(Function(x) x.NameSatelite = SatelliteName)
                    ' Needs InstalacionInfo, which FindSatellite sets. A release with no files
                    ' still saves the list with this satellite's entries removed.
                    If InstalacionInfo.Archivos IsNot Nothing AndAlso InstalacionInfo.Archivos.Length > 0 Then
                        For Each dll In InstalacionInfo.Archivos
                            Dim NewSatellite As New CLS_ProductsDLL.SateliteInfo
                            NewSatellite.NameSatelite = InstalacionInfo.Producto
                            NewSatellite.VersionSatelite = InstalacionInfo.Version
                            NewSatellite.NameDll = dll.Nombre
                            NewSatellite.VersionDll = dll.Version
                            ListSatellites.Add(NewSatellite)
                        Next
                    End If
                    CLS_ProductsDLL.SaveXML(ListSatellites)
                Catch ex As Exception
                    Throw New Exception(String.Format("AddListDLL: {0}", ex.Message))
                End Try
            End Sub

#Region "Utilities"

            ''' <summary>
            ''' Builds every path a run uses from the satellite name and the two versions. Downloads
            ''' and extractions are kept under the user's application-data folder; backups and logs
            ''' under the install folder's Versions folder.
            ''' </summary>
            Public Class CLS_PathFiles
                Public Const LorvavexSys As String = "Lorvavex.sys"
                Dim SatelliteName, OldVersion, NewVersion As String
                ''' <summary>
                ''' One log file per satellite, version and day. Example: satellite "tool", version
                ''' "1.2" gives "LogInstalltool1.2-" plus yyyyMMdd plus ".txt".
                ''' </summary>
                Public ReadOnly Property LogFullFileName() As String
                    Get
                        'versions\LogInstallnasmercator5.2.2.9-00010101.txt
                        Return IO.Path.Combine(MainPath, FolderName.Versions, String.Format("{0}{1}{2}-{3}.txt", "LogInstall", Me.SatelliteName, Me.NewVersion, Now.ToString("yyyyMMdd")))
                    End Get
                End Property
                Public ReadOnly Property MainPath As String
                    Get
                        ' The install folder is always the running program's startup folder.
                        Return IO.Path.GetFullPath(Application.StartupPath)
                    End Get
                End Property

                Public ReadOnly Property AppDataMainPath As String
                    Get
                        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra")
                    End Get
                End Property
                Public ReadOnly Property DownloadFullFolderName() As String
                    Get
                        Return IO.Path.Combine(AppDataMainPath, FolderName.Versions, FolderName.Downloads)
                    End Get
                End Property
                Public ReadOnly Property DownloadFullFileName() As String
                    Get
                        ' The downloaded zip is named after the new version, for example
                        ' "tool.v1.2.zip". ExcludeLastZip depends on this ".v" pattern.
                        Return IO.Path.Combine(DownloadFullFolderName, String.Format("{0}.v{1}.zip", Me.SatelliteName, Me.NewVersion))
                    End Get
                End Property
                Public ReadOnly Property UncompressedFullFolderName() As String
                    Get
                        ' Each satellite extracts into its own subfolder of the download folder,
                        ' which DeleteZip removes as a whole.
                        Return IO.Path.Combine(Me.AppDataMainPath, FolderName.Versions, FolderName.Downloads, Me.SatelliteName)
                    End Get
                End Property
                Public ReadOnly Property BackupFullFolderName() As String
                    Get
                        Return IO.Path.Combine(MainPath, FolderName.Versions, FolderName.Backup)
                    End Get
                End Property
                Public ReadOnly Property BackupSatelliteFullFolderName() As String
                    Get
                        ' Old files wait here between BackCurrentVersion and CompressBackupFiles,
                        ' and again during a rollback between unZipBackup and
                        ' ReturnBackupDLLtoOrigin.
                        Return IO.Path.Combine(MainPath, FolderName.Versions, FolderName.Backup, Me.SatelliteName)
                    End Get
                End Property

                Public ReadOnly Property BackupFullFileName() As String
                    Get
                        ' Named after the old version, for example "tool.v1.0.zip".
                        ' CompressBackupFiles may add a time stamp, and unZipBackup searches by
                        ' this prefix.
                        Return IO.Path.Combine(BackupFullFolderName, String.Format("{0}.v{1}.zip", Me.SatelliteName, Me.OldVersion))
                    End Get
                End Property

                Public Sub New(ByVal SatelliteName As String, ByVal OldVersion As String, ByVal NewVersion As String)
                    Me.SatelliteName = SatelliteName
                    Me.OldVersion = OldVersion
                    Me.NewVersion = NewVersion
                End Sub

                Public Structure FolderName
                    Public Const Versions As String = "Versions"
                    Public Const Downloads As String = "Downloads"
                    Public Const Backup As String = "Backup"
                End Structure
            End Class

            ''' <summary>
            ''' Must run again whenever SatelliteName, OldVersion or NewVersion changes, because
            ''' CLS_PathFiles copies the values and does not follow later changes.
            ''' </summary>
            Public Sub Initialize()
                PathFiles = New CLS_PathFiles(Me.SatelliteName, Me.OldVersion, Me.NewVersion)
            End Sub

            ''' <summary>
            ''' Every error is ignored. If the Versions folder under the install path doesn't exist
            ''' yet, the entry is dropped.
            ''' </summary>
            Public Sub WriteOnLog(text As String)
                Try
                    If String.IsNullOrEmpty(text) Then Exit Sub
                    IO.File.AppendAllText(PathFiles.LogFullFileName, String.Format("{0}{1}", text, Environment.NewLine))
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' Adds product, version and project to the status, sends it as a PROGRESS event and
            ''' logs only when a log message is given. This keeps per-file updates out of the log.
            ''' </summary>
            Public Sub SetProgressStatus(status As StatusStep, Optional LogMessage As String = Nothing)

                status.ProductName = SatelliteName
                status.Version = NewVersion
                If ProyectInfo IsNot Nothing Then status.ProyectId = ProyectInfo.Id

                If CallBack IsNot Nothing Then CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = status})

                If Not String.IsNullOrWhiteSpace(LogMessage) Then WriteOnLog(String.Format("[{0}] {1}", Date.Now.ToLocalTime, LogMessage))
            End Sub

            ''' <summary>
            ''' Rollbacks and undo the steps that have been performed.
            ''' </summary>
            ''' <param name="paso"></param>
            Private Sub ReverseStep(paso As CLS_Process.StepTypeUpdate)
                IsProcessing = False
                ' Each case undoes its own step and then calls the case for the step before it.
                ' Example: a failed ExecuteCHK takes the files back, deletes the download,
                ' restores the backup zip, returns the old files and marks the download and search
                ' as reverted.
                Select Case paso
                    ' The files are taken back first, so the old files restored later find their
                    ' names free in the install folder.
                    Case CLS_Process.StepTypeUpdate.MoveFiles, CLS_Process.StepTypeUpdate.CHK
                        ReturnToFolderDownloadedFiles(listFiles)
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.MoveFiles)
                        ReverseStep(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    Case CLS_Process.StepTypeUpdate.UnzipSatellite
                        DeleteDownloadedFiles()
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.UnzipSatellite)
                        ReverseStep(CLS_Process.StepTypeUpdate.CompressFiles)
                    ' BackupDB shares this case because the old files are already zipped when it
                    ' runs, so restoring starts from the zip.
                    Case CLS_Process.StepTypeUpdate.CompressFiles, CLS_Process.StepTypeUpdate.BackupDB
                        unZipBackup()
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.CompressFiles)
                        ReverseStep(CLS_Process.StepTypeUpdate.BackupFiles)
                    Case CLS_Process.StepTypeUpdate.BackupFiles
                        ReturnBackupDLLtoOrigin()
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.BackupFiles)
                        ReverseStep(CLS_Process.StepTypeUpdate.DownloadSatellite)
                    Case CLS_Process.StepTypeUpdate.DownloadSatellite, CLS_Process.StepTypeUpdate.KillProcess
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.DownloadSatellite)
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.SearchSatellite)
                End Select
            End Sub

            ''' <summary>
            ''' The install chain: there are no old files, so undoing means taking placed files back
            ''' and deleting the download. Failures at the BackupFiles step need nothing undone
            ''' here.
            ''' </summary>
            Private Sub ReverseStepInstall(paso As CLS_Process.StepTypeUpdate)
                IsProcessing = False
                Select Case paso
                    Case CLS_Process.StepTypeUpdate.UnzipSatellite
                        DeleteDownloadedFiles()
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.KillProcess)
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.DownloadSatellite)
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.SearchSatellite)
                    Case CLS_Process.StepTypeUpdate.MoveFiles, CLS_Process.StepTypeUpdate.CHK
                        ReturnToFolderDownloadedFiles(listFiles)
                        CheckAsRevertedStep(CLS_Process.StepTypeUpdate.BackupFiles)
                        ReverseStepInstall(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    Case CLS_Process.StepTypeUpdate.BackupFiles

                End Select
            End Sub

            ''' <summary>
            ''' Sends a Completed status marked as reverted for the given step, so the UI can show
            ''' it as undone.
            ''' </summary>
            Private Sub CheckAsRevertedStep(CurrentStep As CLS_Process.StepTypeUpdate)
                Dim status As New StatusStep With {.CurrentStep = CurrentStep, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "[Revertido]"}
                SetProgressStatus(status)
            End Sub

            ''' <summary>
            ''' The verification counterpart of SetProgressStatus. It sends no log line and does not
            ''' fill in the product name.
            ''' </summary>
            Public Sub SetRequirementStatus(status As StatusVerifyStep)
                If CallBack IsNot Nothing Then CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS_REQUIREMENT", .Obj = status})
            End Sub

            ''' <summary>
            ''' Removes the extraction folder and, unless KeepDownloadedFile is set, the zip.
            ''' Nothing is removed when the zip is already gone. The download step is marked as
            ''' reverted even if deletion fails.
            ''' </summary>
            Private Sub DeleteDownloadedFiles()
                Try
                    If IO.File.Exists(PathFiles.DownloadFullFileName) Then
                        Try
                            If IO.Directory.Exists(PathFiles.UncompressedFullFolderName) Then IO.Directory.Delete(PathFiles.UncompressedFullFolderName, True)
                        Catch
                        End Try
                        If Not KeepDownloadedFile Then IO.File.Delete(PathFiles.DownloadFullFileName)
                    End If
                Catch ex As Exception
                    Console.WriteLine(String.Format("DeleteDownloadedFiles: {0}", ex.Message))
                Finally
                    CheckAsRevertedStep(CLS_Process.StepTypeUpdate.DownloadSatellite)
                End Try
            End Sub

            'Revert StepType.MoveFiles
            Private Sub ReturnToFolderDownloadedFiles(listFiles As List(Of String))
                ' Moves each recorded file or folder back from the install folder into the
                ' extraction folder. Entries that are no longer in the install folder are skipped.
                For Each f In listFiles
                    Dim origFile As String = PathFiles.MainPath & "\" & f
                    Dim destFile As String = PathFiles.UncompressedFullFolderName & "\" & f
                    If IO.File.Exists(origFile) Then
                        IO.File.Move(origFile, destFile)
                    ElseIf IO.Directory.Exists(origFile) Then
                        My.Computer.FileSystem.MoveDirectory(origFile, destFile)
                    End If
                Next
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "[Revertido]"}
                SetProgressStatus(status)
            End Sub

            'Revert StepType.BackupFiles
            Private Sub ReturnBackupDLLtoOrigin()
                ' Returns backed-up old files to the install folder. A file whose name is still
                ' taken there is deleted from the backup instead of moved. Progress counts down
                ' from 100 to 0.
                Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = Nothing}
                Dim diBack As New IO.DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)

                If diBack.Exists Then
                    Dim filesBack = diBack.GetFiles
                    Dim porcent As Double = 100 / Math.Max(1, filesBack.Count)
                    Dim progress As Double = 0
                    For Each f As IO.FileInfo In filesBack
                        Try
                            Dim path_orig As String = IO.Path.Combine(PathFiles.MainPath, f.Name)
                            If IO.File.Exists(path_orig) Then
                                f.Delete()
                            Else
                                f.MoveTo(path_orig)
                            End If
                        Catch
                        End Try
                        progress += porcent
                        status.Status = CLS_Process.StatusStepType._Processing
                        ' Example: with 4 files the progress shows 75, 50, 25 and 0.
                        status.ProgressAmount = Math.Round(100 - progress)
                        status.Message = String.Format("Revirtiendo ""{0}""", f.Name)
                        SetProgressStatus(status)
                    Next
                    Try
                        diBack.Delete(True)
                    Catch
                    End Try
                End If

                status.Status = CLS_Process.StatusStepType._Completed
                status.ProgressAmount = 0
                status.Message = "[Revertido]"
                SetProgressStatus(status)
            End Sub

            'Revert StepType.CompressFiles
            Private Sub unZipBackup()
                Try
                    Dim BackupFolder = PathFiles.BackupFullFolderName
                    Dim BackupSatelliteFilename = PathFiles.BackupFullFileName

                    If Not IO.Directory.Exists(BackupFolder) Then IO.Directory.CreateDirectory(BackupFolder)

                    Dim dirInfo As New IO.DirectoryInfo(BackupFolder)
                    Dim SatelliteNameKeepFile = IO.Path.GetFileNameWithoutExtension(IO.Path.GetFileName(BackupSatelliteFilename))
                    ' Backups whose name starts with "name.vOld" are candidates, so both the plain
                    ' zip and time-stamped copies match. The most recently created one is used.
                    Dim backups = dirInfo.GetFiles("*.zip", IO.SearchOption.TopDirectoryOnly).Where(Function(y) y.Name.StartsWith(SatelliteNameKeepFile)).OrderByDescending(Function(x) x.CreationTime).ToArray()
                    If backups Is Nothing OrElse backups.Length <= 0 Then Throw New Exception("No se encontró el zip del respaldo.")
                    BackupSatelliteFilename = backups(0).FullName
                    If IO.Directory.Exists(BackupFolder) AndAlso IO.File.Exists(BackupSatelliteFilename) Then
                        Using zip As ZipFile = ZipFile.Read(BackupSatelliteFilename)
                            AddHandler zip.ExtractProgress, AddressOf ExtractBackupProgress
                            ' Extracts into the satellite's backup folder so
                            ' ReturnBackupDLLtoOrigin, which runs next in the chain, can move the
                            ' files home.
                            zip.ExtractAll(PathFiles.BackupSatelliteFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                            zip.Dispose()
                        End Using
                    End If

                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "[Revertido]"}
                    SetProgressStatus(status)
                Catch ex As Exception
                    ' If no backup zip is found, the error goes only to the console and the
                    ' rollback goes on with whatever is in the backup folder.
                    Console.WriteLine(String.Format("unZipBackup: {0}", ex.Message))
                End Try
            End Sub

            Private Sub ExtractBackupProgress(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    ' Shows extraction as a countdown so restoring looks like undoing the
                    ' compression. Example: 1 of 4 entries shows 75.
                    Dim _progress As Integer = 100 - Math.Round((e.EntriesExtracted * 100) / e.EntriesTotal)
                    Dim status As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = _progress, .Message = String.Format("Extrayendo ""{0}""", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(status)
                End If
            End Sub
#End Region
        End Class
#End Region

    End Class
End Namespace
