' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog: writes to the Windows event log where
' there is one, else (and on any failure) appends the entry to <app folder>\Logs\<log>.log.
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_EventLog
        Private Shared ReadOnly Gate As New Object()

        Public Shared Function WriteToEventLog(Entry As String, AppName As String, EventType As EventLogEntryType, Optional LogName As String = "Application") As Boolean
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Try
                    If Not EventLog.SourceExists(AppName) Then EventLog.CreateEventSource(AppName, LogName)
                    EventLog.WriteEntry(AppName, Entry, EventType)
                    Return True
                Catch
                End Try
            End If
            Return WriteLine(LogName, String.Format("{0}	{1}	{2}", AppName, EventType, Entry))
        End Function

        ''' <summary>Appends the message to <app folder>\Logs\Application.log.</summary>
        Public Shared Function AppendToLogFile(Message As String) As Boolean
            Return WriteLine("Application", Message)
        End Function

        Private Shared Function WriteLine(LogName As String, Text As String) As Boolean
            Try
                Dim folder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
                SyncLock Gate
                    IO.Directory.CreateDirectory(folder)
                    IO.File.AppendAllText(IO.Path.Combine(folder, If(String.IsNullOrEmpty(LogName), "Application", LogName) & ".log"),
                                          String.Format("{0:yyyy-MM-dd HH:mm:ss}	{1}{2}", DateTime.Now, Text, Environment.NewLine))
                End SyncLock
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
