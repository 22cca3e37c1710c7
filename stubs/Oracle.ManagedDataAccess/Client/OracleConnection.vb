' Stand-in for Oracle.ManagedDataAccess.Client.OracleConnection: no Oracle server can be reached from this
' machine, so Open fails with an OracleException naming the data source.
Namespace Oracle.ManagedDataAccess.Client
    Public Class OracleConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Public ReadOnly Property State As ConnectionState = ConnectionState.Closed

        Public Sub Open()
            Throw New OracleException("No Oracle server is reachable for '" & ConnectionString & "': this build carries no Oracle client.")
        End Sub

        Public Sub Close()
            _State = ConnectionState.Closed
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
