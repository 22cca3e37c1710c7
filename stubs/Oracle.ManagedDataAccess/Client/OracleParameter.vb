' Stand-in for Oracle.ManagedDataAccess.Client.OracleParameter: a named value bound to a command.
Namespace Oracle.ManagedDataAccess.Client
    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub
    End Class
End Namespace
