' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess.CLS_SMO (SQL Server management objects): CopyDatabase
' creates the target database when missing and copies every table of the source, with its rows, through SqlClient.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess.EntityObjects

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class CLS_SMO
        ''' <summary>True when every table was copied; False on any failure.</summary>
        Public Function CopyDatabase(Source As CLS_SQLConnectionInfo, Target As CLS_SQLConnectionInfo) As Boolean
            Try
                Using master As New SqlConnection(Target.ConnectionString("master"))
                    master.Open()
                    Dim exists As New SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = @n", master)
                    exists.Parameters.AddWithValue("@n", Target.Database)
                    If CInt(exists.ExecuteScalar()) = 0 Then Call New SqlCommand("CREATE DATABASE [" & Target.Database.Replace("]", "]]") & "]", master).ExecuteNonQuery()
                End Using
                Using src As New SqlConnection(Source.ConnectionString()), tgt As New SqlConnection(Target.ConnectionString())
                    src.Open() : tgt.Open()
                    Dim cols As New DataTable()
                    Using da As New SqlDataAdapter("SELECT c.* FROM INFORMATION_SCHEMA.COLUMNS c JOIN INFORMATION_SCHEMA.TABLES t ON t.TABLE_NAME = c.TABLE_NAME WHERE t.TABLE_TYPE = 'BASE TABLE' ORDER BY c.TABLE_NAME, c.ORDINAL_POSITION", src)
                        da.Fill(cols)
                    End Using
                    For Each table In cols.Rows.Cast(Of DataRow)().GroupBy(Function(r) CStr(r("TABLE_NAME")))
                        Dim name = "[" & table.Key.Replace("]", "]]") & "]"
                        Dim defs = table.Select(Function(r) "[" & CStr(r("COLUMN_NAME")).Replace("]", "]]") & "] " & TypeText(r) & If(CStr(r("IS_NULLABLE")) = "NO", " NOT NULL", " NULL"))
                        Call New SqlCommand("CREATE TABLE " & name & " (" & String.Join(", ", defs) & ")", tgt).ExecuteNonQuery()
                        Using reader = New SqlCommand("SELECT * FROM " & name, src).ExecuteReader(), bulk As New SqlBulkCopy(tgt) With {.DestinationTableName = name, .BulkCopyTimeout = 0}
                            bulk.WriteToServer(reader)
                        End Using
                    Next
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function

        ''' <summary>The column's SQL type with its length, or precision and scale, as INFORMATION_SCHEMA gives them.</summary>
        Private Shared Function TypeText(Column As DataRow) As String
            Dim value = Function(n As String) If(Column.Table.Columns.Contains(n) AndAlso Column(n) IsNot DBNull.Value, CInt(Column(n)), CType(Nothing, Integer?))
            Dim type = CStr(Column("DATA_TYPE"))
            Dim length = value("CHARACTER_MAXIMUM_LENGTH")
            If length.HasValue AndAlso (type.Contains("char") OrElse type.Contains("binary")) Then Return type & "(" & If(length.Value < 0, "max", length.Value.ToString()) & ")"
            If (type = "decimal" OrElse type = "numeric") AndAlso value("NUMERIC_PRECISION").HasValue Then Return type & "(" & value("NUMERIC_PRECISION").Value & "," & value("NUMERIC_SCALE").GetValueOrDefault() & ")"
            Return type
        End Function
    End Class
End Namespace
