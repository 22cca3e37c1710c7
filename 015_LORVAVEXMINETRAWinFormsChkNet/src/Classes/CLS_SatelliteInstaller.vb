' Checks requirements for, downloads, backs up, replaces and database-updates satellite programs
' installed beside the host application, and reports every step to a background callback. The
' outer class holds options and request lists. Its public entry points build one CLS_Processes per
' product or project, call Initialize to fix the file paths, then call its step methods in a fixed
' order and stop at the first step that returns False. Each step reports through SetProgressStatus
' or SetRequirementStatus, which fire PROGRESS or PROGRESS_REQUIREMENT events. A failed step first
' unwinds the work already done, through ReverseStep for updates or ReverseStepInstall for new
' installs, chosen by ProcessToPerform. Installation records found while downloading are kept in
' Installations for later update runs, and the nested CLS_ProjectInfo and CLS_ProductInfo types
' carry per-project and per-product results back to the caller.
Imports System.IO
Imports System.IO.Pipes
Imports System.Net
Imports System.ServiceProcess
Imports System.Threading
Imports LORVAVEX.Minetra.CoreFoundation
Imports LORVAVEX.Minetra.CoreFoundation.MinetraUpdaterCore.Business.Persistence
Imports LORVAVEX.Minetra.CoreFoundation.MinetraUpdaterCore.Entities
Imports LORVAVEX.Minetra.CoreFoundation.MinetraUpdaterCore.Enums
Imports LORVAVEX.Minetra.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.Minetra.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.Minetra.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.Minetra.CoreFoundation.System.EntityObjects
Imports LORVAVEX.Minetra.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.Minetra.WinForms.Chk_Net.Classes.CLS_Process
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports Ionic.Zip

Namespace Classes
''' <summary>
''' Entry points come in pairs: a single-item worker that builds and drives a CLS_Processes, and a
''' wrapper that brackets it with SHOWLOADING, FINISHED or FINISHVERIFY, ERROR and HIDELOADING
''' callback events so the UI can show and hide its loading state around the work.
''' </summary>
Public Class CLS_SatelliteInstaller

#Region "Propiedades"

    Public Property ProductsList As List(Of CLS_ProductoSatelliteInfo)
    ''' <summary>
    ''' Read by VerifyRequirementInstall for the dependency check, and compared in
    ''' UpdateSatellite(ProductInfo) to decide whether the extra helper update runs after
    ''' registration.
    ''' </summary>
    Public Property SatelliteName As String
    ''' <summary>
    ''' Passed to CheckRulesDependencia as the target version, so it must be the version about to be
    ''' installed, not the installed one.
    ''' </summary>
    Public Property SatelliteVersion As String
    ''' <summary>
    ''' When False, the worker methods call DeleteZip at the end. It is not copied to CLS_Processes,
    ''' whose own KeepDownloadedFile only governs whether rollback deletes the downloaded zip.
    ''' </summary>
    Public Property KeepDownloadedFile As Boolean
    ''' <summary>
    ''' Handed to every CLS_Processes built here. PostCallbackString dereferences it without a null
    ''' check, so the wrapper methods need it set before they are called.
    ''' </summary>
    Public Property CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack

    Public Property ProjectsList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)

    ''' <summary>
    ''' Starts as an empty list and grows by one InstalacionInfo per successful FindSatellite.
    ''' UpdateSatellite(ProjectInfo) looks records up here by product and new version so ExecuteCHK
    ''' can reuse the rules without another lookup.
    ''' </summary>
    Public Property Installations As New List(Of CLS_InstalacionInfo)

    ''' <summary>
    ''' Copied into ProyectInfo for the install and update flows. BackupDB with a backup requested
    ''' and RegisterInstallation both read it, so it must be set before those flows run.
    ''' </summary>
    Public Property ProyectINFOInstall As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    ''' <summary>
    ''' Set only at the very end of UpdateSatellite(ProductInfo) and NewInstallSatellite; any
    ''' earlier return leaves it at its previous value.
    ''' </summary>
    Public Property installComplete As Boolean
    ''' <summary>
    ''' True only when every install check in VerifyRequirementInstall ran without throwing. It does
    ''' not mean every requirement passed; pass or fail is reported per check through
    ''' PROGRESS_REQUIREMENT events.
    ''' </summary>
    Public Property VerifyComplete As Boolean
    ''' <summary>
    ''' Chooses NewInstallSatellite over UpdateSatellite(ProductInfo) in NewInstallSatellites. As
    ''' ProcessToPerform on CLS_Processes it also picks which rollback chain a failed step runs.
    ''' </summary>
    Public Property isInstallProcess As Boolean
    ''' <summary>
    ''' When True, the install and update flows skip the database backup and ExecuteCHK, so only
    ''' files are replaced, though the installation is still registered.
    ''' </summary>
    Public Property OnlyUpdateDlls As Boolean

    ''' <summary>
    ''' Filled from CLS_Processes after DiskSpace, in the same unit that DiskSpace compares against
    ''' free space in gigabytes.
    ''' </summary>
    Public Property backupSize As Double

    ''' <summary>
    ''' Copied to CLS_Processes for the verification checks, where False makes DiskSpace skip its
    ''' test. In the install flows it also gates the database backup.
    ''' </summary>
    Public Property doBackup As Boolean = True
#End Region

