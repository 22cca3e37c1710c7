' Stores and reads addenda configuration records kept in the eBOOK book named by BookName, and
' also locates documents in other books by operation id. Each method first resolves the book's
' physical header table through CLS_MAESTRA, using the ConnectionString inherited from
' CLS_BaseDataObject. Writes go through the eBOOK InsertinBook and UpdateinBook functions as
' column/value/type entries. Reads build SQL text against the header table, keep only rows with
' num_doc greater than 0, and turn each row into a CLS_AddendaInfo through GetEntityObject. The
' two operation lookups check INFORMATION_SCHEMA for an OperacionBookId column before deciding how
' to filter.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common.Addendas
Imports FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType

Namespace DataLayer
''' <summary>
''' Data access for addenda records; ConnectionString and ExecuteDatatable used below come from
''' CLS_BaseDataObject.
''' </summary>
Public Class CLS_AddendaDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Logical book name, not a table name; it is passed to GetHeaderTableName and the eBOOK
    ''' insert/update functions, which map it to the physical header table.
    ''' </summary>
    Public Const BookName As String = "eFact_Addendas"

    ''' <summary>
    ''' Builds one CLS_FieldValues entry per column and hands the list to InsertinBook, returning
    ''' the Integer it yields; num_doc is not included here, unlike Update. The column AddendaViewId
    ''' is fed from the property AdddendaViewId as it is spelled.
    ''' </summary>
    Public Function Insert(ByVal AddendaInfo As CLS_AddendaInfo) As Integer
        Try
            Dim FieldsAndValues As New List(Of CLS_FieldValues)
            FieldsAndValues.Add(New CLS_FieldValues("RFC", AddendaInfo.Rfc, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("NombreComercial", AddendaInfo.NombreComercial, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("TipoComprobante", AddendaInfo.TipoComprobante, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaXmlFile", AddendaInfo.AddendaXmlFile, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaType", AddendaInfo.AddendaType, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaBookId", AddendaInfo.AddendaBookId, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaViewId", AddendaInfo.AdddendaViewId, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaComplemento", AddendaInfo.AddendaComplemento, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("IsAddendaGeneral", AddendaInfo.IsAddendaGeneral, FieldType.Bit))
            Insert = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldsAndValues, Nothing, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends the same columns as Insert plus num_doc as the first entry; AddendaInfo.Id is also
    ''' passed separately to UpdateinBook as the record key, so both carry the same value.
    ''' </summary>
    Public Function Update(ByVal AddendaInfo As CLS_AddendaInfo) As Integer
        Try
            Dim FieldsAndValues As New List(Of CLS_FieldValues)
            FieldsAndValues.Add(New CLS_FieldValues("num_doc", AddendaInfo.Id, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("RFC", AddendaInfo.Rfc, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("NombreComercial", AddendaInfo.NombreComercial, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("TipoComprobante", AddendaInfo.TipoComprobante, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaXmlFile", AddendaInfo.AddendaXmlFile, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaType", AddendaInfo.AddendaType, FieldType.Text))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaBookId", AddendaInfo.AddendaBookId, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaViewId", AddendaInfo.AdddendaViewId, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("AddendaComplemento", AddendaInfo.AddendaComplemento, FieldType.Numeric))
            FieldsAndValues.Add(New CLS_FieldValues("IsAddendaGeneral", AddendaInfo.IsAddendaGeneral, FieldType.Bit))
            Update = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldsAndValues, Nothing, AddendaInfo.Id, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up one addenda by RFC and TipoComprobante, both compared as quoted strings with each
    ''' single quote doubled, so an RFC of AB'C is sent as 'AB''C'. Returns Nothing when no row
    ''' matches.
    ''' </summary>
    Public Function GetAddenda(ByVal AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
        Dim Addenda As CLS_AddendaInfo = Nothing
        Dim query As String
        Dim result As DataTable
        Dim Row As DataRow
        Dim TableName As String
        Try
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            TableName = Maestra.GetHeaderTableName(CLS_AddendaDAO.BookName)
            query = String.Format("select * from {0} where (num_doc>0)and({1}='{2}') and ({3}='{4}');",
                                   TableName,
                                   "RFC", Replace(AddendaInfo.Rfc, "'", "''"),
                                   "TipoComprobante", Replace(AddendaInfo.TipoComprobante.ToString(), "'", "''"))
            result = SqlHelper.ExecuteDatatable(query, Me.ConnectionString)
            If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                ' A single match is used directly; with several matches the DataTable is filtered
                ' again in memory.
                If result.Rows.Count = 1 Then
                    Row = result.Rows(0)
                Else
                    ' The DataTable filter compares TipoComprobante unquoted, so it is evaluated
                    ' as a number against the column, and the first row that passes is taken.
                    Dim Rows() As DataRow = result.Select(String.Format("{0} = {1}", "TipoComprobante", AddendaInfo.TipoComprobante), "", DataViewRowState.CurrentRows)
                    If Rows.Length > 0 Then
                        Row = Rows(0)
                    Else
                        ' If the in-memory filter keeps no row, the first row of the query result
                        ' is used instead, so a match from the database always yields an object.
                        Row = result.Rows(0)
                    End If
                End If
                Addenda = Me.GetEntityObject(Row)
            End If
            Return Addenda
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw header table rows with num_doc greater than 0, unmapped, through the base
    ''' class ExecuteDatatable with no parameters.
    ''' </summary>
    Public Function GetAddendasTable() As DataTable
        Try
            Dim query As String
            Dim TableName As String
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            TableName = Maestra.GetHeaderTableName(CLS_AddendaDAO.BookName)
            query = String.Format("select * from {0} where (num_doc>0);",
                                  TableName)
            Return Me.ExecuteDatatable(query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same query as GetAddendasTable but mapped into objects; returns an empty list, not Nothing,
    ''' when there are no rows.
    ''' </summary>
    Public Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
        Dim query As String
        Dim result As DataTable
        Dim Row As DataRow
        Dim TableName As String
        Dim AddendaList As List(Of CLS_AddendaInfo)
        Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Try
            Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            TableName = Maestra.GetHeaderTableName(CLS_AddendaDAO.BookName)
            query = String.Format("select * from {0} where (num_doc>0)", TableName)
            result = Me.ExecuteDatatable(query, Nothing, Nothing)
            AddendaList = New List(Of CLS_AddendaInfo)
            If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                For Each Row In result.Rows
                    AddendaList.Add(Me.GetEntityObject(Row))
                Next
            End If
            Return AddendaList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Query by example: each property of AddendaInfo adds a WHERE condition only when it differs
    ''' from the value a freshly constructed CLS_AddendaInfo holds, so a property equal to that
    ''' default cannot be searched for. Returns Nothing when AddendaInfo is Nothing or when no row
    ''' matches.
    ''' </summary>
    Public Function FindBy(ByVal AddendaInfo As CLS_AddendaInfo) As List(Of CLS_AddendaInfo)
        Dim FoundList As List(Of CLS_AddendaInfo) = Nothing
        Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim TableName As String
        Dim query As String
        Dim result As DataTable
        Dim where As String
        Dim Addenda As CLS_AddendaInfo
        Try
            If AddendaInfo IsNot Nothing Then
                Addenda = New CLS_AddendaInfo()
                ' The WHERE text starts with the num_doc condition, so it is never empty and every
                ' following condition is joined with " and ".
                where = "where (NUM_DOC>0)"
                ' Example: Id 5 and Rfc "X" with every other property at its default gives "where
                ' (NUM_DOC>0) and (NUM_DOC=5) and (RFC='X')".
                If Addenda.Id <> AddendaInfo.Id Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("(NUM_DOC={0})", AddendaInfo.Id)
                End If
                If Addenda.Rfc <> AddendaInfo.Rfc Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("(RFC='{0}')", Replace(AddendaInfo.Rfc, "'", "''"))
                End If
                If Addenda.NombreComercial <> AddendaInfo.NombreComercial Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("(NombreComercial='{0}')", Replace(AddendaInfo.NombreComercial, "'", "''"))
                End If
                ' Numeric columns are written unquoted; text columns are quoted with single quotes
                ' doubled.
                If Addenda.TipoComprobante <> AddendaInfo.TipoComprobante Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "TipoComprobante", AddendaInfo.TipoComprobante)
                End If
                If Addenda.AddendaXmlFile <> AddendaInfo.AddendaXmlFile Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("(AddendaXmlFile='{0}')", Replace(AddendaInfo.AddendaXmlFile, "'", "''"))
                End If
                If Addenda.AddendaType <> AddendaInfo.AddendaType Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "AddendaType", AddendaInfo.AddendaType)
                End If
                If Addenda.AddendaBookId <> AddendaInfo.AddendaBookId Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "AddendaBookId", AddendaInfo.AddendaBookId)
                End If
                If Addenda.AdddendaViewId <> AddendaInfo.AdddendaViewId Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "AddendaViewId", AddendaInfo.AdddendaViewId)
                End If
                If Addenda.AddendaComplemento <> AddendaInfo.AddendaComplemento Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "AddendaComplemento", AddendaInfo.AddendaComplemento)
                End If
                ' The Boolean is written as 1 or 0 to compare against the bit column.
                If Addenda.IsAddendaGeneral <> AddendaInfo.IsAddendaGeneral Then
                    where &= IIf(where.Trim() = String.Empty, "", " and ") & String.Format("({0}={1})", "IsAddendaGeneral", IIf(AddendaInfo.IsAddendaGeneral, 1, 0))
                End If
                Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = Maestra.GetHeaderTableName(CLS_AddendaDAO.BookName)
                query = String.Format("select * from {0} {1};", TableName, where)
                ' Runs the query through SqlHelper with this object's connection string rather
                ' than through the base class ExecuteDatatable.
                result = SqlHelper.ExecuteDatatable(query, Me.ConnectionString)
                If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                    FoundList = New List(Of CLS_AddendaInfo)
                    For Each Row As DataRow In result.Rows
                        Addenda = Me.GetEntityObject(Row)
                        FoundList.Add(Addenda)
                    Next
                End If
            End If
            Return FoundList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copies one header row into a new CLS_AddendaInfo. A DBNull in most columns becomes 0 or an
    ''' empty string; for TipoComprobante, AddendaViewId and IsAddendaGeneral a DBNull leaves the
    ''' value set by the constructor.
    ''' </summary>
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_AddendaInfo
        Try
            Dim AddendaInfo As New CLS_AddendaInfo()
            AddendaInfo.Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
            AddendaInfo.Rfc = IIf(Not IsDBNull(Row("RFC")), Row("RFC"), "")
            AddendaInfo.NombreComercial = IIf(Not IsDBNull(Row("NombreComercial")), Row("NombreComercial"), "")
            If Not IsDBNull(Row("TipoComprobante")) Then
                ' The value is converted through String before assignment to TipoComprobante.
                AddendaInfo.TipoComprobante = CType(Row("TipoComprobante"), String)
            End If
            AddendaInfo.AddendaXmlFile = IIf(Not IsDBNull(Row("AddendaXmlFile")), Row("AddendaXmlFile"), "")
            AddendaInfo.AddendaType = IIf(Not IsDBNull(Row("AddendaType")), Row("AddendaType"), 0)
            AddendaInfo.AddendaBookId = IIf(Not IsDBNull(Row("AddendaBookId")), Row("AddendaBookId"), 0)
            If Not IsDBNull(Row("AddendaViewId")) Then
                AddendaInfo.AdddendaViewId = CType(Row("AddendaViewId"), Integer)
            End If
            AddendaInfo.AddendaComplemento = IIf(Not IsDBNull(Row("AddendaComplemento")), Row("AddendaComplemento"), 0)
            If Not IsDBNull(Row("IsAddendaGeneral")) Then
                AddendaInfo.IsAddendaGeneral = CType(Row("IsAddendaGeneral"), Boolean)
            End If
            Return AddendaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns num_doc of the document in book BookId whose OperacionId equals OperationId, also
    ''' matching OperacionBookId when that column exists. The table name comes through this object's
    ''' ConnectionString, while both queries run against CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function GetAddendaDocumentId(ByVal BookId As Integer, ByVal OperationId As Integer, ByVal OperationBookId As Integer) As Integer
        Try
            Dim query As String
            Dim NumDoc As Integer
            Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' This local BookName holds a physical table name and hides the class constant of the
            ' same name inside this method.
            Dim BookName As String
            Dim HasOperationBookId As Boolean

            'Recuperamos el nombre de la tabla de encabezados.
            Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            BookName = Maestra.GetHeaderTableName(BookId)
            ' An empty or null table name means the book could not be resolved, and an exception
            ' is raised.
            If Not String.IsNullOrEmpty(BookName) Then
                ' The batch returns bit 1 when the header table has an OperacionBookId column and
                ' bit 0 otherwise, which the next line reads as a Boolean.
                query = String.Format("IF exists (Select column_name From INFORMATION_SCHEMA.COLUMNS Where TABLE_NAME = '{0}' and COLUMN_NAME = '{1}') select convert(bit, 1); else select convert(bit, 0);", BookName, "OperacionBookId")
                HasOperationBookId = CType(SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString), Boolean)
                If HasOperationBookId Then
                    query = String.Format("select isnull(num_doc, 0) from {0} where {1} = {2} and {3} = {4}", BookName, "OperacionId", OperationId, "OperacionBookId", OperationBookId)
                Else
                    query = String.Format("select isnull(num_doc, 0) from {0} where {1} = {2}", BookName, "OperacionId", OperationId)
                End If
                ' ExecuteScalar yields the first column of the first row, so only one num_doc is
                ' returned even if several rows match.
                NumDoc = CType(SqlHelper.ExecuteScalar(query.ToString(), CONFIG.SystemConnectionString), Integer)
            Else
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookId))
            End If
            Return NumDoc
        Catch ex As Exception
            ' Any failure, including the missing-table case, is rethrown as a new Exception whose
            ' message is prefixed with a class-and-method label and also written to the console.
            Dim Message As String = String.Format("CLS_AddendaDAO.GetAddendaDocumentForOperation: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns every column of the rows matching the operation in book BookId, deciding about
    ''' OperacionBookId inside one SQL Server batch on this object's connection string.
    ''' </summary>
    Public Function GetAddendaDocumentIdTable(ByVal BookId As Integer, ByVal OperationId As Integer, ByVal OperationBookId As Integer) As DataTable
        Try
            Dim query As StringBuilder
            Dim Table As DataTable
            Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim BookName As String

            'Recuperamos el nombre de la tabla de encabezados.
            Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            BookName = Maestra.GetHeaderTableName(BookId)
            If Not String.IsNullOrEmpty(BookName) Then
                query = New StringBuilder
                query.AppendLine(String.Format("IF exists (Select column_name From INFORMATION_SCHEMA.COLUMNS Where TABLE_NAME = '{0}' and COLUMN_NAME = '{1}') {2}", BookName, "OperacionBookId", vbCrLf))
                query.AppendLine(String.Format("Begin {0}", vbCrLf))
                ' The branch that names OperacionBookId is wrapped in exec so SQL Server compiles
                ' that statement only when it runs; written directly, the batch would fail to
                ' compile against tables that lack the column.
                query.AppendLine(String.Format("exec('select * from {0} where {1} = {2} and {3} = {4}') {5}", BookName, "OperacionId", OperationId, "OperacionBookId", OperationBookId, vbCrLf))
                query.AppendLine(String.Format("End {0}", vbCrLf))
                query.AppendLine(String.Format("Else {0}", vbCrLf))
                ' Tables without OperacionBookId are filtered on OperacionId alone.
                query.AppendLine(String.Format("select * from {0} where {1} = {2} {3}", BookName, "OperacionId", OperationId, vbCrLf))
                Table = SqlHelper.ExecuteDatatable(query.ToString(), Me.ConnectionString)
            Else
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookId))
            End If
            Return Table
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaDAO.GetAddendaDocumentIdTable: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Changes the AddendaXmlFile column of the addenda header table to text only while its current
    ''' type is nvarchar, so once converted, further calls change nothing.
    ''' </summary>
    Public Sub AlterTableFieldAddenda()
        Try
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim BookName As String = Maestra.GetHeaderTableName(CLS_AddendaDAO.BookName)
            Dim query As String = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin      ALTER TABLE {0} ALTER COLUMN {1} text end", BookName, "AddendaXmlFile")
            SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
End Namespace
