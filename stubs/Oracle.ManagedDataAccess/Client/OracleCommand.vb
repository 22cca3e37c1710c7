' Stand-in for Oracle.ManagedDataAccess.Client.OracleCommand: holds the statement, its parameters and connection.
Namespace Oracle.ManagedDataAccess.Client
    Public Class OracleCommand
        Implements IDisposable

        Public Property Connection As OracleConnection
        Public Property CommandText As String
        Public Property CommandTimeout As Integer = 0
        Public Property CommandType As CommandType = CommandType.Text
        Public Property BindByName As Boolean
        Public ReadOnly Property Parameters As New List(Of OracleParameter)

        ''' <summary>
        ''' Empty here; the real command releases its unmanaged resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
