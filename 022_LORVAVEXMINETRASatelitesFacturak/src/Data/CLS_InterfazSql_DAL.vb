' Runs ad-hoc SQL Server statements through SqlHelper against a configurable connection string.
' They read rows from any table, list a table's columns from information_schema, stamp a status on
' a row found by UUID, and delete rows whose status is filled. UpdateExternalImportationStatus
' writes only into a blank status and DeleteProcessed removes only non-blank ones, so a row is
' marked once and the mark then makes it eligible for purging. Failures are rethrown as a new
' Exception prefixed with the method name.
Option Explicit On
Option Strict On
Imports System.Data
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Data
    Public Class CLS_InterfazSql_DAL
        Public Property ConnectionString As String
        Public Sub New()
            If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        ''' <summary>
        ''' Fields, TableName and Filter are inserted as raw SQL text. Filter must omit the WHERE
        ''' keyword, because one is added when Filter has text.
        ''' </summary>
        Public Function GetComprobantes(ByVal TableName As String, ByVal Fields As String, ByVal Filter As String) As DataTable
            Try
                If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el nombre de la tabla.")

                Dim vPlusFilter As String = String.Empty

                If Not String.IsNullOrWhiteSpace(Filter) Then vPlusFilter = String.Format("where {0}", Filter)

                Dim sql As String = String.Format("select {0} from {1} {2}", Fields, TableName, vPlusFilter)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString, 600)
                ' Naming the table after its source lets callers tell returned tables apart.
                dt.TableName = TableName

                Return dt

            Catch ex As Exception
                Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene la lista de columnas de una tabla
        ''' </summary>
        ''' <param name="TableName">Nombre de la tabla</param>
        ''' <param name="vConnectionString">ConnectionString</param>
        ''' <returns>Objeto List(Of String)</returns>
        Public Function GetTableColumns(ByVal TableName As String, Optional ByVal vConnectionString As String = "") As List(Of String)
            Try
                If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el nombre de la tabla.")
                ' Only TableName goes through sqlEscape. The match is on TABLE_NAME alone, so
                ' tables of the same name in different schemas of the database all contribute
                ' columns.
                Dim sql As String = String.Format("select COLUMN_NAME from information_schema.columns where TABLE_NAME = '{0}'", PROCNASA.Funciones.sqlEscape(TableName))
                ' An explicit connection string wins, and a blank one falls back to the
                ' instance's.
                Dim dtResults As DataTable = SqlHelper.ExecuteDatatable(sql, If(String.IsNullOrWhiteSpace(vConnectionString), ConnectionString, vConnectionString))
                If dtResults IsNot Nothing AndAlso dtResults.Rows.Count > 0 Then
                    Dim lResult As New List(Of String)
                    For Each Row As DataRow In dtResults.Rows
                        lResult.Add(Row("COLUMN_NAME").ToString)
                    Next
                    Return lResult
                Else
                    ' An unknown table yields Nothing, not an empty list.
                    Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function

        Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal UUIDFieldName As String, ByVal UUID As String, ByVal StatusFieldName As String, ByVal Status As String) As Integer
            Try
                If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el parámetro <TableName>")
                If String.IsNullOrWhiteSpace(UUIDFieldName) Then Throw New Exception("No se recibió el parámetro <UUIDFieldName>")
                If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se recibió el parámetro <UUID>")
                If String.IsNullOrWhiteSpace(StatusFieldName) Then Throw New Exception("No se recibió el parámetro <StatusFieldName>")

                ' The rtrim(isnull(...)) = '' guard updates only rows whose status is null or
                ' blank. The returned count is 0 both when the UUID is absent and when it was
                ' already stamped.
                Dim sql As String = String.Format("update {0} set {1} = '{2}' where {3} = '{4}' and rtrim(isnull({1},'')) = ''", TableName, StatusFieldName, PROCNASA.Funciones.sqlEscape(Status), UUIDFieldName, PROCNASA.Funciones.sqlEscape(UUID))

                Return SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function

        Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
            Try
                ' This deletes every row whose status field holds any non-blank value. No argument
                ' is validated here.
                Dim sql As String = String.Format("Delete from {0} where rtrim(isnull({1},'')) <> ''", TableName, FieldStatus)
                Return SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
