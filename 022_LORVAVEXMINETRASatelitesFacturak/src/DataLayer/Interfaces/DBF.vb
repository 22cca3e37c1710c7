Imports System.Data.OleDb

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' dBASE/FoxPro tables (.dbf, the AdminPaq/Contpaq files) read through OLE DB: the folder of the
    ''' table is the data source and each file a table.
    ''' </summary>
    Public NotInheritable Class DBF
        Private Sub New()
        End Sub

        ''' <summary>The connection string of the folder holding the table (a path of a .dbf file or of its folder).</summary>
        Public Shared Function DBFConnectionString(Path As String) As String
            Dim folder = If(IO.Directory.Exists(Path), Path, IO.Path.GetDirectoryName(Path))
            Return String.Format("Provider=VFPOLEDB.1;Data Source={0};Collating Sequence=machine;", folder)
        End Function

        ''' <summary>The rows Sql reads through ConnectionString.</summary>
        Public Shared Function ExecuteDataTable(ConnectionString As String, Sql As String) As DataTable
            Dim dt As New DataTable
            Using cn As New OleDbConnection(ConnectionString), da As New OleDbDataAdapter(Sql, cn)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
