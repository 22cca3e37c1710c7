' Updates an installed program and its Windows service from a downloaded zip archive. StartUpdate
' drives the whole run: it reads the install folder from a settings XML next to this program,
' kills the matching processes, stops the service, zips a backup of the folder, extracts the
' download over it, runs the executable once with login arguments, and starts the service again.
' Processes and the service are matched by their full executable path under the install folder, so
' copies installed in other folders are not touched. The two version strings given to the
' constructor are used only to name the backup.
Imports System.IO
Imports System.ServiceProcess
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Classes
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.InteropServices
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller.CLS_Processes
Imports Microsoft.Win32
Namespace Classes.Helpers
    Public Class SATProcessHelper
        ''' <summary>
        ''' Names the backup. If it is blank, _newVersion is used instead; see CreateBackupFiles.
        ''' </summary>
        Private ReadOnly _oldVersion As String
        Private ReadOnly _newVersion As String
        ''' <summary>
        ''' Supplies DownloadFullFileName, the archive that CopyFiles extracts over the install
        ''' folder.
        ''' </summary>
        Private _pathFiles As CLS_PathFiles

        Public Sub New(pathFiles As CLS_PathFiles, oldVersion As String, newVersion As String)
            _pathFiles = pathFiles
            _oldVersion = oldVersion
            _newVersion = newVersion
        End Sub


        ''' <summary>
        ''' The steps run in order: stop the program, stop the service, back up, overwrite, run
        ''' once, restart. Any exception skips the later steps; the service is then restarted, and
        ''' the exception is written to the event log and passed to the caller.
        ''' </summary>
        Public Sub StartUpdate()
            Dim servicePath As String = Nothing
            ' Passed to the helpers as executableName. GetService keeps services whose name
            ' contains this text and whose registry ImagePath equals
            ' servicePath\SATProcessService.exe.
            Dim serviceName As String = "SATProcessService"
            Try

                ' A blank path or a missing folder returns before anything is stopped. Because
                ' that return skips the Catch block, no restart is attempted either.
                servicePath = GetInstallationPath()

                If String.IsNullOrWhiteSpace(servicePath) Then
                    Return
                End If

                If Directory.Exists(servicePath) = False Then
                    Return
                End If

                ' Matched as servicePath\SATProcess.exe. Processes at that path are killed before
                ' the service is stopped.
                Dim executableServer As String = "SATProcess"
                If IsExeRunning(servicePath, executableServer) Then
                    StopExe(servicePath, executableServer)
                End If

                If IsServiceRunning(servicePath, serviceName) Then
                    StopService(servicePath, serviceName)
                End If

                ' The backup has to come before CopyFiles, because extraction overwrites the
                ' current files in place.
                CreateBackupFiles(servicePath)

                CopyFiles(servicePath)

                ' Runs while the service is still stopped. It may block for up to ten minutes
                ' before the restart below.
                ExecuteChk(servicePath)

                RestartProcesses(servicePath, serviceName)
            Catch ex As Exception
                Logs.EventLogs.Save(String.Format("StartUpdate: {0}", ex.Message),
                               Diagnostics.EventLogEntryType.Error)
                ' servicePath is still Nothing if GetInstallationPath itself threw. In that case
                ' no restart is tried.
                If Not String.IsNullOrWhiteSpace(servicePath) Then
                    Try
                        RestartProcesses(servicePath, serviceName)
                    Catch restartEx As Exception
                        Logs.EventLogs.Save(String.Format("StartUpdate: {0}", restartEx.Message),
                                       Diagnostics.EventLogEntryType.Error)
                    End Try
                End If
                ' A bare Throw rethrows the original exception with its stack trace intact. Any
                ' restart failure is only logged.
                Throw
            End Try
        End Sub

        Private Sub CreateBackupFiles(servicePath As String)
            Try

                ' For example, old "1.2" and new "1.3" give "SATProcessService.v1.2". A blank old
                ' version gives "SATProcessService.v1.3".
                Dim preName As String = If(String.IsNullOrWhiteSpace(_oldVersion), _newVersion, _oldVersion)
                Dim backUpName = String.Format("SATProcessService.v{0}", preName)

                ' The staging folder lives under this program's base directory in Versions\Backup,
                ' not under the install folder.
                Dim backUpPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Versions", "Backup",
                                                        backUpName)


                If Not Directory.Exists(backUpPath) Then
                    Directory.CreateDirectory(backUpPath)
                End If

                ' These names are excluded from the backup. They are compared case-insensitively
                ' against the file name only.
                Dim noCopyFiles = New List(Of String) From {
                    "Lorvavex.sys",
                    "Projects.sys",
                    "DownloadServiceSettings.xml",
                    "Permisos.cfg",
                    "HistoricsConfiguration.xml"
                }

                Dim serviceDirectory As DirectoryInfo = New DirectoryInfo(servicePath)


                ' GetFiles lists only the top level of the install folder, so files in subfolders
                ' are not backed up.
                For Each sourceFile As FileInfo In serviceDirectory.GetFiles()
                    Dim currentFile As FileInfo = sourceFile
                    If noCopyFiles.Find(Function(x) x.Equals(currentFile.Name, StringComparison.OrdinalIgnoreCase)) IsNot Nothing Then
                        Continue For
                    End If


                    Dim pathNBackup = Path.Combine(backUpPath, currentFile.Name)
                    ' .txt files are skipped as well. Overwrite is True, so repeating a backup for
                    ' the same version refreshes the staged files instead of failing.
                    If File.Exists(currentFile.FullName) AndAlso Not currentFile.Extension.Equals(".txt", StringComparison.OrdinalIgnoreCase) Then
                        File.Copy(currentFile.FullName, pathNBackup, True)
                    End If
                Next

                Dim backUpZipPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Versions", "Backup",
                                                           String.Format("{0}.zip", backUpName))

                ' The zip is written next to the staging folder. The folder is then deleted, so
                ' only the zip remains after a successful backup.
                CompressBackupFiles(backUpPath, backUpZipPath)
                Directory.Delete(backUpPath, True)
            Catch ex As Exception
                Throw New Exception(String.Format("CreateBackupFiles: {0}", ex.Message), ex)
            End Try
        End Sub

        Private Sub CompressBackupFiles(backupPath As String, zipFileName As String)
            Try
                Using zip As New ZipFile
                    zip.AddDirectory(backupPath)
                    zip.Save(zipFileName)
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CompressBackup: {0}", ex.Message), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Arguments are login, password and the fixed word CHKPROJECTSAUTO, separated by single
        ''' spaces. For example, login "admin" with password "pw" gives "admin pw CHKPROJECTSAUTO".
        ''' </summary>
        Public Sub ExecuteChk(servicePath As String)
            Try
                Dim executablePath As String = Path.Combine(servicePath, "SATProcess.exe")

                Dim login As String = "LORVAVEX"
                Dim password As String = "XXXX"

                ' Looks the user up by the default login and falls back to the first user. The
                ' result is stored in the shared gUsuario as a side effect. A field that is
                ' Nothing keeps its default value below.
                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(login)
                If gUsuario Is Nothing Then
                    gUsuario = CLS_USUARIO.GetFirstUser()
                End If

                If gUsuario.Login IsNot Nothing Then _
                    login = gUsuario.Login
                If gUsuario.Password IsNot Nothing Then _
                    password = gUsuario.Password
                Dim mboDataBaseInfo As String = login & " " & password & " " & "CHKPROJECTSAUTO"

                Dim procInfo As New ProcessStartInfo()
                Dim procExecuteExe As New Process()

                Using procExecuteExe

                    Dim curFile As New FileInfo(executablePath)
                    procInfo.FileName = curFile.ToString
                    ' The child's working directory is this program's folder, not servicePath.
                    procInfo.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
                    procInfo.Arguments = mboDataBaseInfo
                    procInfo.WindowStyle = ProcessWindowStyle.Hidden

                    procExecuteExe.StartInfo = procInfo
                    ' Redirecting output requires UseShellExecute to be False.
                    procExecuteExe.StartInfo.UseShellExecute = False
                    procExecuteExe.StartInfo.RedirectStandardOutput = True
                    procExecuteExe.Start()
                    ' Output is read asynchronously, so a child writing more than the pipe buffer
                    ' cannot block on a full stdout, and the wait below is bounded. A child still
                    ' running after the wait is killed.
                    procExecuteExe.BeginOutputReadLine()

                    ' 600000 ms is ten minutes.
                    If Not procExecuteExe.WaitForExit(600000) Then '10minutos
                        procExecuteExe.Kill()
                    End If
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("ExecuteChk: {0}", ex.Message), ex)
            End Try
        End Sub

        Private Sub CopyFiles(servicePath As String)
            Try
                ' Every entry is checked before anything is extracted, so a single entry resolving
                ' outside the install folder aborts with no files written. For example, "..\x.dll"
                ' resolves to the parent folder and fails the prefix test.
                Using downloadZip = ZipFile.Read(_pathFiles.DownloadFullFileName)
                    ' Trailing separators are trimmed so the prefix ends in exactly one. "C:\Svc\"
                    ' becomes prefix "C:\Svc\", which keeps "C:\SvcOther\a" from passing.
                    Dim baseFullPath As String = Path.GetFullPath(servicePath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
                    Dim basePrefix As String = baseFullPath & Path.DirectorySeparatorChar
                    For Each entry As ZipEntry In downloadZip.Entries
                        Dim entryFullPath As String = Path.GetFullPath(Path.Combine(baseFullPath, entry.FileName))
                        ' An entry that resolves to the folder itself, such as "./", is also
                        ' allowed.
                        If Not entryFullPath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase) AndAlso
                           Not entryFullPath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar).Equals(baseFullPath, StringComparison.OrdinalIgnoreCase) Then
                            Throw New Exception(String.Format("Entrada fuera del directorio de destino: {0}", entry.FileName))
                        End If
                    Next
                    ' Existing files are replaced without prompting. Files that are not in the
                    ' archive are left as they were.
                    downloadZip.ExtractAll(servicePath, ExtractExistingFileAction.OverwriteSilently)
                    downloadZip.Dispose()
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CopyFiles: {0}", ex.Message), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only the service is started here; processes killed earlier are not relaunched. A service
        ''' that cannot be found returns quietly, and a service in any state other than Stopped is
        ''' left as it is.
        ''' </summary>
        Private Sub RestartProcesses(servicePath As String, executableName As String)
            Try
                Dim service As ServiceController = GetService(servicePath, executableName)

                If service Is Nothing Then
                    Return
                End If

                If service.Status = ServiceControllerStatus.Stopped Then
                    ' WaitForStatus throws if the service is not Running within 30 seconds, and
                    ' that exception is wrapped below.
                    Dim timeout As TimeSpan = TimeSpan.FromMilliseconds(30000)
                    service.Start()
                    service.WaitForStatus(ServiceControllerStatus.Running, timeout)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("RestartProcesses: {0}", ex.Message), ex)
            End Try
        End Sub

        Private Function GetProcesses(servicePath As String, executableName As String) As List(Of Process)
            Try
                Dim processList As List(Of Process) = New List(Of Process)
                Dim executableFullPath As String = String.Format("{0}.exe", executableName)
                Dim executablePath = Path.Combine(servicePath, executableFullPath)


                ' A failure while listing these processes is passed to the caller.
                Dim w32Processes As List(Of Win32Process) = Nothing
                Try
                    ' Keeps only processes whose executable path equals servicePath\<name>.exe,
                    ' ignoring case.
                    w32Processes = Win32Process.GetProcesses()?.Where(Function(x) _
String.Equals(x.ExecutablePath, executablePath, StringComparison.OrdinalIgnoreCase))?.ToList()


                Catch ex As Exception
                    Throw
                End Try

                ' GetProcessesByName takes the name without ".exe". Matching its results to the
                ' path-filtered list by process id yields Process objects that StopExe can kill.
                Dim netProcess As List(Of Process) = Process.GetProcessesByName(executableName, Environment.MachineName) _
                                                         ?.ToList()
                For Each w32Process In w32Processes
                    Dim foundProcess = netProcess.Find(Function(x) x.Id = w32Process.ProcessId)
                    If foundProcess IsNot Nothing Then
                        processList.Add(foundProcess)
                    End If
                Next

                Return processList
            Catch
                Throw
            End Try
        End Function

        Private Function GetService(servicePath As String, executableName As String) As ServiceController
            Try
                Dim regStandardPath As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services"
                Dim regImagePath As String = "ImagePath"

                Dim executableFullPath As String = String.Format("{0}.exe", executableName)
                Dim executablePath = Path.Combine(servicePath, executableFullPath)

                ' Contains is a case-sensitive substring filter on the service name. Each
                ' candidate's registry ImagePath must then equal the expected path, ignoring case,
                ' and the first match wins.
                Dim services As List(Of ServiceController) = ServiceController.GetServices() _
                    .Where(Function(x) x.ServiceName.Contains(executableName)) _
                    .ToList()

                Dim service As ServiceController = Nothing
                For Each svc In services
                    Dim regPath As String = String.Format("{0}\\{1}", regStandardPath, svc.ServiceName)
                    Dim regValue As String = Registry.GetValue(regPath, regImagePath, Nothing)?.ToString()

                    If regValue.Equals(executablePath, StringComparison.OrdinalIgnoreCase) = False Then
                        Continue For
                    End If

                    service = svc
                    Exit For
                Next

                Return service
            Catch ex As Exception
                Throw
            End Try
        End Function


        Public Function IsExeRunning(servicePath As String, executableName As String) As Boolean
            Try
                Dim processes As List(Of Process) = GetProcesses(servicePath, executableName)
                ' True as soon as at least one process is running from the given path.
                Return processes.Count > 0
            Catch ex As Exception
                Throw New Exception(String.Format("Error en IsExeRunning: {0}", ex.Message))
            End Try
        End Function

        Private Function IsServiceRunning(servicePath As String, executableName As String) As Boolean
            Try
                Dim service As ServiceController = GetService(servicePath, executableName)
                ' Only Running counts. A paused or pending service returns False, so StartUpdate
                ' does not stop it.
                Return service IsNot Nothing AndAlso service.Status = ServiceControllerStatus.Running
            Catch ex As Exception
                Throw New Exception(String.Format("Error en IsServiceRunning: {0}", ex.Message))
            End Try
        End Function

        Public Sub StopExe(servicePath As String, executableName As String)
            Try
                Dim processes As List(Of Process) = GetProcesses(servicePath, executableName)
                For Each runningProcess In processes
                    Dim currentProcess = runningProcess
                    ' Each process is killed and then waited on for up to 15 seconds. The result
                    ' of the wait is not checked.
                    currentProcess.Kill()
                    currentProcess.WaitForExit(15000)
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("StopExe: {0}", ex.Message), ex)
            End Try
        End Sub

        Private Sub StopService(servicePath As String, executableName As String)
            Try

                ' Unlike RestartProcesses, a missing service is treated as an error here.
                Dim service As ServiceController = GetService(servicePath, executableName)

                If service Is Nothing Then
                    Throw New Exception("No se encontro el servicio")
                End If

                ' Stop is called only when the service accepts it. The wait for Stopped runs
                ' either way and throws after 15 seconds.
                If service.CanStop Then service.Stop()
                Dim timeout As TimeSpan = TimeSpan.FromMilliseconds(15000)
                service.WaitForStatus(ServiceControllerStatus.Stopped, timeout)

            Catch ex As Exception
                Throw New Exception(String.Format("StopService: {0}", ex.Message), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads InstallationPath from DownloadServiceSettings.xml in this program's folder. A
        ''' missing file returns an empty string, which makes StartUpdate return early. A missing
        ''' node surfaces as an exception wrapped here.
        ''' </summary>
        Private Function GetInstallationPath() As String
            Try
                Dim pathFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
                                                      "DownloadServiceSettings.xml")

                If Not File.Exists(pathFile) Then Return String.Empty

                Dim xmlFile As New System.Xml.XmlDocument()
                xmlFile.Load(pathFile)
                Return xmlFile.SelectSingleNode("CLS_Configuration_Info/InstallationPath").InnerText
            Catch ex As Exception
                Throw New Exception(String.Format("GetInstallationPath: {0}", ex.Message), ex)
            End Try
        End Function

    End Class
End Namespace
