' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction:
' one open SqlClient connection with a transaction that every command of the object runs in.
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class CLS_SqlCommandWithTransaction
        Implements IDisposable

        Public ReadOnly Property Connection As SqlConnection
        Public ReadOnly Property Transaction As SqlTransaction

        Public Sub New(ConnectionString As String)
            Connection = New SqlConnection(ConnectionString)
            Connection.Open()
            Transaction = Connection.BeginTransaction()
        End Sub

        Private Function Command(Sql As String) As SqlCommand
            Return New SqlCommand(Sql, Connection, Transaction)
        End Function

        Public Function ExecuteDatable(Sql As String) As DataTable
            Dim dt As New DataTable()
            Using cmd = Command(Sql), da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function ExecuteNonQuery(Sql As String) As Integer
            Using cmd = Command(Sql)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar(Sql As String) As Object
            Using cmd = Command(Sql)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Sub CommitTransaction()
            If _Transaction IsNot Nothing Then _Transaction.Commit() : _Transaction = Nothing
        End Sub

        Public Sub RollBackTransaction()
            If _Transaction IsNot Nothing Then _Transaction.Rollback() : _Transaction = Nothing
        End Sub

        ''' <summary>Rolls back what was not committed and closes the connection.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _Transaction IsNot Nothing AndAlso _Transaction.Connection IsNot Nothing Then RollBackTransaction()
            If _Connection IsNot Nothing Then _Connection.Dispose() : _Connection = Nothing
        End Sub
    End Class
End Namespace