#Region "Procesos"

    ''' <summary>
    ''' Runs four requirement checks in order: connection, folder permission, disk space and backup
    ''' permission. Each check reports pass or fail itself and returns True once it has run; it
    ''' returns False only when it threw. The early returns here therefore stop the chain only on an
    ''' internal error. The result of the last check is not used, and any exception is swallowed.
    ''' </summary>
    Public Sub VerifyRequirement(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
        Try

            Dim p As CLS_Processes
            Dim myCHK As Boolean

            p = New CLS_Processes

            ' doBackup must be copied before the checks run, because DiskSpace reads it to decide
            ' whether the space test applies at all.
            p.CallBack = Me.CallBack
            p.doBackup = Me.doBackup

            myCHK = p.CheckConnection()
            If Not myCHK Then Return

            myCHK = p.DiskPermission
            If Not myCHK Then Return

            ' Both branches reach the same method, because DiskSpace's parameter defaults to
            ' Nothing. With a list, the backup sizes of the projects whose DoBackup is set are
            ' added together.
            myCHK = If(ListProjectInfo Is Nothing, p.DiskSpace, p.DiskSpace(ListProjectInfo))
            If Not myCHK Then Return

            ' With a project list, this also writes BackupPermission onto each project it checks;
            ' UpdateSatellite(ProjectInfo) later skips projects where that flag is False.
            myCHK = p.BackupPermission(ListProjectInfo)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' FINISHVERIFY is sent only when VerifyRequirement returns normally, and HIDELOADING is always
    ''' sent from Finally. VerifyRequirement swallows its own exceptions, so ERROR here can only
    ''' come from a failing callback call.
    ''' </summary>
    Public Sub VerifyRequirements(ProjectsList As List(Of CLS_ProjectInfo))
        Try

            PostCallbackString(Me.CallBack, "SHOWLOADING", Nothing)
            VerifyRequirement(ProjectsList)
            PostCallbackString(Me.CallBack, "FINISHVERIFY", Nothing)

        Catch ex As Exception
            PostCallbackString(Me.CallBack, "ERROR", ex.Message)
        Finally
            PostCallbackString(Me.CallBack, "HIDELOADING", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the file-only part of an update: find, download, stop running copies, back up current
    ''' files, compress that backup, unzip and move the new files. It does no database backup, CHK
    ''' or registration. A step that returns False has already reported its error and run its own
    ''' rollback, so the method only needs to return.
    ''' </summary>
    Public Sub DownloadSatellite(ProductInfo As CLS_ProductInfo)
        Try
            ' OldVersion names the backup zip and NewVersion names the download zip, through
            ' CLS_PathFiles.
            Dim p As New CLS_Processes With {
                .CallBack = Me.CallBack,
                .SatelliteName = ProductInfo.Name,
                .OldVersion = ProductInfo.Version,
                .NewVersion = ProductInfo.NewVersion
            }
            ' Must come after the name and versions are set, because CLS_PathFiles captures them
            ' when it is built; any file step run before this fails on a Nothing PathFiles.
            p.Initialize()

            ' The argument must be True: FindSatellite returns True only in that case, even when
            ' the lookup succeeded.
            If Not p.FindSatellite(True) Then Return
            ' Recorded before the download so that a later UpdateSatellite(ProjectInfo) for the
            ' same product and version can reuse the rules even if this download fails.
            Installations.Add(p.InstalacionInfo)

            If Not p.DownloadVersion() Then Return
            If Not p.KillProcess() Then Return
            If Not p.BackCurrentVersion() Then Return
            If Not p.CompressBackupFiles() Then Return
            If Not p.unZipFile() Then Return
            If Not p.MoveFiles() Then Return
            ' The DeleteZip result is ignored here. DeleteZip keeps the newest zip per product and
            ' removes older zips and every extraction folder.
            If Not KeepDownloadedFile Then p.DeleteZip()

        Catch ex As Exception
            ' Exceptions only reach the console, so one failing product does not stop the
            ' DownloadSatellites loop.
            Console.WriteLine($"DownloadSatellite: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' FINISHED is sent even when some products failed, because DownloadSatellite never throws.
    ''' Per-product outcomes reach the UI only through the PROGRESS events of each step.
    ''' </summary>
    Public Sub DownloadSatellites(ProductsList As List(Of CLS_ProductInfo))
        Try
            PostCallbackString(Me.CallBack, "SHOWLOADING", Nothing)

            For Each item As CLS_ProductInfo In ProductsList
                DownloadSatellite(item)
            Next

            PostCallbackString(Me.CallBack, "FINISHED", Nothing)

        Catch ex As Exception
            PostCallbackString(Me.CallBack, "ERROR", ex.Message)
        Finally
            PostCallbackString(Me.CallBack, "HIDELOADING", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the database part of an update for products whose files are already in place. It makes
    ''' one database backup per project, then runs ExecuteCHK once for each installed product that
    ''' has an available version, and records 2 or 3 in that product's UpdateCompleted.
    ''' </summary>
    Public Sub UpdateSatellite(ProjectInfo As CLS_ProjectInfo)
        Try
            ' BackupPermission was set by the BackupPermission check during verification with a
            ' project list. Without it the whole project is skipped, its products keep
            ' UpdateCompleted 0, and so the project's computed UpdateCompleted reads 3 unless its
            ' product list is empty.
            If Not ProjectInfo.BackupPermission Then Return

            ' Loads the project's connection configuration and saves it again under a fixed file
            ' name, so that file exists under that name before the backup and CHK steps run.
            Dim config As CLS_Config99 = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetConnectionStringsObject(ProjectInfo)
            config.LoadXMLSchema()
            config.ConfigFileName = "LORVAVEX.sys"
            config.Save()

            ' One CLS_Processes serves the whole project. Its name, versions and InstalacionInfo
            ' are overwritten per product, and Initialize is called again each time.
            Dim p As New CLS_Processes With {
                .CallBack = Me.CallBack,
                .ProyectInfo = ProjectInfo
            }
            ' No satellite name is set yet, so this PathFiles only serves the log and rollback
            ' paths used by BackupDB.
            p.Initialize()

            ' With DoBackup False the step completes with the backup-omitted message. A failure
            ' runs ReverseStep for BackupDB, because ProcessToPerform is still False, and ends
            ' this project.
            If Not p.BackupDB(ProjectInfo.DoBackup) Then Return

            ' The list of latest available products for this project, matched against each
            ' installed product below.
            Dim products As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(ProjectInfo)

            For Each item As CLS_ProductInfo In ProjectInfo.ProductsListInfo
                Try
                    ' Matches by name, ignoring case. An installed product with no available entry
                    ' keeps its UpdateCompleted unchanged.
                    Dim newProduct As CLS_ProductoSatelliteInfo = products.Find(Function(x) x.Name.Equals(item.Name, StringComparison.OrdinalIgnoreCase))
                    If newProduct IsNot Nothing Then
                        With p
                            .SatelliteName = item.Name
                            .OldVersion = item.Version
                            .NewVersion = newProduct.Version
                        End With

                        If Installations IsNot Nothing Then
                            ' Assigned even when Find returns Nothing. That clears the record left
                            ' from the previous product on this shared instance, so ExecuteCHK
                            ' fetches fresh rules instead of reusing another product's. The match
                            ' is exact and case-sensitive on both product name and new version.
                            p.InstalacionInfo = Installations.Find(Function(x) x.Producto.Equals(p.SatelliteName) AndAlso x.Version.Equals(p.NewVersion))
                        End If

                        ' Rebuilds the paths for this product, which the log and the ReverseStep
                        ' chain of a failing ExecuteCHK use.
                        p.Initialize()
                        ' A failing CHK also runs the full ReverseStep chain on this product's
                        ' paths before 3 is stored; with an empty listFiles that mainly
                        ' re-extracts and restores any backup zip present.
                        item.UpdateCompleted = If(p.ExecuteCHK(), 2, 3)
                    End If
                Catch ex As Exception
                    ' The per-product catch keeps the loop going; the item keeps whatever
                    ' UpdateCompleted it already had.
                    Console.WriteLine($"Updating{item.Name}: {ex.Message}")
                End Try
            Next

        Catch ex As Exception
            Console.WriteLine($"UpdateSatellite: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Each project is handled on its own and UpdateSatellite never throws, so FINISHED follows
    ''' every run. The per-product results are left in the UpdateCompleted fields of the list passed
    ''' in.
    ''' </summary>
    Public Sub UpdateSatellites(ProjectsProductsList As List(Of CLS_ProjectInfo))
        Try
            PostCallbackString(Me.CallBack, "SHOWLOADING", Nothing)

            For Each item As CLS_ProjectInfo In ProjectsProductsList
                UpdateSatellite(item)
            Next

            PostCallbackString(Me.CallBack, "FINISHED", Nothing)

        Catch ex As Exception
            PostCallbackString(Me.CallBack, "ERROR", ex.Message)
        Finally
            PostCallbackString(Me.CallBack, "HIDELOADING", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one deduplicated list of product updates across projects. It writes NewVersion onto
    ''' every matched installed product, changing the caller's objects, and adds only the first item
    ''' for each name and new-version pair, ignoring case. A match is added whether or not its new
    ''' version differs from Version. Example: P1 has A 1.0 and P2 has A 1.5, and the latest A is
    ''' 2.0; both items get NewVersion 2.0, but only P1's item is returned.
    ''' </summary>
    Public Shared Function GetAllSatellitesUpdates(ProjectsList As List(Of CLS_ProjectInfo)) As List(Of CLS_ProductInfo)
        Try
            Dim result As New List(Of CLS_ProductInfo)

            For Each project As CLS_ProjectInfo In ProjectsList
                ' Queried once per project, so a slow product lookup costs one call per project in
                ' the list.
                Dim products As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(project)

                ' Projects without a product list add nothing to the result.
                If project.ProductsListInfo IsNot Nothing Then
                    For Each item As CLS_ProductInfo In project.ProductsListInfo
                        Dim newProduct As CLS_ProductoSatelliteInfo = products.Find(Function(x) x.Name.Equals(item.Name, StringComparison.OrdinalIgnoreCase))
                        If newProduct IsNot Nothing Then
                            item.NewVersion = newProduct.Version
                            If result.Find(Function(x) x.Name.Equals(newProduct.Name, StringComparison.OrdinalIgnoreCase) AndAlso x.NewVersion.Equals(newProduct.Version, StringComparison.OrdinalIgnoreCase)) Is Nothing Then
                                result.Add(item)
                            End If
                        End If
                    Next
                End If
            Next

            Return result

        Catch ex As Exception
            ' Only the message survives, prefixed with the method name; the original exception is
            ' not attached.
            Throw New Exception($"GetAllSatellitesUpdates: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Builds one response with the given step tag and text and fires it at once. Unlike
    ''' SetProgressStatus it does not check Callback for Nothing, so a null callback throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Sub PostCallbackString(Callback As PROCNASA.BackgroundTask.CLS_BackgroundCallBack, StepCustom As String, str As String)
        Dim Info As New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo
        Info.StepCustom = StepCustom
        Info.StrValue = str
        Callback.FireEvent(Info)
    End Sub

    ''' <summary>
    ''' Runs the same checks as VerifyRequirement plus the dependency-rule check. Differences: it
    ''' stores backupSize, stops when BackupPermission returns False, sets VerifyComplete only when
    ''' every check returned True, and rethrows exceptions so the wrapper can post ERROR.
    ''' </summary>
    Public Sub VerifyRequirementInstall(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
        Try

            Dim p As CLS_Processes
            Dim myCHK As Boolean

            p = New CLS_Processes

            p.CallBack = Me.CallBack
            p.doBackup = Me.doBackup

            myCHK = p.CheckConnection()
            If Not myCHK Then Return

            myCHK = p.DiskPermission
            If Not myCHK Then Return
            myCHK = If(ListProjectInfo Is Nothing, p.DiskSpace, p.DiskSpace(ListProjectInfo))


            If Not myCHK Then Return
            ' Copied right after DiskSpace, the only check that computes it. A DiskSpace that
            ' skipped because doBackup is False leaves it at 0.
            Me.backupSize = p.backupSize

            myCHK = p.BackupPermission(ListProjectInfo)
            If Not myCHK Then Return

            ' Also stores the looked-up InstalacionInfo on p. A missing dependency is reported
            ' through the status ProductName, not through this return value.
            myCHK = p.CheckRulesDependencia(SatelliteName, SatelliteVersion)
            If Not myCHK Then Return

            ' myCHK is True at this point, because every earlier False already returned.
            Me.VerifyComplete = myCHK


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Called without a project list, so DiskSpace measures a single backup and BackupPermission
    ''' checks permission once, not per project.
    ''' </summary>
    Public Sub VerifyRequirementstInstall()

        Try
            PostCallbackString(Me.CallBack, "SHOWLOADING", Nothing)
            VerifyRequirementInstall()
            PostCallbackString(Me.CallBack, "FINISHVERIFY", Nothing)

        Catch ex As Exception
            PostCallbackString(Me.CallBack, "ERROR", ex.Message)
        Finally
            PostCallbackString(Me.CallBack, "HIDELOADING", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the full update of an installed satellite. Current files are copied aside and
    ''' compressed before the database backup, and the database is backed up before the new files
    ''' are unzipped. The ReverseStep chain can then restore the files for any later failure, down
    ''' to the download.
    ''' </summary>
    Public Sub UpdateSatellite(ProductInfo As CLS_ProductInfo)
        Try
            ' KeepDownloadedFile True on p keeps the zip during rollback so a retry need not
            ' download again. ProcessToPerform takes isInstallProcess, which is False on this path
            ' when reached through NewInstallSatellites.
            Dim p As New CLS_Processes With {
                .CallBack = Me.CallBack,
                .SatelliteName = ProductInfo.Name,
                .OldVersion = ProductInfo.Version,
                .NewVersion = ProductInfo.NewVersion,
                .ProyectInfo = ProyectINFOInstall,
                .ProcessToPerform = isInstallProcess,
                .KeepDownloadedFile = True
            }
            p.Initialize()

            Dim ok As Boolean = p.FindSatellite(True)
            If Not ok Then Return
            ' Added immediately so later project updates can reuse the record even if this run
            ' fails further on.
            Installations.Add(p.InstalacionInfo)

            ok = p.DownloadVersion()
            If Not ok Then Return

            ok = p.KillProcess()
            If Not ok Then Return

            ok = p.BackCurrentVersion()
            If Not ok Then Return

            ok = p.CompressBackupFiles()
            If Not ok Then Return

            ' Fetched again, not read from p.InstalacionInfo, and used only for the backup
            ' decision below.
            Dim info As CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
            Dim backupDatabase As Boolean = True
            ' A rule with Accion equal to 3 disables the database backup for this version.
            If info.Reglas IsNot Nothing AndAlso info.Reglas.Any(Function(x) x.Accion = 3) Then
                backupDatabase = False
            End If
            If OnlyUpdateDlls Then backupDatabase = False
            ' Net effect: backupDatabase is True only when doBackup is True, OnlyUpdateDlls is
            ' False and no rule has Accion 3. Example: doBackup True with OnlyUpdateDlls True
            ' gives False, and BackupDB then reports the backup as omitted.
            If Not doBackup OrElse Not backupDatabase Then
                backupDatabase = False
            Else
                backupDatabase = True
            End If

            ' A failure here runs ReverseStep from BackupDB, which re-extracts the backup zip and
            ' moves the old files back.
            ok = p.BackupDB(backupDatabase)
            If Not ok Then Return

            ok = p.unZipFile()
            If Not ok Then Return

            ok = p.MoveFiles()
            If Not ok Then Return

            ' With OnlyUpdateDlls the database is left untouched, but the new version is still
            ' registered below.
            If Not OnlyUpdateDlls Then
                ok = p.ExecuteCHK()
                If Not ok Then Return
            End If

            ' Records the new version against ProyectINFOInstall.Id. A Nothing project throws
            ' here, which the catch below logs, leaving installComplete unchanged.
            p.RegisterInstallation()

            ' Compares this class's SatelliteName property, not ProductInfo.Name, so the two must
            ' agree for the helper to run. The helper receives p's paths and both versions.
            If SatelliteName.Equals("SATProcess", StringComparison.OrdinalIgnoreCase) Then
                Dim helper As New Helpers.SATProcessHelper(p.PathFiles, p.OldVersion, p.NewVersion)
                helper.StartUpdate()
            End If

            ' DeleteZip keeps the newest zip per product in the download folder and removes the
            ' other zips and all extraction folders.
            If Not KeepDownloadedFile Then
                ok = p.DeleteZip()
                If Not ok Then Return
            End If

            ' ok is True here, because every earlier failure already returned.
            installComplete = ok

        Catch ex As Exception
            Console.WriteLine($"DownloadSatellite: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Runs a first install, where there is nothing to stop or back up, so the kill, file-backup
    ''' and compress steps are absent. Files are moved into place before the database backup.
    ''' Failures unwind through ReverseStepInstall when isInstallProcess is True, moving placed
    ''' files back out and deleting the download.
    ''' </summary>
    Public Sub NewInstallSatellite(ProductInfo As CLS_ProductInfo)
        Try
            Dim p As New CLS_Processes With {
                .CallBack = Me.CallBack,
                .SatelliteName = ProductInfo.Name,
                .OldVersion = ProductInfo.Version,
                .NewVersion = ProductInfo.NewVersion,
                .ProyectInfo = ProyectINFOInstall,
                .ProcessToPerform = isInstallProcess,
                .KeepDownloadedFile = True
            }
            p.Initialize()

            Dim ok As Boolean = p.FindSatellite(True)
            If Not ok Then Return
            Installations.Add(p.InstalacionInfo)

            ok = p.DownloadVersion()
            If Not ok Then Return

            ok = p.unZipFile()
            If Not ok Then Return

            ok = p.MoveFiles()
            If Not ok Then Return

            ' The same backup decision as in UpdateSatellite(ProductInfo): doBackup on,
            ' OnlyUpdateDlls off and no rule with Accion 3.
            Dim info As CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
            Dim backupDatabase As Boolean = True
            If info.Reglas IsNot Nothing AndAlso info.Reglas.Any(Function(x) x.Accion = 3) Then
                backupDatabase = False
            End If
            If OnlyUpdateDlls Then backupDatabase = False
            If Not doBackup OrElse Not backupDatabase Then
                backupDatabase = False
            Else
                backupDatabase = True
            End If

            ok = p.BackupDB(backupDatabase)
            If Not ok Then Return

            If Not OnlyUpdateDlls Then
                ok = p.ExecuteCHK()
                If Not ok Then Return
            End If

            ' Registration runs before the updater instance file is written; that writer catches
            ' and logs its own errors, so it cannot stop installComplete from being set.
            p.RegisterInstallation()
            p.GenerateMinetraUpdaterXml(SatelliteName, info)

            If Not KeepDownloadedFile Then
                ok = p.DeleteZip()
                If Not ok Then Return
            End If

            installComplete = ok

        Catch ex As Exception
            Console.WriteLine($"NewInstallSatellite: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Handles one product despite its name. isInstallProcess decides between the fresh-install
    ''' flow and the update flow.
    ''' </summary>
    Public Sub NewInstallSatellites(ProductInfo As CLS_ProductInfo)
        Try
            PostCallbackString(Me.CallBack, "SHOWLOADING", Nothing)

            If isInstallProcess Then
                NewInstallSatellite(ProductInfo)
            Else
                UpdateSatellite(ProductInfo)
            End If

            PostCallbackString(Me.CallBack, "FINISHED", Nothing)

        Catch ex As Exception
            PostCallbackString(Me.CallBack, "ERROR", ex.Message)
        Finally
            PostCallbackString(Me.CallBack, "HIDELOADING", Nothing)
        End Try
    End Sub

#End Region

#Region "Headers"
    ''' <summary>
    ''' Payload of PROGRESS events. SetProgressStatus fills ProductName, Version and ProyectId, so
    ''' the step methods set only the step, state, progress and message.
    ''' </summary>
    Public Class StatusStep
        Property ProyectId As Integer
        Property ProductName As String
        Property Version As String
        Property CurrentStep As CLS_Process.StepTypeUpdate
        Property Status As CLS_Process.StatusStepType
        Property ProgressAmount As Integer
        Property Message As String
    End Class

    ''' <summary>
    ''' Payload of PROGRESS_REQUIREMENT events. CheckRulesDependencia puts the name of a missing
    ''' dependency in ProductName so the receiver can offer to install it.
    ''' </summary>
    Public Class StatusVerifyStep
        Property ProductName As String
        Property CurrentStep As CLS_Process.VerifySteps
        Property ProgressAmount As Integer
        Property Message As String
        Property Status As CLS_Process.StatusStepType
    End Class


#End Region

#Region "Actualizacion"
    ''' <summary>
    ''' Extends the shared project entity with per-run update data: the products to update, the
    ''' backup permission found during verification, and a computed overall result.
    ''' </summary>
    Public Class CLS_ProjectInfo
        Inherits CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

        ''' <summary>
        ''' Each item's NewVersion and UpdateCompleted are filled by GetAllSatellitesUpdates and
        ''' UpdateSatellite(ProjectInfo).
        ''' </summary>
        Public Property ProductsListInfo As List(Of CLS_ProductInfo)
        ''' <summary>
        ''' Written by BackupPermission when it is given a project list;
        ''' UpdateSatellite(ProjectInfo) refuses to touch a project where it is False.
        ''' </summary>
        Public Property BackupPermission As Boolean

        ''' <summary>
        ''' Derived from the products, not stored. The empty setter lets reflection-based copies
        ''' assign it without effect.
        ''' </summary>
        Public Property UpdateCompleted As Integer
            Get
                Dim Completed As Boolean = True

                ' A null or empty product list counts as completed, so the property returns 2.
                If ProductsListInfo IsNot Nothing AndAlso ProductsListInfo.Count > 0 Then
                    For Each item As CLS_ProductInfo In ProductsListInfo
                        ' Any product not at 2 decides the result. Example: products at 2 and 0,
                        ' or at 2 and 3, both give 3.
                        If item.UpdateCompleted <> 2 Then
                            Completed = False
                            Exit For
                        End If
                    Next
                End If

                Return If(Completed = False, 3, 2)
            End Get
            Private Set(value As Integer)

            End Set
        End Property


        ''' <summary>
        ''' Read by DiskSpace, BackupPermission and UpdateSatellite(ProjectInfo) to decide whether
        ''' this project's database is backed up and measured.
        ''' </summary>
        Public Property DoBackup As Boolean

        ''' <summary>
        ''' Copies every writable public property of the source onto a new derived instance. This is
        ''' a shallow copy: lists and objects are shared, not cloned.
        ''' </summary>
        Public Shared Shadows Function Convert(SourceObject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As CLS_ProjectInfo
            Try

                If SourceObject Is Nothing Then Throw New Exception("No recibí una instancia del objeto.")
                Dim NewObject = New CLS_ProjectInfo

                ' Properties come from the source's runtime type, so the copy covers whatever that
                ' type exposes publicly.
                Dim SourceProperties = SourceObject.GetType().GetProperties()

                If SourceProperties IsNot Nothing AndAlso SourceProperties.Length > 0 Then
                    For ind As Integer = 0 To SourceProperties.Length - 1
                        Dim p_property As System.Reflection.PropertyInfo = SourceProperties(ind)
                        If p_property.CanWrite Then
                            p_property.SetValue(NewObject, p_property.GetValue(SourceObject, Nothing), Nothing)
                        End If
                    Next
                End If
                Return NewObject

            Catch ex As Exception
                ' Writes the prefixed message to the console and rethrows it without the original
                ' exception attached.
                Dim currentError = $"Convert: {ex.Message}"
                Console.WriteLine(currentError)
                Throw New Exception(currentError)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Extends the product entity with the target version and the per-product update result that
    ''' CLS_ProjectInfo.UpdateCompleted aggregates.
    ''' </summary>
    Public Class CLS_ProductInfo
        Inherits CLS_ProductoSatelliteInfo

        ''' <summary>
        ''' Set by GetAllSatellitesUpdates to the latest available version; the download and update
        ''' flows use it as the version to fetch and install.
        ''' </summary>
        Public Property NewVersion As String
        Public Property UpdateCompleted As Integer '0: Sin actualizar, 2: Actualizado, 3: Error

        ''' <summary>
        ''' Same reflection-based shallow copy as CLS_ProjectInfo.Convert, from a product entity
        ''' into this derived type.
        ''' </summary>
        Public Shared Shadows Function Convert(SourceObject As CLS_ProductoSatelliteInfo) As CLS_ProductInfo
            Try

                If SourceObject Is Nothing Then Throw New Exception("No recibí una instancia del objeto.")
                Dim NewObject = New CLS_ProductInfo

                Dim SourceProperties = SourceObject.GetType().GetProperties()

                If SourceProperties IsNot Nothing AndAlso SourceProperties.Length > 0 Then
                    For ind As Integer = 0 To SourceProperties.Length - 1
                        Dim p_property As System.Reflection.PropertyInfo = SourceProperties(ind)
                        If p_property.CanWrite Then
                            p_property.SetValue(NewObject, p_property.GetValue(SourceObject, Nothing), Nothing)
                        End If
                    Next
                End If
                Return NewObject

            Catch ex As Exception
                Dim currentError = $"Convert: {ex.Message}"
                Console.WriteLine(currentError)
                Throw New Exception(currentError)
            End Try
        End Function
    End Class
#End Region

#Region "CLASSES"

    ''' <summary>
    ''' Holds the state of one satellite update or install: names and versions, the resolved
    ''' InstalacionInfo, the computed paths, and the files placed in the program folder. Its step
    ''' methods must run in pipeline order, because later steps and every rollback read the files,
    ''' folders and lists that earlier steps produced.
    ''' </summary>
    Public Class CLS_Processes
        ''' <summary>
        ''' Names of the files and folders that MoveFiles actually placed in the program folder.
        ''' Rollback moves exactly these back to the extraction folder, so files left untouched are
        ''' never moved.
        ''' </summary>
        Private listFiles As New List(Of String)
        ''' <summary>
        ''' Download attempt number, starting at 1. tryReDownload raises it before each retry and
        ''' stops once it has passed 5.
        ''' </summary>
        Private NumIntentos As Integer = 1
        Private listOldFiles As New List(Of String)
        Private IsProcessing As Boolean = False
        Private isCancelled As Boolean = False
        ''' <summary>
        ''' Lets DownloadVersion block on an asynchronous WebClient download: it is reset before
        ''' starting, set by DownloadFileCompleted, and waited on in between.
        ''' </summary>
        Private completeEvent As New ManualResetEventSlim(False)

        ''' <summary>
        ''' Computes every path for one satellite from the name and versions given at construction.
        ''' The program folder holds the log and backups; the user's roaming application data holds
        ''' downloads and extraction.
        ''' </summary>
        Public Class CLS_PathFiles
            Private SatelliteName As String
            Private OldVersion As String
            Private NewVersion As String
            Public Const LorvavexSys As String = "Lorvavex.sys"
            ''' <summary>
            ''' Example: name Tool, new version 1.1 gives
            ''' Versions\LogInstallTool1.1-&lt;yyyyMMdd&gt;.txt under the startup folder, so each
            ''' day starts a new log file.
            ''' </summary>
            Public ReadOnly Property LogFullFileName As String
                Get
                    Dim FileName As String = String.Format("{0}{1}{2}-{3}.txt", "LogInstall", SatelliteName, NewVersion, Now.ToString("yyyyMMdd"))
                    Return IO.Path.Combine(MainPath, FolderName.Versions, FileName)
                End Get
            End Property

            ''' <summary>
            ''' The application's startup folder, used as the install target for satellite files and
            ''' compared with running process paths.
            ''' </summary>
            Public ReadOnly Property MainPath As String
                    Get
                        Return System.IO.Path.GetFullPath(Application.StartupPath)
                    End Get
            End Property
            ''' <summary>
            ''' A fixed folder under the current user's roaming application data, so downloads are
            ''' per user while installed files are shared.
            ''' </summary>
            Public ReadOnly Property AppDataMainPath As String
                Get
                    Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra")
                End Get
            End Property

#Region "Downloads"
            Public ReadOnly Property DownloadFullFolderName As String
                Get
                    ' The shared download folder for all satellites. DeleteZip clears it except
                    ' for the newest zip per product.
                    Return IO.Path.Combine(Me.AppDataMainPath, FolderName.Versions, FolderName.Downloads)
                End Get
            End Property
            Public ReadOnly Property DownloadFullFileName As String
                Get
                    ' Example: name Tool, new version 1.1 gives Tool.v1.1.zip. ExcludeLastZip
                    ' depends on this ".v" naming to group zips by product.
                    Dim FileName As String = $"{SatelliteName}.v{NewVersion}.zip"
                    Return IO.Path.Combine(DownloadFullFolderName, FileName)
                End Get
            End Property

            Public ReadOnly Property UncompressedFullFolderName As String
                Get
                    ' Lies inside the download folder, so DeleteZip's folder sweep also removes
                    ' every extraction folder.
                    Return IO.Path.Combine(Me.AppDataMainPath, FolderName.Versions, FolderName.Downloads, SatelliteName)
                End Get
            End Property
#End Region

#Region "Respaldo"
            Public ReadOnly Property BackupFullFolderName As String
                Get
                    ' Shared backup folder holding the per-version backup zips.
                    Return IO.Path.Combine(MainPath, FolderName.Versions, FolderName.Backup)
                End Get
            End Property

            Public ReadOnly Property BackupSatelliteFullFolderName As String
                Get
                    ' Working folder where BackCurrentVersion copies current files.
                    ' CompressBackupFiles zips and deletes it, and unZipBackup recreates it during
                    ' rollback.
                    Return IO.Path.Combine(MainPath, FolderName.Versions, FolderName.Backup, SatelliteName)
                End Get
            End Property

            Public ReadOnly Property BackupFullFileName As String
                Get
                    ' Example: name Tool, old version 1.0 gives Tool.v1.0.zip. A second backup of
                    ' the same version gets a time suffix in CompressBackupFiles.
                    Dim FileName As String = $"{SatelliteName}.v{OldVersion}.zip"
                    Return IO.Path.Combine(BackupFullFolderName, FileName)
                End Get
            End Property

            Public Sub New(SatelliteName As String, OldVersion As String, NewVersion As String)
                Me.SatelliteName = SatelliteName
                Me.OldVersion = OldVersion
                Me.NewVersion = NewVersion
            End Sub

#End Region

            ''' <summary>
            ''' Folder-name constants shared by all the path properties above.
            ''' </summary>
            Public Structure FolderName
                Public Const Versions As String = "Versions"
                Public Const Downloads As String = "Downloads"
                Public Const Backup As String = "Backup"
            End Structure

        End Class


        ''' <summary>
        ''' Runs only the connection check, reporting through SetRequirementStatus.
        ''' </summary>
        Public Sub StartVerify()
            CheckConnection()
        End Sub

        ''' <summary>
        ''' Nothing until Initialize runs; every file step dereferences it.
        ''' </summary>
        Public PathFiles As CLS_PathFiles
        Private myWebClient As WebClient
        Public Property SatelliteName As String
        Public Property OldVersion As String
        Public Property NewVersion As String
        ''' <summary>
        ''' Needed by BackupDB when backing up, by ExecuteCHK for the database connection, and by
        ''' RegisterInstallation for the project Id. SetProgressStatus also stamps its Id on each
        ''' status.
        ''' </summary>
        Public Property ProyectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        ''' <summary>
        ''' Set by FindSatellite, CheckRulesDependencia or the caller; ExecuteCHK fetches it only
        ''' when it is still Nothing. MoveFiles, AddListDLL and IsConfiguredToReplaceFile read its
        ''' file list and rules.
        ''' </summary>
        Public Property InstalacionInfo As CLS_InstalacionInfo
        Public Property Automatic As Boolean
        Public Property CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
        Public Property KeepDownloadedFile As Boolean
        ''' <summary>
        ''' False selects ReverseStep and True selects ReverseStepInstall. The steps compare it with
        ''' 0, which matches False.
        ''' </summary>
        Public Property ProcessToPerform As Boolean

        ''' <summary>
        ''' DiskSpace adds to it with +=, so it starts from 0 only on a fresh instance, as every
        ''' verification method creates.
        ''' </summary>
        Public Property backupSize As Double

        Public Property doBackup As Boolean


#Region "REQUISITOS"

        ''' <summary>
        ''' CheckConnection sets it directly. Each later check combines it through IIf, so once it
        ''' is False it stays False, like a running logical And.
        ''' </summary>
        Private verifyOK As Boolean = False
        ''' <summary>
        ''' Reports Waiting, then Completed or Error, with a message. It returns True whenever the
        ''' check ran, even when offline; only an exception returns False.
        ''' </summary>
        Public Function CheckConnection() As Boolean
            Dim status As New StatusVerifyStep

            Try
                status.CurrentStep = VerifySteps.Connection
                status.Status = StatusStepType._Waiting
                status.Message = "Revisando conexión."
                SetRequirementStatus(status)

                Dim ok As Boolean
                Dim mssg As String = String.Empty

                ok = CLS_ProductsProcess.IsConectedToInternet()
                mssg = IIf(ok, "OK", "El equipo no esta conectado a internet. Favor de verificar su conexion y que esta tenga acceso a internet.")
                ' Starts the combined result fresh, so CheckConnection must run first for the
                ' later checks to accumulate correctly.
                verifyOK = ok

                With status
                    .Status = If(ok = True, StatusStepType._Completed, StatusStepType._Error)
                    .Message = mssg
                End With
                SetRequirementStatus(status)
                Return True

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.Connection
                    .Message = $"No se pudo validar el requerimiento: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Treats a successful read of the startup folder's access control list as permission; any
        ''' exception while reading it counts as no permission. Like the other checks, it returns
        ''' True once it has reported.
        ''' </summary>
        Public Function DiskPermission() As Boolean
            Dim status As New StatusVerifyStep

            Try
                status.CurrentStep = VerifySteps.PermissionFolder
                status.Status = StatusStepType._Waiting
                status.Message = "Revisando permiso a la carpeta."
                SetRequirementStatus(status)

                Dim ok As Boolean = False
                Dim mssg As String

                Try
                    System.IO.Directory.GetAccessControl(Application.StartupPath)
                    ok = True
                Catch ex As Exception
                    ok = False
                End Try

                mssg = IIf(ok, "OK", "No se tiene permisos de escritura en la ruta principal de instalación.")
                ' Keeps verifyOK False once an earlier check failed; otherwise takes this check's
                ' result.
                verifyOK = IIf(verifyOK = True, ok, verifyOK)

                With status
                    .Status = If(ok = True, StatusStepType._Completed, StatusStepType._Error)
                    .Message = mssg
                End With
                SetRequirementStatus(status)
                Return True

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.PermissionFolder
                    .Message = $"No se pudo validar el requerimiento: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Checks that the startup folder's drive has more than 1 GB free and compares the free
        ''' space with the estimated database backup size. A shortfall in backup space fails only
        ''' when the database is local; for a remote server it just adds advice to the message.
        ''' </summary>
        Public Function DiskSpace(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
            Dim status As New StatusVerifyStep

            Try
                status.CurrentStep = VerifySteps.AvaliableSpace
                status.Status = StatusStepType._Waiting
                status.Message = "Revisando cantidad de espacio disponible."
                SetRequirementStatus(status)

                ' No backup means no space is needed; backupSize stays 0 and the step is reported
                ' as completed.
                If Not doBackup Then
                    status.Status = StatusStepType._Completed
                    status.Message = "Validación omitida al no requerir respaldo."
                    SetRequirementStatus(status)
                    Return True
                End If


                If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then

                    Dim projectBAL = New CLS_Project

                    For Each item In ProjectList
                        ' CONFIG is reassigned for each project just before the size query, which
                        ' receives no project argument. Only projects with DoBackup add to the
                        ' total.
                        CONFIG = projectBAL.GetConnectionStringsObject(item)
                        If item.DoBackup Then
                            backupSize += CLS_ProductsProcess.CheckSizeBackupDB
                        End If
                    Next

                Else
                    ' Without a list, a single size query replaces backupSize instead of adding to
                    ' it.
                    backupSize = CLS_ProductsProcess.CheckSizeBackupDB
                End If


                ' Takes the first character of the startup path as the drive. Example:
                ' C:\Apps\Host gives C.
                Dim dis As String = Application.StartupPath.Substring(0, 1)
                Dim d As New DriveInfo(dis)

                Dim ok As Boolean = False
                Dim mssg As String = String.Empty
                If d.IsReady = True Then
                    ' Bytes divided by 1073741824 (1 GiB) and rounded into a Long. Example: 1.6
                    ' GiB becomes 2 and passes; 1.4 GiB becomes 1 and fails, because the test is
                    ' strictly greater than 1.
                    Dim l As Long = (d.AvailableFreeSpace / 1073741824)
                    If l > 1 Then ok = True Else mssg = "El equipo no cuenta con la memoria necesaria. Se recomienda tener al menos 1Gb disponible para un correcto funcionamiento."
                    ' Example: 5 GiB free against a backupSize of 8 fails for a local database,
                    ' while for a remote server ok stays True with only the advisory message.
                    If l < backupSize Then
                        If CLS_ProductsProcess.IsLocalDB Then
                            ok = False
                            mssg = $"El equipo no cuenta con la memoria necesaria para el respaldo de base de datos. Espacio requerido {backupSize} Gigabytes aprox."
                        Else
                            mssg = $"Considere tener al menos {backupSize} Gigabytes de espacio diponible en el servidor de base dedatos para los respaldos"
                        End If
                    End If
                End If

                verifyOK = IIf(verifyOK = True, ok, verifyOK)

                With status
                    .Status = If(ok = True, StatusStepType._Completed, StatusStepType._Error)
                    ' When the drive is not ready, ok stays False and the message is empty, so the
                    ' status is Error with the text OK.
                    .Message = If(String.IsNullOrEmpty(mssg), "OK", mssg)
                End With
                SetRequirementStatus(status)
                Return True

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.AvaliableSpace
                    .Message = $"No se pudo validar el requerimiento: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Without a list, checks backup permission once. With a list, sets each project's
        ''' BackupPermission in turn: projects with DoBackup False pass without a query. The loop
        ''' stops at the first project without permission, so later projects keep their earlier flag
        ''' value.
        ''' </summary>
        Public Function BackupPermission(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
            Dim status As New StatusVerifyStep

            Try
                status.CurrentStep = VerifySteps.BackupPermission
                status.Status = StatusStepType._Waiting
                status.Message = "Revisando permisivo de respaldo de BD."
                SetRequirementStatus(status)


                Dim mssg As String = String.Empty

                Dim Backupok As Boolean
                If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then

                    Dim projectBAL = New CLS_Project

                    For Each item In ProjectList
                        ' CONFIG is switched to this project before HasBackupPermission, which
                        ' takes no project argument.
                        CONFIG = projectBAL.GetConnectionStringsObject(item)
                        If Not item.DoBackup Then
                            Backupok = True
                        Else
                            Backupok = CLS_ProductsProcess.HasBackupPermission()
                        End If
                        item.BackupPermission = Backupok
                        If Not item.BackupPermission Then Exit For
                    Next
                Else
                    Backupok = CLS_ProductsProcess.HasBackupPermission()
                End If


                ' With an empty list this reports the result of the global query; with a list it
                ' reports the last project checked.
                mssg = IIf(Backupok, "OK", "El usuario actual no tiene permisos para respaldar la Base de datos. Poder realizar un respaldo permite la restauracion del sitema en caso de un error.")
                verifyOK = IIf(verifyOK = True, Backupok, verifyOK)

                With status
                    .Status = If(Backupok = True, StatusStepType._Completed, StatusStepType._Error)
                    .Message = mssg
                End With
                SetRequirementStatus(status)
                Return True

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.BackupPermission
                    .Message = $"No se pudo validar el requerimiento: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Looks up the target version's rules. Every InstallDependence rule must name a satellite
        ''' already registered, comparing ProgramCode without regard to case or surrounding spaces.
        ''' When several are missing, the message and ProductName name only the last one. If the
        ''' name or version is Nothing, CheckOK keeps its default False and the status is Error with
        ''' an empty message.
        ''' </summary>
        Public Function CheckRulesDependencia(SatelliteName As String, NewVersion As String) As Boolean
            Dim status As New StatusVerifyStep
            Try

                status.CurrentStep = VerifySteps.Dependence
                status.Status = StatusStepType._Waiting
                status.Message = "Revisando si depende otro producto."
                SetRequirementStatus(status)

                Dim CheckOK As Boolean
                Dim mssg As String = String.Empty
                Dim NameProductParameter As String = String.Empty

                If SatelliteName IsNot Nothing AndAlso NewVersion IsNot Nothing Then
                    ' Also stored on the instance, so a later step can reuse the rules without
                    ' another lookup.
                    Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                    CheckOK = True
                    mssg = "Ok"
                    If Me.InstalacionInfo IsNot Nothing AndAlso Me.InstalacionInfo.Reglas IsNot Nothing AndAlso Me.InstalacionInfo.Reglas.Any(Function(x) x.Accion = eAccion.InstallDependence) Then

                        ' Fetched only when a dependency rule exists, to avoid querying the
                        ' registered satellites otherwise.
                        Dim projectList = (New CLS_SatelliteBAL).GetSatellites

                        For x = 0 To Me.InstalacionInfo.Reglas.Length - 1
                            If Me.InstalacionInfo.Reglas(x).Accion = eAccion.InstallDependence AndAlso Not String.IsNullOrEmpty(Me.InstalacionInfo.Reglas(x).Parametros) Then

                                Dim SateliteINFO = projectList.Find(Function(y) y.ProgramCode.ToUpper() = Me.InstalacionInfo.Reglas(x).Parametros.ToUpper().Trim())
                                If SateliteINFO Is Nothing Then 'el satelite no se encuentra instalado
                                    CheckOK = False
                                    mssg = $"{vbNewLine}Para poder instalar {SatelliteName}, primero necesita tener instalado {Me.InstalacionInfo.Reglas(x).Parametros.Trim()}.{vbNewLine}¿Desea instalar {Me.InstalacionInfo.Reglas(x).Parametros.Trim()}?"
                                    NameProductParameter = Me.InstalacionInfo.Reglas(x).Parametros.Trim()
                                End If
                            End If
                        Next
                    End If
                End If

                mssg = IIf(CheckOK, mssg, mssg)
                verifyOK = IIf(verifyOK = True, CheckOK, verifyOK)

                Dim ss As New CLS_Processes
                With status
                    .Status = If(CheckOK = True, StatusStepType._Completed, StatusStepType._Error)
                    .Message = mssg
                    ' Carries the missing product's name to the receiver of PROGRESS_REQUIREMENT;
                    ' it is empty when every dependency is installed.
                    .ProductName = NameProductParameter
                End With
                SetRequirementStatus(status)
                Return True

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.Dependence
                    .Message = $"No se pudo validar el requerimiento: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Offers to install a missing dependency in a modal dialog. On acceptance it registers
        ''' that product and reloads a download control, then shows the calling form again and
        ''' restarts its requirement check on a new thread. It returns the dialog's result; a
        ''' Nothing project or name, or an exception, ends without a value and so yields False.
        ''' </summary>
        Public Function InstallDependency(ByVal ProyectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, ByVal NameProduct As String, ByVal NameForm As Object, ByVal processToPerform As Boolean) As Boolean
            Dim status As New StatusVerifyStep

            Try

                If ProyectInfo IsNot Nothing AndAlso NameProduct IsNot Nothing Then
                    Dim bl As New CLS_ProductsProcess
                    ' Takes the first product available for the project whose name equals
                    ' NameProduct.
                    Dim ProductInfo As CLS_ProductoSatelliteInfo = CLS_ProductsProcess.GetProducts(ProyectInfo).Find(Function(x) x.Name = NameProduct)
                    Dim response As Boolean = False
                    If ProductInfo IsNot Nothing Then

                        ' The dialog is modal, so F.Result is read only after the user closes it;
                        ' Using disposes it afterwards.
                        Using F As New Forms.xCNC270010
                            F.SatelliteName = ProductInfo.Name
                            F.SatelliteVersion = ProductInfo.Version
                            F.ProyectName = ProyectInfo
                            F.NameForm = F
                            F.EnableForm = True
                            F.ShowDialog()
                            response = F.Result
                        End Using
                        If response Then
                            ' Registers the dependency at the version offered, before any
                            ' download, so later dependency checks find it.
                            Dim businessRegis = New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                            businessRegis.RegisterSatellite(ProductInfo.Name, ProductInfo.Version)

                            Dim ucDw = New Controls.DownloadSatellitesXtraUserControl
                            ucDw.LoadData()
                        End If

                        ' NameForm is typed Object, so Show and VerificationRequirement are
                        ' late-bound calls and the form must expose both. This runs whether or not
                        ' the user accepted.
                        NameForm.Show()

                        ' Replaces this instance's CallBack, so later status events from this
                        ' object go to the new callback.
                        CallBack = New PROCNASA.BackgroundTask.CLS_BackgroundCallBack
                        CallBack.RunMethod(New Thread(Sub() NameForm.VerificationRequirement()))
                    End If
                    Return response

                End If

            Catch ex As Exception
                With status
                    .CurrentStep = VerifySteps.Dependence
                    .Message = $"InstallDependency: [{ex.Message}]"
                    .Status = StatusStepType._Error
                End With
                SetRequirementStatus(status)
            End Try

        End Function

#End Region

#Region "BUSQUEDA DE ARCHIVOS"

        ''' <summary>
        ''' Confirms internet access, fetches the installation record for SatelliteName at
        ''' NewVersion, and requires a download URL. Progress goes 0, 40, 80, 100. A record with a
        ''' bulletin first sends a BOLETIN event with its text and whether a bulletin URL exists.
        ''' Errors report Error status and return False.
        ''' </summary>
        Public Function FindSatellite(CompleteInstall As Boolean) As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.SearchSatellite,
                .Status = StatusStepType._Waiting,
                .ProgressAmount = 0,
                .Message = "Buscando satelite..."
            }

            Try
                SetProgressStatus(status, "Buscando producto...")

                ' Checked before the lookup so an offline machine fails fast with a clear message.
                If Not CLS_ProductsProcess.IsConectedToInternet() Then Throw New Exception("No se ha establecido conexión con www.updates.example")
                status.ProgressAmount = 40
                SetProgressStatus(status)

                'Se ha añadido una version más y deberá considerar la lista: La versión que se actualiza y en la que se actualiza.
                InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                status.ProgressAmount = 80
                SetProgressStatus(status)

                ' A record without URLDescarga cannot be downloaded, so it is treated the same as
                ' no record.
                If InstalacionInfo Is Nothing OrElse String.IsNullOrEmpty(InstalacionInfo.URLDescarga) Then Throw New Exception("No se pudo recuperar la información del producto a descargar.")
                If Not String.IsNullOrEmpty(InstalacionInfo.Boletin) Then
                    CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "BOLETIN", .StrValue = SatelliteName, .MssgGral = $"Boletin: {vbNewLine}{InstalacionInfo.Boletin}", .BoolValue = If(String.IsNullOrEmpty(InstalacionInfo.URLBoletin), False, True)})
                End If

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Búsqueda finalizada"
                SetProgressStatus(status, "Búsqueda finalizada")

                ' With CompleteInstall False the function reaches its end without a Return, which
                ' in VB yields False.
                If CompleteInstall Then Return True

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                Return False
            End Try
        End Function

#End Region

#Region "DESCARGA DE NUEVA VERSION"

        ''' <summary>
        ''' Reuses an existing non-empty zip; otherwise downloads it with WebClient and waits for
        ''' completion. Either way the file must open as a zip to count as success. Any failure or
        ''' exception goes to tryReDownload, which deletes the file and calls this method again.
        ''' </summary>
        Public Function DownloadVersion() As Boolean
            Try
                Dim status As New StatusStep With {
                    .CurrentStep = StepTypeUpdate.DownloadSatellite,
                    .Status = StatusStepType._Processing,
                    .ProgressAmount = 0,
                    .Message = String.Empty
                }
                ' The message shows the retry number from the second attempt on.
                status.Message = If(NumIntentos = 1, "Descargando...", $"Reintento {NumIntentos}...")
                SetProgressStatus(status, "Descargando producto...")

                ' The folder is created so DownloadFileAsync has a valid target directory.
                If Not System.IO.Directory.Exists(PathFiles.DownloadFullFolderName) Then
                    System.IO.Directory.CreateDirectory(PathFiles.DownloadFullFolderName)
                End If

                Dim success = False

                ' A leftover zip from an earlier run is reused without network access, which
                ' DeleteZip supports by keeping the newest zip per product.
                If System.IO.File.Exists(PathFiles.DownloadFullFileName) AndAlso New FileInfo(PathFiles.DownloadFullFileName).Length > 0 Then
                    success = True
                Else
                    ' A zero-length leftover is removed so the download starts on a clean file.
                    If System.IO.File.Exists(PathFiles.DownloadFullFileName) Then System.IO.File.Delete(PathFiles.DownloadFullFileName)
                    Dim client = New WebClient

                    ' Progress events report the download percentage, and the completion event
                    ' releases the wait below.
                    AddHandler client.DownloadProgressChanged, New DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)
                    AddHandler client.DownloadFileCompleted, New System.ComponentModel.AsyncCompletedEventHandler(AddressOf DownloadFileCompleted)

                    client.Credentials = New System.Net.NetworkCredential("<DOWNLOAD_USER>", "<DOWNLOAD_PASSWORD>")
                    ' Reset first, so a signal left from an earlier download on this instance
                    ' cannot end the wait early.
                    completeEvent.Reset()
                    client.DownloadFileAsync(New System.Uri(InstalacionInfo.URLDescarga), PathFiles.DownloadFullFileName)
                    ' Blocks the calling thread until DownloadFileCompleted sets the event, which
                    ' happens on success, error or cancel alike. WebClient raises that event
                    ' through the synchronization context captured at the call, so this step
                    ' belongs on a worker thread.
                    completeEvent.Wait()
                    client.Dispose()
                End If


                Try
                    ' Opening the archive is the integrity test: a partial or non-zip download
                    ' throws and counts as failure.
                    Using z = ZipFile.Read(PathFiles.DownloadFullFileName)
                    End Using
                    success = True
                Catch
                    success = False
                End Try

                If success Then
                    status.Status = StatusStepType._Completed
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
        ''' Example trace: attempt 1 fails with NumIntentos 1, which becomes 2; this repeats until
        ''' attempt 6 fails with NumIntentos 6, which is above 5. That gives six attempts with
        ''' 3-second pauses, each retry nested inside the previous call.
        ''' </summary>
        Private Function tryReDownload() As Boolean
            Try
                If NumIntentos <= 5 Then
                    NumIntentos += 1
                    Thread.Sleep(3000)
                    If System.IO.File.Exists(PathFiles.DownloadFullFileName) Then
                        System.IO.File.Delete(PathFiles.DownloadFullFileName)
                    End If
                    Return DownloadVersion()
                Else
                    ' After the last attempt it only reports the error; the function then ends
                    ' without a Return and yields False, so the caller's pipeline stops.
                    IsProcessing = False
                    Dim status As New StatusStep With {
                        .CurrentStep = StepTypeUpdate.DownloadSatellite,
                        .Status = StatusStepType._Error,
                        .ProgressAmount = 0,
                        .Message = "[Error en la descarga...]"
                    }
                    SetProgressStatus(status, $"Error al descargar el producto <{SatelliteName}>")
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message) 'Evitar eventos no controlados porque la descarga finalizó antes del reintento.
            End Try
        End Function
        ''' <summary>
        ''' Forwards WebClient's percentage as a Processing status.
        ''' </summary>
        Private Sub DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
            Try
                Dim status = New StatusStep With {
                   .CurrentStep = StepTypeUpdate.DownloadSatellite,
                   .Status = StatusStepType._Processing,
                   .ProgressAmount = e.ProgressPercentage
               }
                SetProgressStatus(status)
            Catch ex As Exception
                Console.WriteLine(ex.Message) 'Evitar eventos no controlados porque la descarga finalizó antes del reintento.
            End Try
        End Sub
        ''' <summary>
        ''' Signals the wait in DownloadVersion for every completion: success, failure or
        ''' cancellation.
        ''' </summary>
        Private Sub DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
            completeEvent.Set()
        End Sub

#End Region

#Region "CERRAR PROGRAMAS"
        ''' <summary>
        ''' Finds running copies of the satellite that start from the program folder and asks the
        ''' user, in a modal message box, to close them. OK kills each one and waits for it to exit;
        ''' Cancel throws. On error it runs ReverseStep for KillProcess, which only marks the
        ''' download and search steps as reverted.
        ''' </summary>
        Public Function KillProcess() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.KillProcess,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }
            Try
                SetProgressStatus(status, "Finalizando procesos...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                Dim onRuning As List(Of Process) = GetRunningSatellite()

                ' The question is skipped when nothing is running, so unattended updates only stop
                ' here when a copy is open.
                If onRuning IsNot Nothing AndAlso onRuning.Count > 0 Then
                    If System.Windows.Forms.MessageBox.Show($"Es necesario cerrar el programa <{SatelliteName}.exe>, No podrá  utilizar este programa hasta concluir la actualización.{Environment.NewLine}Presione ""Aceptar"" para cerrar el programa <{SatelliteName}.exe> y continuar con la actualización.{Environment.NewLine}Presione Cancelar para detener el proceso de actualización.",
                                     "Confirmación",
                                     MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.OK Then
                        For Each myProcess In onRuning
                            myProcess.Kill()
                            ' Waiting for exit matters because the later backup and move steps
                            ' touch the executable's files.
                            myProcess.WaitForExit()
                        Next
                    Else
                        Throw New Exception("Cancelado por Usuario")
                    End If
                End If

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Procesos finalizados"
                SetProgressStatus(status, status.Message)
                Return True

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                ReverseStep(StepTypeUpdate.KillProcess)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Matches processes by name on this machine, then keeps only those whose main module is
        ''' the executable in the program folder. Same-named programs elsewhere are never killed.
        ''' </summary>
        Private Function GetRunningSatellite() As List(Of Process)
            Dim retorno As New List(Of Process)
            Try

                Dim myProcesses As Process() =
                    Process.GetProcessesByName(SatelliteName, Environment.MachineName)

                If myProcesses IsNot Nothing AndAlso myProcesses.Length > 0 Then
                    ' Normalized with GetFullPath and compared without regard to case, so
                    ' differences in casing or relative segments do not hide a match.
                    Dim ExpectedPath As String = System.IO.Path.GetFullPath(IO.Path.Combine(PathFiles.MainPath, $"{SatelliteName}.exe"))
                    For Each myProcessItem As Process In myProcesses
                        Dim processPath As String
                        Try
                            ' Reading MainModule can throw for processes this user may not
                            ' inspect; those are skipped rather than ending the search.
                            processPath = System.IO.Path.GetFullPath(myProcessItem.MainModule.FileName)
                        Catch
                            Continue For
                        End Try
                        If processPath.Equals(ExpectedPath, StringComparison.OrdinalIgnoreCase) Then
                            retorno.Add(myProcessItem)
                        End If
                    Next
                End If

            Catch ex As Exception
                Throw New Exception($"GetRunningSatelite: {ex.Message}")
            End Try
            Return retorno
        End Function
#End Region

#Region "BACKUP DE VERSION ANTERIOR"
        ''' <summary>
        ''' Copies the current files that belong to the old version into the per-satellite backup
        ''' folder. A file counts when its name appears, ignoring case, in the old version's file
        ''' list. Originals stay in place until MoveFiles replaces them. If the old version has no
        ''' file list, nothing is copied, yet the step completes.
        ''' </summary>
        Public Function BackCurrentVersion() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.BackupFiles,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }

            Try
                SetProgressStatus(status, "Respaldando archivos de versión previa...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")
                If Not System.IO.Directory.Exists(PathFiles.BackupSatelliteFullFolderName) Then
                    System.IO.Directory.CreateDirectory(PathFiles.BackupSatelliteFullFolderName)
                End If

                Dim executable As New DirectoryInfo(PathFiles.MainPath)

                ' Only top-level files are considered; subfolders of the program folder are not
                ' backed up.
                Dim allFiles() As FileInfo = executable.GetFiles
                ' Looked up for OldVersion so the backup covers what was installed, not what is
                ' coming.
                Dim InstallationInfoOld = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, OldVersion)
                Dim ValidFileNames As New List(Of FileInfo)

                If InstallationInfoOld IsNot Nothing AndAlso InstallationInfoOld.Archivos IsNot Nothing AndAlso InstallationInfoOld.Archivos.Length > 0 Then
                    For Each FileExecuteInfo As FileInfo In allFiles
                        Dim FilteredFiles As CLS_ArchivoInfo() = InstallationInfoOld.Archivos.Where(Function(x) x.Nombre.Equals(FileExecuteInfo.Name, StringComparison.OrdinalIgnoreCase)).ToArray

                        If FilteredFiles IsNot Nothing AndAlso FilteredFiles.Length > 0 Then
                            ValidFileNames.Add(FileExecuteInfo)
                        End If
                    Next
                End If

                ' Example: 3 files give 33.33 per file, so progress reads 33, 67 and 100. Math.Max
                ' avoids dividing by zero when no file matches.
                Dim percentaje As Double = 100 / Math.Max(1, ValidFileNames.Count)
                Dim currentProgress As Object = 0

                For Each m As FileInfo In ValidFileNames
                    CopyFileToDirectory(m.FullName, PathFiles.BackupSatelliteFullFolderName)
                    currentProgress += percentaje
                    status.Status = StatusStepType._Processing
                    status.ProgressAmount = Integer.Parse(Math.Round(currentProgress))
                    status.Message = $"Copiando ""{m.Name}"""
                    SetProgressStatus(status)
                Next

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Respaldo finalizado"
                SetProgressStatus(status, status.Message)
                Return True

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                ReverseStep(StepTypeUpdate.BackupFiles)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Copies a file into a directory, creating the directory and replacing any existing file
        ''' there. Nothing happens when the source is missing, the directory is empty text, or
        ''' source and target are the same path.
        ''' </summary>
        Private Sub CopyFileToDirectory(FileName As String, _Directory As String)
            If Not String.IsNullOrEmpty(_Directory) AndAlso System.IO.File.Exists(FileName) Then
                Dim FileInfo As FileInfo
                FileInfo = New FileInfo(FileName)
                If Not System.IO.Directory.Exists(_Directory) Then
                    System.IO.Directory.CreateDirectory(_Directory)
                End If
                Dim targetFile = System.IO.Path.Combine(_Directory, FileInfo.Name)

                If String.Compare(FileName, targetFile, True) <> 0 Then
                    If System.IO.File.Exists(targetFile) Then System.IO.File.Delete(targetFile)
                    System.IO.File.Copy(FileName, targetFile)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Moves a file into a directory and returns True only when the move happened. When the
        ''' target exists and DeleteExistFile is False, the source is left or, with
        ''' DeleteUnmovedFiles, deleted, and False is returned. A missing source or identical paths
        ''' also end without a Return, giving False.
        ''' </summary>
        Private Function MoveFileToDirectory(
                FileName As String,
                _Directory As String,
                Optional DeleteUnmovedFiles As Boolean = False,
                Optional DeleteExistFile As Boolean = False
            ) As Boolean

            If Not String.IsNullOrEmpty(_Directory) AndAlso System.IO.File.Exists(FileName) Then
                Dim FileInfo = New FileInfo(FileName)
                If Not System.IO.Directory.Exists(_Directory) Then
                    System.IO.Directory.CreateDirectory(_Directory)
                End If
                Dim targetFile = System.IO.Path.Combine(_Directory, FileInfo.Name)

                If String.Compare(FileName, targetFile, True) <> 0 Then
                    ' Deleting first lets the move replace an existing file. File.Delete does not
                    ' throw for a missing file.
                    If DeleteExistFile Then System.IO.File.Delete(targetFile)
                    If Not System.IO.File.Exists(targetFile) Then
                        System.IO.File.Move(FileName, targetFile)
                        Return True
                    Else
                        If DeleteUnmovedFiles Then System.IO.File.Delete(FileName)
                        Return False
                    End If
                End If
            End If
        End Function
#End Region

#Region "COMPRIMIR ARCHIVOS RESPALDADOS"
        ''' <summary>
        ''' Zips the per-satellite backup folder into the old-version backup zip and deletes the
        ''' folder. An existing zip of that name is kept, and the new one gets a time suffix.
        ''' unZipBackup later takes the newest zip with the same prefix, so both names restore
        ''' correctly.
        ''' </summary>
        Public Function CompressBackupFiles() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.CompressFiles,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }

            Try
                SetProgressStatus(status, "Comprimiendo archivos respaldados...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                Dim newZipFileName As String = PathFiles.BackupFullFileName
                If System.IO.File.Exists(PathFiles.BackupFullFileName) Then
                    ' Appends _yyMMddhhmm before .zip. The hour is in 12-hour form, so two backups
                    ' in the same minute, or twelve hours apart at the same clock minute, get the
                    ' same name.
                    newZipFileName = $"{PathFiles.BackupFullFileName.Replace(".zip", "")}_{Date.Now.ToString("yyMMddhhmm")}.zip"
                End If

                ' If even the suffixed name exists, nothing is zipped and the folder stays, yet
                ' the step still completes.
                If Not System.IO.File.Exists(newZipFileName) Then
                    Using zip As ZipFile = New ZipFile()
                        AddHandler zip.SaveProgress, AddressOf ZipProgress

                        ' Adds the folder's contents for the backup zip, the same contents that
                        ' unZipBackup extracts back into this folder.
                        zip.AddDirectory(PathFiles.BackupSatelliteFullFolderName)
                        zip.Save(newZipFileName)
                    End Using

                    Try 'Es posible que al crear el archivo zip, quede en uso y no sea posible eliminar el directorio
                        Dim di As New System.IO.DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)
                        di.Delete(True)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                End If

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Compresión finalizada"
                SetProgressStatus(status, status.Message)
                Return True


            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                ReverseStep(StepTypeUpdate.CompressFiles)
                Return False
            End Try

        End Function
        Private Sub ZipProgress(sender As Object, e As Ionic.Zip.SaveProgressEventArgs)
            If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then
                ' Whole-number percentage of entries written. Example: 1 of 3 gives 33.33, stored
                ' as 33.
                Dim ProgressPercentage As Integer = (e.EntriesSaved * 100) / e.EntriesTotal
                Dim status As New StatusStep With {
                   .CurrentStep = StepTypeUpdate.CompressFiles,
                   .Status = StatusStepType._Processing,
                   .ProgressAmount = ProgressPercentage,
                   .Message = $"Comprimiendo ""{If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName)}"""
               }
                SetProgressStatus(status)
            End If
        End Sub
#End Region

#Region "RESPALDO DE BD"

        ''' <summary>
        ''' With DoBackup True, requires ProyectInfo, checks the project's database connections, and
        ''' backs up the project when BackupCanBeDone accepts its server, credentials and database
        ''' names. When that check returns False the backup is skipped and the step still reports
        ''' success. With DoBackup False it completes with the omitted message.
        ''' </summary>
        Public Function BackupDB(DoBackup As Boolean) As Boolean

            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.BackupDB,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }

            Try
                SetProgressStatus(status, String.Format("Respaldando bases de datos..."))

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                If DoBackup Then
                    If ProyectInfo Is Nothing Then Throw New Exception("No se recibió correctamente la información del proyecto")
                    Dim projBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    Dim config As CLS_Config99

                    Try
                        status.ProgressAmount = 10
                        status.Message = "Verificando la conectividad con el proyecto."
                        SetProgressStatus(status)

                        ' Any connection error is replaced by a fixed message, so the original
                        ' cause does not reach the UI.
                        projBAL.VerifyConnectionToProjectDatabases(ProyectInfo)
                    Catch exBackup As Exception
                        Throw New Exception("No fue posible conectarse a las bases de datos de este proyecto, por el momento no es posible realizar el respaldo.")
                    End Try

                    ' The connection-strings object built from the project is what BackupProject
                    ' receives.
                    config = projBAL.GetConnectionStringsObject(ProyectInfo)
                    If projBAL.BackupCanBeDone(ProyectInfo.PasswordServer, ProyectInfo.PasswordUser, ProyectInfo.PasswordPassword, ProyectInfo.EbookDatabase, ProyectInfo.PasswordDatabase, ProyectInfo.EstuderDatabase) Then
                        status.ProgressAmount = 20
                        status.Message = "Respaldando BD del proyecto..."
                        SetProgressStatus(status)
                        projBAL.BackupProject(config)
                    End If
                End If

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = $"BD Respaldado correctamente."
                If Not DoBackup Then
                    status.Message = $"OK - Respaldo omitido."
                End If

                SetProgressStatus(status, status.Message)
                Return True

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)

                ' Update runs, with ProcessToPerform False, unwind through ReverseStep and restore
                ' the file backup. Install runs unwind through ReverseStepInstall and only remove
                ' placed files.
                If ProcessToPerform = 0 Then
                    ReverseStep(StepTypeUpdate.BackupDB)
                Else
                    ReverseStepInstall(StepTypeUpdate.BackupDB)
                End If
                Return False
            End Try
        End Function

#End Region

#Region "DESCOMPRIMIR ARCHIVOS DE NUEVA VERSIÓN"

        ''' <summary>
        ''' Extracts the downloaded zip into the satellite's extraction folder, silently overwriting
        ''' files left from earlier runs, and reports per-entry progress. A missing zip or
        ''' extraction error reports Error and runs the rollback chain chosen by ProcessToPerform.
        ''' </summary>
        Public Function unZipFile() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.UnzipSatellite,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }

            Try
                SetProgressStatus(status, "Descomprimiendo archivos de la nueva versión...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")
                If Not System.IO.File.Exists(PathFiles.DownloadFullFileName) Then Throw New Exception("No se encontró el archivo zip descargado.")

                Using zip As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)
                    AddHandler zip.ExtractProgress, AddressOf ExtractProgress
                    ' Overwriting keeps a retried run from failing on files left in the extraction
                    ' folder by an earlier attempt.
                    zip.ExtractAll(PathFiles.UncompressedFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                    zip.Dispose()
                End Using

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Archivos descomprimidos"
                SetProgressStatus(status, status.Message)
                Return True

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                If ProcessToPerform = 0 Then
                    ReverseStep(StepTypeUpdate.UnzipSatellite)
                Else
                    ReverseStepInstall(StepTypeUpdate.UnzipSatellite)
                End If
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Whole-number percentage of entries extracted. Example: 2 of 8 gives 25.
        ''' </summary>
        Private Sub ExtractProgress(sender As Object, e As ExtractProgressEventArgs)
            If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                Dim ProgressPercentage As Integer = (e.EntriesExtracted * 100) / e.EntriesTotal
                Dim status As New StatusStep With {
                   .CurrentStep = StepTypeUpdate.UnzipSatellite,
                   .Status = StatusStepType._Processing,
                   .ProgressAmount = ProgressPercentage,
                   .Message = $"Descomprimiendo ""{If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName)}"""
               }
                SetProgressStatus(status)
            End If
        End Sub
#End Region

#Region "MOVER ARCHIVOS A SU UBICACION"

        ''' <summary>
        ''' Moves the extracted top-level files into the program folder, then any subfolders whose
        ''' target does not exist yet. Every item actually moved is recorded in listFiles for
        ''' rollback. Progress runs 0 to 100 once for files and again for folders.
        ''' </summary>
        Public Function MoveFiles() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.MoveFiles,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = "Moviendo archivos..."
            }

            Try
                SetProgressStatus(status, "Moviendo archivos...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

                Dim folder As New DirectoryInfo(PathFiles.UncompressedFullFolderName)
                ' Only top-level files of the extraction folder are moved; subfolders go through
                ' the folder loop below.
                Dim files() As FileInfo = folder.GetFiles
                Dim percentaje As Double = 100 / Math.Max(1, files.Count)
                Dim currentProgress As Double = 0
                Dim replaceFile As Boolean

                For Each f As FileInfo In files
                    ' Skips a zip named after the satellite itself if the archive contains one.
                    If f.Name <> SatelliteName & ".zip" Then
                        ' Executables, by a case-sensitive ".exe" extension, always replace the
                        ' installed copy. Other files replace it only when the installation record
                        ' marks them with Replace.
                        replaceFile = If(f.Extension = ".exe", True, IsConfiguredToReplaceFile(f.Name))
                        ' With DeleteUnmovedFiles True, a file that may not replace an existing
                        ' one is deleted from the extraction folder and not recorded, so the
                        ' installed copy stays.
                        If MoveFileToDirectory(f.FullName, PathFiles.MainPath, True, replaceFile) Then
                            listFiles.Add(f.Name)
                        End If
                    End If

                    currentProgress += percentaje
                    status.Status = StatusStepType._Processing
                    status.ProgressAmount = Math.Round(currentProgress)
                    status.Message = $"Moviendo ""{f.Name}"""
                    SetProgressStatus(status, status.Message)
                Next

                Dim folders() As System.IO.DirectoryInfo = folder.GetDirectories
                ' Progress restarts at 0 for the folder pass. Example: 4 folders give 25 per
                ' folder.
                percentaje = 100 / Math.Max(1, folders.Count)
                currentProgress = 0
                For Each dir As System.IO.DirectoryInfo In folders
                    Dim targetFolder = PathFiles.MainPath & "\" & dir.Name
                    ' An existing folder is never merged or replaced; its extracted copy stays
                    ' behind until DeleteZip clears the extraction folders.
                    If Not System.IO.Directory.Exists(targetFolder) Then
                        FileIO.FileSystem.MoveDirectory(dir.FullName, targetFolder)
                        listFiles.Add(dir.Name)
                    End If

                    currentProgress += percentaje
                    status.Status = StatusStepType._Processing
                    status.ProgressAmount = Math.Round(currentProgress)
                    status.Message = $"Moviendo ""{dir.Name}"""
                    SetProgressStatus(status, status.Message)
                Next

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Movimiento Finalizado"
                SetProgressStatus(status, status.Message)
                Return True


            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                If ProcessToPerform = 0 Then
                    ReverseStep(StepTypeUpdate.MoveFiles)
                Else
                    ReverseStepInstall(StepTypeUpdate.MoveFiles)
                End If
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Looks up the file in the installation record by exact, case-sensitive name. A missing
        ''' record or entry means do not replace.
        ''' </summary>
        Private Function IsConfiguredToReplaceFile(name As String) As Boolean
            Dim _file As CLS_ArchivoInfo = Nothing

            If InstalacionInfo IsNot Nothing AndAlso InstalacionInfo.Archivos IsNot Nothing AndAlso InstalacionInfo.Archivos.Length > 0 Then
                _file = InstalacionInfo.Archivos.FirstOrDefault(Function(x) x.Nombre = name)
            End If
            Return If(IsNothing(_file), False, _file.Replace)
        End Function

#End Region

#Region "EJECUTAR PROCESOS DE CHK"

        ''' <summary>
        ''' Runs the version's CHK rules against the project database after checking connectivity.
        ''' It first compares the new version with the installed one, taken from the product entity
        ''' for the main product or from the satellite registry otherwise, and does nothing when
        ''' they are equal. Each rule is skipped, verified in process, or run as an external program
        ''' that reports over a named pipe. Any error runs the rollback chain chosen by
        ''' ProcessToPerform.
        ''' </summary>
        Public Function ExecuteCHK() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.CHK,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = String.Empty
            }

            Try

                SetProgressStatus(status, "Actualizando bases de datos...")

                If isCancelled Then Throw New Exception("Proceso cancelado por el usuario.")

#Region "Ejecución"

                Dim newProcess As New ProcessStartInfo
                ' Fetched only when no record was passed in, as happens when
                ' UpdateSatellite(ProjectInfo) finds no matching entry in Installations.
                If InstalacionInfo Is Nothing Then
                    'Obtener información del producto
                    InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)

                End If

                ' A version without any CHK rule is treated as an error, because this step exists
                ' to run them.
                If InstalacionInfo.Reglas IsNot Nothing AndAlso InstalacionInfo.Reglas.Any(Function(x) x.Accion = eAccion.CHK) Then
                    'Do nothing
                Else
                    Throw New Exception("No se especificó el CHK a correr en la información de la actualzación.")
                End If


                Try
                    Call (New CLS_Project).VerifyConnectionToProjectDatabases(ProyectInfo)
                Catch ex As Exception
                    Throw New Exception("No fue posible conectarse a las bases de datos de este proyecto, por el momento no es posible realizar la actualización.")
                End Try


                Dim vNew As New Version(InstalacionInfo.Version)
                Dim vCurrent As Version

                If SatelliteName = "Minetra" Then
                    Dim ProductInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo).GetEntityObject()
                    If ProductInfo Is Nothing Then
                        ProductInfo = New CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo
                        ProductInfo.EstuderVersion = "0.0.0.0"
                    End If
                    vCurrent = New Version(ProductInfo.EstuderVersion)
                Else
                    Dim satelliteInfo = (New CLS_SatelliteBAL).GetSatellite(SatelliteName)
                    If satelliteInfo Is Nothing Then
                        satelliteInfo = New CLS_SatelliteInfo()
                        satelliteInfo.Version = "0.0.0.0"
                    End If
                    vCurrent = New Version(satelliteInfo.Version)
                End If

                ' Returns without sending a Completed status, so the UI keeps the Processing
                ' status sent at the start.
                If vCurrent = vNew Then Return True

                For Each objCHKS In InstalacionInfo.Reglas
                    If objCHKS.Accion = eAccion.CHK Then

                        ' Cuts the parameter text just after ".exe". Example: "Tool.exe /f
                        ' data.sql &USR &PSS" gives Tool.exe, and the rest becomes the arguments
                        ' below.
                        Dim executableName As String = objCHKS.Parametros.Substring(0, objCHKS.Parametros.IndexOf(".exe") + 4)

                        ' A rule whose parameter is exactly SKIP, after trimming, is only
                        ' reported, and the loop goes on.
                        If objCHKS.Parametros.Trim.Equals("SKIP") Then
                            status.Status = StatusStepType._Processing
                            status.ProgressAmount = 0
                            status.Message = $"Verificacion de tablas de {InstalacionInfo.Producto} no se ejecuto, posiblemente se requerira la futura ejecucion manual."
                            SetProgressStatus(status, status.Message)
                        Else
                            ' This executable name is handled in process by VerifyProjectDatabases
                            ' instead of starting an external program.
                            If executableName.Equals("CHK_NET.exe") Then

                                Dim bal As New MINETRA.Chk_Net.BusinessLayer.CLS_Project
                                Dim temporalMessage As String = ""
                                Dim verified As Boolean
                                ' Retries for as long as the user answers Yes. temporalMessage
                                ' keeps the last error, and a failure after the user answers No is
                                ' thrown with it.
                                Do
                                    Try
                                        verified = bal.VerifyProjectDatabases(ProyectInfo)
                                    Catch ex As Exception
                                        temporalMessage = ex.Message
                                    End Try

                                    If verified Then Exit Do

                                Loop While MessageBox.Show($"El proceso de verificación no se completó, ¿Desea volver a intentar desde el paso en el que se interrumpió?{vbNewLine}{vbNewLine}El Error: {temporalMessage}", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                                If Not verified Then Throw New Exception($"El proceso de verificación no se completó. {temporalMessage}")

                            Else

                                ' Arguments are the parameter text without the executable name.
                                ' The &USR and &PSS placeholders are replaced below with the login
                                ' and password of the user found here.
                                Dim chkFileName As String = objCHKS.Parametros.Replace(executableName, "").Trim
                                Dim chkUSER As String = "LORVAVEX"
                                Dim chkPW As String = "XXXX"

                                ' Looks for a fixed login first and falls back to the first user.
                                ' Null fields keep the literal defaults set just above.
                                gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
                                If gUsuario Is Nothing Then gUsuario = PROCNASA.Classes.CLS_USUARIO.GetFirstUser()

                                If gUsuario.Login IsNot Nothing Then chkUSER = gUsuario.Login
                                If gUsuario.Password IsNot Nothing Then chkPW = gUsuario.Password

                                chkFileName = chkFileName.Replace("&USR", chkUSER)
                                chkFileName = chkFileName.Replace("&PSS", chkPW)

                                Dim pr As New Process()

                                Using pr

                                    ' The executable is resolved in the program folder, while the
                                    ' working directory is the process's current directory.
                                    newProcess.FileName = New FileInfo($"{PathFiles.MainPath}\{executableName}").ToString
                                    newProcess.WorkingDirectory = Environment.CurrentDirectory
                                    newProcess.Arguments = chkFileName

                                    pr.StartInfo = newProcess
                                    pr.StartInfo.UseShellExecute = False
                                    ' UseShellExecute must be False for RedirectStandardOutput to
                                    ' be allowed.
                                    pr.StartInfo.RedirectStandardOutput = True

                                    pr.Start()

                                    Dim tokenSource As New System.Threading.CancellationTokenSource
                                    Dim token As System.Threading.CancellationToken = tokenSource.Token
                                    Dim chkTask As Task = Nothing

                                    Try

                                        ' The server allows a single instance in message mode
                                        ' under a fixed name, so only one such CHK run can wait on
                                        ' it at a time. The started program is expected to connect
                                        ' to it as a client.
                                        Using pipeline As New NamedPipeServerStream("ConnectionServer", PipeDirection.InOut, 1, PipeTransmissionMode.Message)
                                            'Task que pondra cuando tiempo se estara esperando al servidor, en este caso es de 10 segundos

                                            chkTask = Task.Factory.StartNew(Sub()
                                                                                ' Watchdog: after 10 seconds, unless the token was
                                                                                ' cancelled, FakeChk connects to this same pipe.
                                                                                ' That releases WaitForConnection when the CHK
                                                                                ' program never connects.
                                                                                Thread.Sleep(10000)
                                                                                If Not token.IsCancellationRequested Then
                                                                                    FakeChk()
                                                                                End If
                                                                            End Sub, token)

                                            'Espera a la conexión de los clientes
                                            pipeline.WaitForConnection()

                                            ' Cancelling after a connection stops the watchdog
                                            ' from making a second, unwanted connection.
                                            tokenSource.Cancel()

                                            'Si hay conexión con el CHK los mensajes se iran obternedo
                                            Dim mensaje As String = String.Empty
                                            Dim FullMessage As String = String.Empty
                                            ' A Byte array declared with upper bound 1024 holds
                                            ' 1025 bytes, and each Read fills at most that many.
                                            Dim buff As Object = New [Byte](1024) {}
                                            Dim contadorHilo As Int16 = 0

                                            'Ciclo que sera cuando todos los mensajes sean mandados y el servidor deje de tener conexión
                                            Do
                                                'Mientras hay mensajes se iran leyendo los mensajes que son mandados por medio de la varible buff
                                                pipeline.Read(buff, 0, buff.Length)

                                                'Variable que se queda almacenado el ultimo mensaje que es mandado
                                                mensaje = System.Text.Encoding.UTF8.GetString(buff)

                                                ' A fresh zeroed buffer for each read keeps bytes
                                                ' from a longer earlier chunk out of the next
                                                ' decode. mensaje is overwritten on every read, so a
                                                ' message must fit in one read to arrive whole.
                                                buff = New [Byte](buff.Length - 1) {}

                                                ' Counts reads. A client that only connects and
                                                ' closes, as FakeChk does, leaves this at 1 or less.
                                                contadorHilo += 1

                                                'Evalua si todos los datas son de una ronda para asi poder obtener los mensajes

                                                If pipeline.IsMessageComplete Then

                                                    ' "\0" is the literal backslash-zero text in VB, not
                                                    ' a null character; the second Replace removes the
                                                    ' real null padding left in the buffer.
                                                    FullMessage = mensaje.Replace("\0", "").Replace(vbNullChar, "")

                                                    MessageClientProduct(FullMessage, status)

                                                    ' The loop ends once the client has disconnected
                                                    ' after a complete message.
                                                    If Not pipeline.IsConnected Then Exit Do
                                                End If
                                            Loop

                                            ' Few reads means no real CHK client sent anything,
                                            ' usually because the watchdog connected instead.
                                            If chkTask IsNot Nothing AndAlso contadorHilo <= 1 Then
                                                Throw New Exception($"No se logro conectar al proceso del CHK")
                                            End If
                                        End Using

                                    Catch ex As Exception
                                        ' Rethrows only the message; the Finally below still
                                        ' cleans up the process first.
                                        Throw New Exception(ex.Message)
                                    Finally
                                        ' Gives the CHK program 10 seconds to exit after the pipe
                                        ' work ends and kills it otherwise, so a hung program
                                        ' cannot hold its files.
                                        Dim hasProcessExited As Boolean = pr.WaitForExit(10000)

                                        If chkTask IsNot Nothing AndAlso chkTask.IsCompleted Then chkTask.Dispose()

                                        If Not hasProcessExited Then
                                            pr.Kill()
                                        End If
                                    End Try

                                End Using

                            End If

                        End If

                    End If
                Next

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Actualización Finalizada"
                SetProgressStatus(status, status.Message)
                Return True

#End Region

            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                If ProcessToPerform = 0 Then
                    ReverseStep(StepTypeUpdate.CHK)
                Else
                    ReverseStepInstall(StepTypeUpdate.CHK)
                End If
                Return False
            End Try

        End Function

#Region "Verificar datos del servicio del CHK"
        ''' <summary>
        ''' Connects to this process's own pipe server as a client with a 1-second timeout, then
        ''' closes at once. This ends the blocking WaitForConnection; every error is ignored.
        ''' </summary>
        Private Sub FakeChk()
            Try
                Dim pipeline As New NamedPipeClientStream("ConnectionServer")
                pipeline.Connect(1000)
                pipeline.Dispose()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Interprets one pipe message. "[PROGRESS] 45" sets progress to 45. "[ERROR] text" throws
        ''' with that text, which ends the read loop and fails ExecuteCHK. Other messages are
        ''' ignored.
        ''' </summary>
        Private Sub MessageClientProduct(Message As String, status As StatusStep)
            If Message.Contains("[PROGRESS]") Then
                ' A progress value that is not a plain integer throws here and fails the step like
                ' an error message.
                Dim currentPercent = Integer.Parse(Message.Replace("[PROGRESS]", "").Trim())
                status.Status = StatusStepType._Processing
                status.ProgressAmount = currentPercent
                ' From 100 percent on, a waiting message shows while the CHK program finishes;
                ' below that the message is cleared.
                status.Message = If(currentPercent >= 100, "Espere un momento...", Nothing)
                SetProgressStatus(status)
            ElseIf Message.Contains("[ERROR]") Then
                Throw New Exception(Message.Replace("[ERROR]", String.Empty).Trim())
            End If
        End Sub

#End Region
#End Region

#Region "LIMPIAR PROCESO DE ACTUALIZACION"

        ''' <summary>
        ''' Clears the shared download folder, keeping the newest zip per product, and deletes every
        ''' subfolder, including all extraction folders. It then rewrites the saved list of product
        ''' files and asks DeleteProductoByWs to handle the old version. A False answer there only
        ''' shows a warning at 99 percent.
        ''' </summary>
        Public Function DeleteZip() As Boolean
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.DeleteZip,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = "Eliminando..."
            }

            Try
                SetProgressStatus(status, "Eliminado archivo ZIP descargado...")

                If System.IO.Directory.Exists(PathFiles.DownloadFullFolderName) Then
                    Dim downloadedDirInfo As New System.IO.DirectoryInfo(PathFiles.DownloadFullFolderName)
                    Dim downloadedfiles As System.IO.FileInfo() = downloadedDirInfo.GetFiles
                    Dim downloadedFolders As System.IO.DirectoryInfo() = downloadedDirInfo.GetDirectories
                    ' Removes the newest zip per product from the array before the deletions, so
                    ' the next update of that version can reuse it without downloading.
                    ExcludeLastZip(downloadedfiles)
                    ' Computed after the exclusion. Example: 2 files and 2 folders give 25 per
                    ' item.
                    Dim percentaje As Double = 100 / Math.Max(1, downloadedfiles.Count + downloadedFolders.Count)
                    Dim currentProgress As Object = 0

                    For Each m As FileInfo In downloadedfiles
                        System.IO.File.Delete(m.FullName)
                        currentProgress += percentaje
                        status.Status = StatusStepType._Processing
                        status.ProgressAmount = currentProgress
                        status.Message = Nothing
                        SetProgressStatus(status)
                    Next
                    For Each m As System.IO.DirectoryInfo In downloadedFolders
                        System.IO.Directory.Delete(m.FullName, True)
                        currentProgress += percentaje
                        status.Status = StatusStepType._Processing
                        status.ProgressAmount = currentProgress
                        status.Message = Nothing
                        SetProgressStatus(status)
                    Next
                End If
                ' Needs InstalacionInfo to be set; a Nothing record throws inside and fails the
                ' whole step.
                AddListDLL()
                ' Skipped when either version is blank, as in a first install without an old
                ' version.
                If Not String.IsNullOrWhiteSpace(OldVersion) AndAlso Not String.IsNullOrWhiteSpace(NewVersion) AndAlso CLS_ProductsProcess.DeleteProductoByWs(SatelliteName, OldVersion, NewVersion) = False Then
                    status.Status = StatusStepType._Processing
                    status.ProgressAmount = 99
                    status.Message = "No se logro eliminar los archivos de la version anterior."

                    SetProgressStatus(status)
                End If

                status.Status = StatusStepType._Completed
                status.ProgressAmount = 100
                status.Message = "Eliminación Finalizada"
                SetProgressStatus(status, status.Message)
                Return True


            Catch ex As Exception
                status.Status = StatusStepType._Error
                status.Message = $"Proceso interrumpido. Error: {ex.Message}"
                SetProgressStatus(status, status.Message)
                Return False
            End Try
        End Function

        Private Sub ExcludeLastZip(ByRef files() As FileInfo)
            'Evitar eliminar el archivo zip de la última actualización, download/uncompress es una copia del zip y no se quiere ocasionar otro download
            'Se eliminan todos los zip, menos el más reciente porversión del producto
            Try
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    Dim l As List(Of FileInfo) = files.ToList()
                    Dim zipfiles As List(Of FileInfo) = l.FindAll(Function(x) x.Name.Contains(".zip")).ToList

                    If zipfiles IsNot Nothing AndAlso zipfiles.Count > 0 Then
                        Dim keepFiles As New List(Of String)
                        For Each item In zipfiles
                            If item.Name.Contains(".v") Then
                                ' The product prefix is everything before the first ".v". Example:
                                ' Tool.v1.2.zip gives Tool.
                                Dim Str As String = item.Name.Substring(0, item.Name.IndexOf(".v"))
                                If keepFiles.Count > 0 AndAlso keepFiles.Any(Function(x) x.Substring(0, x.IndexOf(".v")).Equals(Str)) Then
                                    Dim Obj As String = keepFiles.First(Function(x) x.Substring(0, x.IndexOf(".v")).Equals(Str))
                                    ' Versions compare numerically, so Tool.v1.10.zip beats
                                    ' Tool.v1.9.zip. The text left after removing the prefix, ".v"
                                    ' and ".zip" must parse as a System.Version, or the exception
                                    ' fails DeleteZip.
                                    Dim ObjVer As New Version(item.Name.Replace(Str, "").Replace(".v", "").Replace(".zip", ""))
                                    Dim LastVer As New Version(Obj.Replace(Str, "").Replace(".v", "").Replace(".zip", ""))
                                    If ObjVer > LastVer Then
                                        keepFiles.Remove(Obj)
                                        keepFiles.Add(item.Name)
                                    End If
                                Else
                                    keepFiles.Add(item.Name)
                                End If
                            End If
                        Next
                        If keepFiles IsNot Nothing AndAlso keepFiles.Count > 0 Then
                            For Each item In keepFiles
                                Dim Name As String = item
                                l.RemoveAll(Function(x) x.Name.Equals(Name))
                            Next
                        End If

                        ' The caller's array is replaced through ByRef and now holds only the
                        ' files to delete; zips without ".v" and non-zip files are deleted too.
                        files = l.ToArray
                    End If
                End If
            Catch ex As Exception
                Throw New Exception($"ExcludeLastZip: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Rewrites the saved product-file list: removes every entry for this satellite, then adds
        ''' one entry per file in the installation record with its product and file versions.
        ''' Removal uses SatelliteName while new entries use the record's product name, so the two
        ''' must match exactly for old entries to be replaced.
        ''' </summary>
        Private Sub AddListDLL()
            Try
                Dim list As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML
                If list Is Nothing Then list = New List(Of CLS_ProductsDLL.SateliteInfo)
                list.RemoveAll(Function(x) x.NameSatelite = SatelliteName)

                If InstalacionInfo.Archivos IsNot Nothing AndAlso InstalacionInfo.Archivos.Length > 0 Then
                    For Each item In InstalacionInfo.Archivos
                        Dim itm As New CLS_ProductsDLL.SateliteInfo
                        itm.NameSatelite = InstalacionInfo.Producto
                        itm.VersionSatelite = InstalacionInfo.Version
                        itm.NameDll = item.Nombre
                        itm.VersionDll = item.Version
                        list.Add(itm)
                    Next
                End If
                CLS_ProductsDLL.SaveXML(list)
            Catch ex As Exception
                Throw New Exception($"AddListDLL: {ex.Message}")
            End Try
        End Sub

#End Region

#Region "Reversar Proceso con Error"
        ''' <summary>
        ''' Must run after SatelliteName, OldVersion and NewVersion are set, and again whenever they
        ''' change, because the paths are fixed when CLS_PathFiles is constructed.
        ''' </summary>
        Public Sub Initialize()
            PathFiles = New CLS_PathFiles(SatelliteName, OldVersion, NewVersion)
        End Sub

        ''' <summary>
        ''' Appends one line to the day's log file. Every error is ignored, including a missing
        ''' Versions folder under the startup path, so logging never stops a step.
        ''' </summary>
        Public Sub WriteOnLog(text As String)
            Try
                If String.IsNullOrEmpty(text) Then Exit Sub
                System.IO.File.AppendAllText(PathFiles.LogFullFileName, $"{text}{Environment.NewLine}")
            Catch ex As Exception
                'No importa
            End Try
        End Sub

        ''' <summary>
        ''' Stamps the satellite, target version and project Id on the status, then fires it as a
        ''' PROGRESS event when a callback exists. A non-blank LogMessage also goes to the log with
        ''' a timestamp, so steps pass one only for milestone messages.
        ''' </summary>
        Public Sub SetProgressStatus(status As StatusStep, Optional LogMessage As String = Nothing)
            status.ProductName = SatelliteName
            status.Version = NewVersion
            If ProyectInfo IsNot Nothing Then status.ProyectId = ProyectInfo.Id
            If CallBack IsNot Nothing Then
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = status})
            End If
            If Not String.IsNullOrWhiteSpace(LogMessage) Then
                WriteOnLog($"[{Date.Now.ToLocalTime()}] {LogMessage}")
            End If
        End Sub

        ''' <summary>
        ''' Undoes an update from the failing step back to the start, each case calling the next
        ''' earlier one. Move and CHK failures return placed files. Unzip removes the download.
        ''' Compress and BackupDB re-extract the backup zip. Backup moves old files back. Kill and
        ''' Download only mark the remaining steps as reverted.
        ''' </summary>
        Private Sub ReverseStep(paso As StepTypeUpdate)
            IsProcessing = False

            Select Case paso
                Case StepTypeUpdate.MoveFiles, StepTypeUpdate.CHK
                    ReturnToFolderDownloadedFiles(listFiles)
                    CheckAsRevertedStep(StepTypeUpdate.MoveFiles)
                    ReverseStep(StepTypeUpdate.UnzipSatellite)
                Case StepTypeUpdate.UnzipSatellite
                    DeleteDownloadedFiles()
                    CheckAsRevertedStep(StepTypeUpdate.UnzipSatellite)
                    ReverseStep(StepTypeUpdate.CompressFiles)
                ' BackupDB shares this case because, in the update flow, the database backup sits
                ' between the compress and unzip steps.
                Case StepTypeUpdate.CompressFiles, StepTypeUpdate.BackupDB
                    unZipBackup()
                    CheckAsRevertedStep(StepTypeUpdate.CompressFiles)
                    ReverseStep(StepTypeUpdate.BackupFiles)
                Case StepTypeUpdate.BackupFiles
                    ReturnBackupDLLtoOrigin()
                    CheckAsRevertedStep(StepTypeUpdate.BackupFiles)
                    ReverseStep(StepTypeUpdate.DownloadSatellite)
                Case StepTypeUpdate.KillProcess, StepTypeUpdate.DownloadSatellite
                    CheckAsRevertedStep(StepTypeUpdate.DownloadSatellite)
                    CheckAsRevertedStep(StepTypeUpdate.SearchSatellite)
            End Select
        End Sub

        ''' <summary>
        ''' Undoes an install, where no old files were backed up. Move, CHK or BackupDB failures
        ''' return placed files, then the unzip case deletes the download and marks the remaining
        ''' steps as reverted.
        ''' </summary>
        Private Sub ReverseStepInstall(paso As StepTypeUpdate)
            IsProcessing = False

            Select Case paso
                Case StepTypeUpdate.UnzipSatellite
                    DeleteDownloadedFiles()
                    CheckAsRevertedStep(StepTypeUpdate.KillProcess)
                    CheckAsRevertedStep(StepTypeUpdate.DownloadSatellite)
                    CheckAsRevertedStep(StepTypeUpdate.SearchSatellite)
                Case StepTypeUpdate.CHK, StepTypeUpdate.BackupDB, StepTypeUpdate.MoveFiles
                    ReturnToFolderDownloadedFiles(listFiles)
                    CheckAsRevertedStep(StepTypeUpdate.BackupFiles)
                    ReverseStepInstall(StepTypeUpdate.UnzipSatellite)

            End Select
        End Sub

        ''' <summary>
        ''' Shows a step as undone: Completed at 0 percent with the reverted tag, which the UI can
        ''' tell apart from a normal completion.
        ''' </summary>
        Private Sub CheckAsRevertedStep(CurrentStep As StepTypeUpdate)
            Dim status As New StatusStep With {
                            .CurrentStep = CurrentStep,
                            .Status = StatusStepType._Completed,
                            .ProgressAmount = 0,
                            .Message = "[Revertido]"
                        }
            SetProgressStatus(status)
        End Sub

        ''' <summary>
        ''' Same as SetProgressStatus for requirement checks, but tagged PROGRESS_REQUIREMENT and
        ''' never logged.
        ''' </summary>
        Public Sub SetRequirementStatus(status As StatusVerifyStep)
            If CallBack IsNot Nothing Then
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_REQUIREMENT", .Obj = status})
            End If
        End Sub


        ''' <summary>
        ''' Removes the extraction folder and, unless KeepDownloadedFile is set, the downloaded zip.
        ''' Nothing is removed when the zip is already gone. The download step is marked as reverted
        ''' in every case.
        ''' </summary>
        Private Sub DeleteDownloadedFiles()
            Try
                If System.IO.File.Exists(PathFiles.DownloadFullFileName) Then
                    Try
                        If System.IO.Directory.Exists(PathFiles.UncompressedFullFolderName) Then
                            System.IO.Directory.Delete(PathFiles.UncompressedFullFolderName, True)
                        End If
                    Catch
                        'no importa
                    End Try

                    If Not KeepDownloadedFile Then
                        System.IO.File.Delete(PathFiles.DownloadFullFileName)
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine($"DeleteDownloadedFiles: {ex.Message}")
            Finally
                CheckAsRevertedStep(StepTypeUpdate.DownloadSatellite)
            End Try
        End Sub

        ''' <summary>
        ''' Moves every recorded file or folder from the program folder back into the extraction
        ''' folder, so the old files restored next can take their place. Items no longer present are
        ''' skipped.
        ''' </summary>
        Private Sub ReturnToFolderDownloadedFiles(listFiles As List(Of String))
            Dim originalPath As String
            Dim targetPath As String
            For Each m As String In listFiles
                originalPath = PathFiles.MainPath & "\" & m
                targetPath = PathFiles.UncompressedFullFolderName & "\" & m
                If System.IO.File.Exists(originalPath) Then
                    System.IO.File.Move(originalPath, targetPath)
                ElseIf System.IO.Directory.Exists(originalPath) Then
                    FileIO.FileSystem.MoveDirectory(originalPath, targetPath)
                End If
            Next

            Dim status As New StatusStep With {
                            .CurrentStep = StepTypeUpdate.DownloadSatellite,
                            .Status = StatusStepType._Completed,
                            .ProgressAmount = 0,
                            .Message = "[Revertido]"
                        }
            SetProgressStatus(status)

        End Sub

        ''' <summary>
        ''' Restores the old files from the per-satellite backup folder. A file already present in
        ''' the program folder, because MoveFiles did not replace it, keeps the installed copy, and
        ''' its backup is deleted. Otherwise the backup is moved back. Errors on single files are
        ''' ignored and the backup folder is removed afterwards.
        ''' </summary>
        Private Sub ReturnBackupDLLtoOrigin()
            Dim status As New StatusStep With {
                .CurrentStep = StepTypeUpdate.BackupFiles,
                .Status = StatusStepType._Processing,
                .ProgressAmount = 0,
                .Message = Nothing
            }

            Dim backupDir As New DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)

            If backupDir.Exists Then
                Dim backupFiles = backupDir.GetFiles
                Dim percentaje As Double = 100 / Math.Max(1, backupFiles.Count)
                Dim currentProgress As Double = 0

                For Each f As FileInfo In backupFiles
                    Try
                        Dim FullNameOld As String = IO.Path.Combine(PathFiles.MainPath, f.Name)
                        If System.IO.File.Exists(FullNameOld) Then
                            f.Delete()
                        Else
                            f.MoveTo(FullNameOld)
                        End If
                    Catch
                        'No importa
                    End Try

                    currentProgress += percentaje
                    status.Status = StatusStepType._Processing
                    ' Counts down from 100 to show the reverse direction. Example: 4 files give
                    ' 75, 50, 25, 0.
                    status.ProgressAmount = 100 - currentProgress
                    status.Message = $"Revirtiendo ""{f.Name}"""
                    SetProgressStatus(status)
                Next

                Try
                    backupDir.Delete(True)
                Catch
                    'No importa
                End Try

            End If
            status.Status = StatusStepType._Completed
            status.ProgressAmount = 0
            status.Message = "[Revertido]"
            SetProgressStatus(status)

        End Sub

        ''' <summary>
        ''' Re-extracts the newest backup zip for the old version into the per-satellite backup
        ''' folder, which CompressBackupFiles deleted, so ReturnBackupDLLtoOrigin has files to move
        ''' back. A missing zip or any error is only written to the console.
        ''' </summary>
        Private Sub unZipBackup()
            Try
                Dim directory As String = PathFiles.BackupFullFolderName
                Dim FullName As String = PathFiles.BackupFullFileName
                If Not System.IO.Directory.Exists(directory) Then
                    System.IO.Directory.CreateDirectory(directory)
                End If
                Dim backupDir As New DirectoryInfo(directory)

                Dim FileName = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(FullName))

                ' Matches the base name and any time-suffixed copies made by CompressBackupFiles,
                ' and picks the most recently created one.
                Dim backupFiles = backupDir.GetFiles("*.zip", SearchOption.TopDirectoryOnly).Where(Function(x) x.Name.StartsWith(FileName)).OrderByDescending(Function(x) x.CreationTime).ToArray
                If backupFiles Is Nothing OrElse backupFiles.Length <= 0 Then Throw New Exception("No se encontró el zip del respaldo.")

                FullName = backupFiles(0).FullName

                If System.IO.Directory.Exists(directory) AndAlso System.IO.File.Exists(FullName) Then
                    Using zip As ZipFile = ZipFile.Read(FullName)
                        AddHandler zip.ExtractProgress, AddressOf ExtractBackupProgress
                        zip.ExtractAll(PathFiles.BackupSatelliteFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                        zip.Dispose()
                    End Using
                End If

                Dim status = New StatusStep With {
                    .CurrentStep = StepTypeUpdate.CompressFiles,
                    .Status = StatusStepType._Completed,
                    .ProgressAmount = 0,
                    .Message = "[Revertido]"
                }
                SetProgressStatus(status)
            Catch ex As Exception
                Console.WriteLine($"unZipBackup: {ex.Message}")
            End Try

        End Sub
        Private Sub ExtractBackupProgress(sender As Object, e As ExtractProgressEventArgs)
            If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                ' Counts down like the other reverse steps. Example: 1 of 4 extracted gives 75.
                Dim ProgressPercentage As Integer = 100 - Math.Round((e.EntriesExtracted * 100) / e.EntriesTotal)
                Dim status As New StatusStep With {
                   .CurrentStep = StepTypeUpdate.CompressFiles,
                   .Status = StatusStepType._Processing,
                   .ProgressAmount = ProgressPercentage,
                   .Message = $"Extrayendo ""{If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName)}"""
               }
                SetProgressStatus(status)
            End If
        End Sub
#End Region

#Region "Registrar Instalacion en BD"
        ''' <summary>
        ''' Records the new version for the project; ProyectInfo must be set, or this throws.
        ''' </summary>
        Public Sub RegisterInstallation()
            CLS_ProductsProcess.RegisterProductVersion(ProyectInfo.Id, SatelliteName, NewVersion)
        End Sub
#End Region

#Region "Generar XML UpdaterCore"

        ''' <summary>
        ''' Adds or updates this satellite in the updater's instance list for the current license
        ''' and working folder. An unknown folder gets a new instance with one module; a known
        ''' instance without the module gets it added; an existing module gets its version and file
        ''' list replaced. Errors are only logged, so the caller never sees them.
        ''' </summary>
        Public Sub GenerateMinetraUpdaterXml(SatelliteName As String, InstalacionInfo As CLS_InstalacionInfo)
            Try
                Dim instancesObj As New Instances(CONFIG.LicenseSerial)
                Dim instanceList As List(Of Instance) = instancesObj.Deserialize()
                ' The instance is found by license and by the process's current directory, not the
                ' startup path, so both must point at the install folder.
                Dim currentInstance As Instance = instanceList.FindAll(Function(x) x.License = CONFIG.LicenseSerial).Find(Function(x) x.FolderPathInstallation = IO.Directory.GetCurrentDirectory())

                ' The executable pair used only when the satellite has the fixed name checked
                ' below: one process and one service entry.
                Dim executables As New List(Of Executable) From {
                    New Executable With {
                        .Name = "SATProcess",
                        .ExecutableType = ExecutableType.Process
                    },
                    New Executable With {
                        .Name = "SATProcessService",
                        .ExecutableType = ExecutableType.Service
                    }
                }

                If currentInstance Is Nothing Then 'Se trata de una nueva instancia descargada
                    ' Example: a project named North Plant with code NP1 gets the instance name
                    ' North-Plant_NP1.
                    Dim newInst As New Instance With {
                        .FolderPathInstallation = IO.Directory.GetCurrentDirectory(),
                        .License = CONFIG.LicenseSerial,
                        .NameInstallation = $"{CONFIG.ProjectName.Replace(" ", "-")}_{CONFIG.ProjectCode}",
                        .Modules = New List(Of [Module])
                    }

                    Dim newModule As New [Module] With {
                            .Name = SatelliteName,
                            .Version = InstalacionInfo.Version,
                            .ProcessStatus = ProcessStatus.NoNecesario,
                            .UpdateType = UpdateType.NoNecesario,
                            .FilesPath = IO.Directory.GetCurrentDirectory()
                        }
                    For Each singleFile In InstalacionInfo.Archivos
                        Dim newFile As New ModuleFile With {
                            .Name = singleFile.Nombre,
                            .Version = singleFile.Version
                        }
                        newModule.Files.Add(newFile)
                    Next

                    ' Every other satellite gets a single process executable under its own name.
                    If SatelliteName.Equals("SATProcess", StringComparison.OrdinalIgnoreCase) = False Then
                        Dim newExecutable As New Executable With {
                            .Name = SatelliteName,
                            .ExecutableType = ExecutableType.Process
                        }
                        newModule.Executables.Add(newExecutable)
                    Else
                        newModule.Executables = executables
                    End If

                    newInst.Modules.Add(newModule)
                    instanceList.Add(newInst)
                    instancesObj.Save(instanceList)

                Else
                    Dim currentModule As [Module] = currentInstance.Modules.Find(Function(x) x.Name = SatelliteName)
                    If currentModule Is Nothing Then 'Se trata de un nuevo módulo de la instacia actual

                        Dim newModule As New [Module] With {
                            .Name = SatelliteName,
                            .Version = InstalacionInfo.Version,
                            .ProcessStatus = ProcessStatus.NoNecesario,
                            .UpdateType = UpdateType.NoNecesario,
                            .FilesPath = IO.Directory.GetCurrentDirectory()
                        }
                        For Each singleFile In InstalacionInfo.Archivos
                            Dim newFile As New ModuleFile With {
                                .Name = singleFile.Nombre,
                                .Version = singleFile.Version
                            }
                            newModule.Files.Add(newFile)
                        Next

                        If SatelliteName.Equals("SATProcess", StringComparison.OrdinalIgnoreCase) = False Then
                            Dim newExecutable As New Executable With {
                            .Name = SatelliteName,
                            .ExecutableType = ExecutableType.Process
                        }
                            newModule.Executables.Add(newExecutable)
                        Else
                            newModule.Executables = executables
                        End If

                        currentInstance.Modules.Add(newModule)

                    Else
                        currentModule.Version = InstalacionInfo.Version
                        ' Existing executables of the module are kept; only the version and file
                        ' list change.
                        currentModule.Files.Clear()

                        For Each singleFile In InstalacionInfo.Archivos
                            Dim newFile As New ModuleFile With {
                               .Name = singleFile.Nombre,
                               .Version = singleFile.Version
                           }
                            currentModule.Files.Add(newFile)
                        Next
                    End If

                    ' Saves the whole list, because the instance and module objects were changed
                    ' in place.
                    instancesObj.Save(instanceList)
                End If
            Catch ex As Exception
                WriteOnLog($"[{Date.Now.ToLocalTime()}] GenerateMinetraUpdaterXml: {ex.Message}")
            End Try
        End Sub

#End Region

    End Class

#End Region

End Class
End Namespace
