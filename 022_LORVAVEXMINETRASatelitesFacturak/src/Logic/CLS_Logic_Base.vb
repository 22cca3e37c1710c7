Imports System.Data.SqlClient

Namespace Logic
    ''' <summary>
    ''' Base of the Logic classes that run their own parameterized commands against the system database
    ''' through the connection Mydb (opened for each command, closed after it).
    ''' </summary>
    Public MustInherit Class CLS_Logic_Base
        Protected Mydb As New SqlConnection(If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ""))

        Protected Function ExecuteScalar(ByVal cmd As SqlCommand) As Object
            Return Run(cmd, Function(c) c.ExecuteScalar())
        End Function

        Protected Function ExecuteNonQuery(ByVal cmd As SqlCommand) As Integer
            Return CInt(Run(cmd, Function(c) c.ExecuteNonQuery()))
        End Function

        Private Function Run(ByVal cmd As SqlCommand, ByVal action As Func(Of SqlCommand, Object)) As Object
            cmd.Connection = Mydb
            Dim opened As Boolean = Mydb.State <> ConnectionState.Open
            If opened Then Mydb.Open()
            Try
                Return action(cmd)
            Finally
                If opened Then Mydb.Close()
            End Try
        End Function
    End Class
End Namespace
