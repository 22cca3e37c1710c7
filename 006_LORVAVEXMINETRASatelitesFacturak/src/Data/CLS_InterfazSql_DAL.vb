' Runs plain SQL Server statements through SqlHelper against an external interface table. It can
' read rows with a caller-chosen column list and filter, list a table's column names, stamp a
' status onto the row with a given UUID, and delete rows that already carry a status.
' UpdateExternalImportationStatus and DeleteProcessed form a mark-then-purge cycle. A row is
' stamped only while its status is blank, and only rows with a non-blank status are deleted.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Data
Public Class CLS_InterfazSql_DAL
    Private _ConnectionString As String

    Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    Sub New()
        If Not String.IsNullOrEmpty(Procnasa.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Fields, TableName and Filter are pasted verbatim into the statement. Filter is passed
    ''' without the "where" keyword, and a blank Filter returns every row. The returned table is
    ''' named after TableName.
    ''' </summary>
    Public Function GetComprobantes(ByVal TableName As String, ByVal Fields As String, ByVal Filter As String) As DataTable
        Try
            If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el nombre de la tabla.")
            Dim strFilter As String = String.Empty
            If Not String.IsNullOrWhiteSpace(Filter) Then
                strFilter = String.Format("where {0}", Filter)
            End If
            Dim oTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("select {0} from {1} {2}", Fields, TableName, strFilter), Me.ConnectionString, 600)
            oTable.TableName = TableName
            Return oTable

        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Returns the column names of TableName from information_schema, or Nothing when nothing
    ''' matches, for example when the table does not exist. A non-blank vConnectionString overrides
    ''' the instance connection string for this call only.
    ''' </summary>
    Public Function GetTableColumns(ByVal TableName As String, Optional ByVal vConnectionString As String = "") As List(Of String)
        Try
            If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el nombre de la tabla.")
            Dim oDT As DataTable = SqlHelper.ExecuteDatatable(String.Format("select COLUMN_NAME from information_schema.columns where TABLE_NAME = '{0}'", TableName.Replace("'", "''")), If(String.IsNullOrWhiteSpace(vConnectionString), Me.ConnectionString, vConnectionString))
            If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                ' The function name serves as the result variable, so the list built here is what
                ' the method returns.
                GetTableColumns = New List(Of String)
                For Each oRow As DataRow In oDT.Rows
                    GetTableColumns.Add(oRow("COLUMN_NAME").ToString)
                Next
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes Status into StatusFieldName only on rows whose status is still Nothing or blank, so a
    ''' status already set is never overwritten. Returns the affected row count, which is 0 when the
    ''' UUID is absent or the row was already stamped.
    ''' </summary>
    Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal UUIDFieldName As String, ByVal UUID As String, ByVal StatusFieldName As String, ByVal Status As String) As Integer
        Try
            If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el parámetro <TableName>")
            If String.IsNullOrWhiteSpace(UUIDFieldName) Then Throw New Exception("No se recibió el parámetro <UUIDFieldName>")
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se recibió el parámetro <UUID>")
            If String.IsNullOrWhiteSpace(StatusFieldName) Then Throw New Exception("No se recibió el parámetro <StatusFieldName>")
            Return SqlHelper.ExecuteNonQuery(String.Format("update {0} set {1} = '{2}' where {3} = '{4}' and rtrim(isnull({1},'')) = ''", TableName, StatusFieldName, Funciones.sqlEscape(Status), UUIDFieldName, UUID.Replace("'", "''")), Me.ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Deletes every row whose status field holds any non-blank text. TableName and FieldStatus are
    ''' pasted into the statement unchecked.
    ''' </summary>
    Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
        Try
            Return SqlHelper.ExecuteNonQuery(String.Format("Delete from {0} where rtrim(isnull({1},'')) <> ''", TableName, FieldStatus), Me.ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
