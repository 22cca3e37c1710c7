' Stand-in for Oracle.ManagedDataAccess.Client.OracleDataAdapter: Fill opens the command's connection, which
' fails here as no Oracle server can be reached.
Namespace Oracle.ManagedDataAccess.Client
    Public Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly _command As OracleCommand

        Public Sub New(command As OracleCommand)
            _command = command
        End Sub

        Public Function Fill(table As DataTable) As Integer
            If _command.Connection.State <> ConnectionState.Open Then _command.Connection.Open()
            Throw New OracleException("No Oracle server is reachable.")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
