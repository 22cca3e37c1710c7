' Stands in for the maker's framework class LORVAVEX.MINETRA.Data.CLS_BaseDataObject: the base of data objects; runs SQL on
' ConnectionString (the system database by default) with named parameters, joining SqlHelper's shared transaction when open.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.Data
    Public Class CLS_BaseDataObject
        Public Property ConnectionString As String

        Public Sub New()
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            If c IsNot Nothing AndAlso Not String.IsNullOrEmpty(c.SystemConnectionString) Then ConnectionString = c.SystemConnectionString
        End Sub

        Public Function ExecuteNonQuery(commandText As String, paramNames As String(), paramValues As Object()) As Integer
            Return Run(commandText, paramNames, paramValues, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar(commandText As String, paramNames As String(), paramValues As Object()) As Object
            Return Run(commandText, paramNames, paramValues, Function(cmd) cmd.ExecuteScalar())
        End Function

        Public Function ExecuteDatatable(commandText As String, paramNames As String(), paramValues As Object()) As DataTable
            Return Run(commandText, paramNames, paramValues, Function(cmd)
                                                                 Dim t As New DataTable
                                                                 Using da As New SqlDataAdapter(cmd)
                                                                     da.Fill(t)
                                                                 End Using
                                                                 Return t
                                                             End Function)
        End Function

        Private Function Run(Of T)(commandText As String, paramNames As String(), paramValues As Object(), work As Func(Of SqlCommand, T)) As T
            Dim chk = SqlHelper.GetCHKConnections(ConnectionString)
            Dim cn = If(chk IsNot Nothing, chk.Item1, New SqlConnection(ConnectionString))
            Try
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(commandText, cn, If(chk IsNot Nothing, chk.Item2, Nothing))
                    For i = 0 To If(paramNames Is Nothing, 0, paramNames.Length) - 1
                        cmd.Parameters.AddWithValue(paramNames(i), If(paramValues(i), DBNull.Value))
                    Next
                    Return work(cmd)
                End Using
            Finally
                If chk Is Nothing Then cn.Dispose()
            End Try
        End Function
    End Class
End Namespace
