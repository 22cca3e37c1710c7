' Wraps a FileSystemWatcher so callers can watch one folder through a few plain events. Set
' FolderToMonitor, and optionally IncludeSubfolders, before calling StartWatch, since both push
' straight into the watcher; StopWatch turns event raising off again. Created, Changed and Deleted
' notifications are re-raised with their FileSystemEventArgs. Watcher errors and exceptions inside
' StartWatch or StopWatch surface as FileWatchError carrying only a message.
Imports System.IO
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer
Public Class CLS_FileSystemWatcherBAL
  Public Event FileCreated(ByVal e As FileSystemEventArgs)
  Public Event FileDeleted(ByVal e As FileSystemEventArgs)
  Public Event FileChanged(ByVal e As FileSystemEventArgs)
  Public Event FileWatchError(ByVal ErrorMsg As String)

  Private WithEvents objFSW As FileSystemWatcher
  Private _FolderToMonitor As String
  Private _IncludeSubfolders as Boolean

  Public Property FolderToMonitor() As String
    Get
      Return _FolderToMonitor
    End Get
    Set(ByVal Value As String)
      ' The value is normalised by FUNCIONES.mod_path_ first. If that directory doesn't exist, the
      ' assignment is silently ignored and the previous folder and watcher path stay in force.
      Value = FUNCIONES.mod_path_(Value)
      If Directory.Exists(Value) Then
        _FolderToMonitor = Value
        objFSW.Path = Value
      End If
    End Set
  End Property

  Public Property IncludeSubfolders() As Boolean
    Get
      Return _IncludeSubfolders
    End Get
    Set(ByVal Value As Boolean)
      _IncludeSubfolders = Value
      objFSW.IncludeSubdirectories = Value
    End Set
  End Property

  Public Sub New()
    objFSW = New FileSystemWatcher()
    ' Changes to names, size, attributes, write and creation times and security are all reported.
    ' No path is set here; the watcher gets one only through FolderToMonitor.
    objFSW.NotifyFilter = NotifyFilters.LastWrite Or _
                          NotifyFilters.FileName Or _
                          NotifyFilters.DirectoryName Or _
                          NotifyFilters.Attributes Or _
                          NotifyFilters.Size Or _
                          NotifyFilters.CreationTime Or _
                          NotifyFilters.Security
    objFSW.Filter = "*.*"
  End Sub

  Public Function StartWatch() As Boolean
    Dim Successful As Boolean = False
    Try
      ' If FolderToMonitor was never set, _FolderToMonitor is Nothing and CreateDirectory throws
      ' ArgumentNullException, which yields FileWatchError and False. A folder deleted after being
      ' set is recreated here before watching resumes.
      If Not Directory.Exists(_FolderToMonitor) Then
        Directory.CreateDirectory(_FolderToMonitor)
      End If
      objFSW.EnableRaisingEvents = True
      Successful = True
    Catch ex As Exception
      RaiseEvent FileWatchError(ex.Message)
    End Try
    Return Successful
  End Function

  Public Function StopWatch() As Boolean
    Dim Successful As Boolean = False
    Try
      objFSW.EnableRaisingEvents = False
      Successful = True
    Catch ex As Exception
      RaiseEvent FileWatchError(ex.Message)
    End Try
    Return Successful
  End Function

  ''' <summary>
  ''' No SynchronizingObject is set, so these handlers and the events they raise run on a
  ''' thread-pool thread, not the caller's thread.
  ''' </summary>
  Private Sub objFsw_Created(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles objFSW.Created
    RaiseEvent FileCreated(e)
  End Sub

  Private Sub objFsw_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles objFSW.Changed
    RaiseEvent FileChanged(e)
  End Sub

  Private Sub objFsw_Deleted(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles objFSW.Deleted
    RaiseEvent FileDeleted(e)
  End Sub

  ''' <summary>
  ''' Internal watcher failures, such as an overflowing change buffer, arrive here and are reduced
  ''' to the exception's message.
  ''' </summary>
  Private Sub objFsw_Error(ByVal sender As Object, ByVal e As ErrorEventArgs) Handles objFSW.Error
    RaiseEvent FileWatchError(e.GetException.Message)
  End Sub

End Class
End Namespace
