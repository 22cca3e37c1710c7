' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL: SQL Server chores (is
' this machine the server, does a table exist, create a database).
Imports System.Data.SqlClient

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
    Public Class CLS_SQL
        ''' <summary>True when the SQL Server named runs on this machine (its host is this machine's name or a local address).</summary>
        Public Shared Function MachineIsDatabaseServer(server As String, userName As String, password As String, database As String) As Boolean
            Dim host = If(server, "").Split("\"c, ","c)(0).Trim().ToLowerInvariant()
            If host.StartsWith("tcp:") Then host = host.Substring(4)
            Return {"", ".", "(local)", "localhost", "127.0.0.1", "::1", Environment.MachineName.ToLowerInvariant()}.Contains(host)
        End Function

        Public Shared Function TableExists(tableName As String, connectionString As String) As Boolean
            Return BookDb.TableExists(tableName, connectionString)
        End Function

        ''' <summary>Creates the database on the server when it does not exist.</summary>
        Public Shared Sub CreateDatabase(server As String, userName As String, password As String, database As String)
            Dim b As New SqlConnectionStringBuilder With {.DataSource = server, .InitialCatalog = "master"}
            If String.IsNullOrEmpty(userName) Then b.IntegratedSecurity = True Else b.UserID = userName : b.Password = password
            Using cn As New SqlConnection(b.ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("if db_id(@db) is null exec('create database [' + @db + ']')", cn)
                    cmd.Parameters.AddWithValue("@db", database)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class
End Namespace
