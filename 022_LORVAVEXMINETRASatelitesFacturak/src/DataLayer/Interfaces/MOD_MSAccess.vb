Imports System.Data.OleDb

Namespace DataLayer.Interfaces
    ''' <summary>Microsoft Access databases (.mdb, .accdb) read through OLE DB, as the Brarara interface reads its receipts.</summary>
    Public Module MOD_MSAccess

        ''' <summary>The connection string of the Access file DatabasePath (with its password, when it has one).</summary>
        Public Function AccessConnectionString(DatabasePath As String, Password As String) As String
            Dim provider = If(String.Equals(IO.Path.GetExtension(If(DatabasePath, "")), ".accdb", StringComparison.OrdinalIgnoreCase), "Microsoft.ACE.OLEDB.12.0", "Microsoft.Jet.OLEDB.4.0")
            Dim builder As New OleDbConnectionStringBuilder With {.Provider = provider, .DataSource = If(DatabasePath, "")}
            If Not String.IsNullOrEmpty(Password) Then builder("Jet OLEDB:Database Password") = Password
            Return builder.ConnectionString
        End Function

        ''' <summary>The rows Sql reads through ConnectionString; Rows and Columns get their counts.</summary>
        Public Function ExecuteDataTable(ConnectionString As String, Sql As String, ByRef Rows As Integer, ByRef Columns As Integer) As DataTable
            Dim dt As New DataTable
            Using cn As New OleDbConnection(ConnectionString), da As New OleDbDataAdapter(Sql, cn)
                da.Fill(dt)
            End Using
            Rows = dt.Rows.Count
            Columns = dt.Columns.Count
            Return dt
        End Function
    End Module
End Namespace
