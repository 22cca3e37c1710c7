' Stand-in for the maker's LORVAVEX.PROCNASA.Logs.EventLogs: the application's event log entries.
Namespace LORVAVEX.PROCNASA.Logs
    Public Class EventLogs
        ''' <summary>Writes the entry under the running program's name (see CLS_EventLog).</summary>
        Public Shared Sub Save(Message As String, EntryType As EventLogEntryType)
            BusinessLayer.CLS_EventLog.WriteToEventLog(Message, AppDomain.CurrentDomain.FriendlyName, EntryType)
        End Sub
    End Class
End Namespace
