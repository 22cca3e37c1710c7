' Reads and writes addenda records kept in the "eFact_Addendas" book. Before each query,
' CLS_MAESTRA.GetHeaderTableName turns the book name into its physical header table name. Writes
' go through the inherited InsertinBook and UpdateinBook as lists of typed field/value pairs.
' Reads build SQL text and turn each row into a CLS_AddendaInfo through GetEntityObject, and the
' addenda queries exclude rows whose num_doc is zero or less. Two lookups find a document's
' num_doc in any book's header table by operation id, adapting to whether that table has an
' OperacionBookId column, and one routine changes the AddendaXmlFile column from nvarchar to text.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace DataLayer
    Public Class CLS_AddendaDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Logical book name that every addenda method resolves to the actual header table name, so
        ''' no SQL here hard-codes the table.
        ''' </summary>
        Public Const BookName As String = "eFact_Addendas"
        ''' <summary>
        ''' Sends the nine addenda columns as name/value/type triples, where the field type tells
        ''' the inherited InsertinBook how to treat each value. Unlike Update, num_doc is not
        ''' supplied, and the Integer result is whatever InsertinBook returns.
        ''' </summary>
        Public Function Insert(AddendaInfo As CLS_AddendaInfo) As Integer
            Try
                Dim NewHeaderValues As New List(Of CLS_FieldValues)
                NewHeaderValues.Add(New CLS_FieldValues("RFC", AddendaInfo.Rfc, ModEnums.FieldType.Text))
                NewHeaderValues.Add(New CLS_FieldValues("NombreComercial", AddendaInfo.NombreComercial, ModEnums.FieldType.Text))
                NewHeaderValues.Add(New CLS_FieldValues("TipoComprobante", AddendaInfo.TipoComprobante, ModEnums.FieldType.Numeric))
                NewHeaderValues.Add(New CLS_FieldValues("AddendaXmlFile", AddendaInfo.AddendaXmlFile, ModEnums.FieldType.Text))
                NewHeaderValues.Add(New CLS_FieldValues("AddendaType", AddendaInfo.AddendaType, ModEnums.FieldType.Text))
                NewHeaderValues.Add(New CLS_FieldValues("AddendaBookId", AddendaInfo.AddendaBookId, ModEnums.FieldType.Numeric))
                ' The entity property spelled AdddendaViewId feeds the table column AddendaViewId;
                ' the two spellings must each stay as they are to match the entity and the table.
                NewHeaderValues.Add(New CLS_FieldValues("AddendaViewId", AddendaInfo.AdddendaViewId, ModEnums.FieldType.Numeric))
                NewHeaderValues.Add(New CLS_FieldValues("AddendaComplemento", AddendaInfo.AddendaComplemento, ModEnums.FieldType.Numeric))
                NewHeaderValues.Add(New CLS_FieldValues("IsAddendaGeneral", AddendaInfo.IsAddendaGeneral, ModEnums.FieldType.Logical))

                Insert = InsertinBook(BookName, NewHeaderValues, Nothing, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sends the same columns as Insert plus num_doc, and also passes Id on its own to
        ''' UpdateinBook to name the record to change, so AddendaInfo.Id must belong to an existing
        ''' record.
        ''' </summary>
        Public Function Update(AddendaInfo As CLS_AddendaInfo) As Integer
            Try
                Dim UpdateHeaderValues As New List(Of CLS_FieldValues)
                UpdateHeaderValues.Add(New CLS_FieldValues("num_doc", AddendaInfo.Id, ModEnums.FieldType.Numeric))
                UpdateHeaderValues.Add(New CLS_FieldValues("RFC", AddendaInfo.Rfc, ModEnums.FieldType.Text))
                UpdateHeaderValues.Add(New CLS_FieldValues("NombreComercial", AddendaInfo.NombreComercial, ModEnums.FieldType.Text))
                UpdateHeaderValues.Add(New CLS_FieldValues("TipoComprobante", AddendaInfo.TipoComprobante, ModEnums.FieldType.Numeric))
                UpdateHeaderValues.Add(New CLS_FieldValues("AddendaXmlFile", AddendaInfo.AddendaXmlFile, ModEnums.FieldType.Text))
                UpdateHeaderValues.Add(New CLS_FieldValues("AddendaType", AddendaInfo.AddendaType, ModEnums.FieldType.Text))
                UpdateHeaderValues.Add(New CLS_FieldValues("AddendaBookId", AddendaInfo.AddendaBookId, ModEnums.FieldType.Numeric))
                UpdateHeaderValues.Add(New CLS_FieldValues("AddendaViewId", AddendaInfo.AdddendaViewId, ModEnums.FieldType.Numeric))
                UpdateHeaderValues.Add(New CLS_FieldValues("AddendaComplemento", AddendaInfo.AddendaComplemento, ModEnums.FieldType.Numeric))
                UpdateHeaderValues.Add(New CLS_FieldValues("IsAddendaGeneral", AddendaInfo.IsAddendaGeneral, ModEnums.FieldType.Logical))

                Update = UpdateinBook(BookName, UpdateHeaderValues, Nothing, AddendaInfo.Id, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up one addenda by Rfc and TipoComprobante only, ignoring every other property of
        ''' the argument. Returns Nothing when no row matches.
        ''' </summary>
        Public Function GetAddenda(AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
            Try
                Dim Result As CLS_AddendaInfo = Nothing
                Dim sqlTable As DataTable
                Dim Row As DataRow
                Dim HeaderTableName As String
                Dim manager As CLS_MAESTRA = New CLS_MAESTRA()
                manager.ConnectionString = Me.ConnectionString
                HeaderTableName = manager.GetHeaderTableName(BookName)
                ' Single quotes are doubled before the values go into the SQL literals, so an RFC
                ' such as O'X is written as 'O''X'.
                sqlTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}')" & " and ({3}='{4}');",
                                                                     HeaderTableName, "RFC", Replace(AddendaInfo.Rfc, "'", "''"), "TipoComprobante", Replace(AddendaInfo.TipoComprobante.ToString, "'", "''")),
                                                                     Me.ConnectionString)
                ' A Nothing table is handled the same as an empty result, leaving Result as
                ' Nothing.
                If ((Not sqlTable Is Nothing) AndAlso (sqlTable.Rows.Count > 0)) Then
                    ' With several matches, the row comes from DataTable.Select on
                    ' TipoComprobante, falling back to the first row if Select finds none. For
                    ' example, three rows that all have TipoComprobante 1 yield the first row
                    ' Select returns.
                    If sqlTable.Rows.Count = 1 Then
                        Row = sqlTable.Rows(0)
                    Else
                        Dim AddendaRows As DataRow() =
                sqlTable.Select(String.Format("{0} = {1}", "TipoComprobante", AddendaInfo.TipoComprobante), "", DataViewRowState.CurrentRows)
                        If (AddendaRows.Length > 0) Then
                            Row = AddendaRows(0)
                        Else
                            Row = sqlTable.Rows(0)
                        End If
                    End If
                    Result = GetEntityObject(Row)
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every addenda row with a positive num_doc as an unmapped DataTable, fetched
        ''' through the inherited ExecuteDatatable rather than SqlHelper, so callers see the table's
        ''' raw columns.
        ''' </summary>
        Public Function GetAddendasTable() As DataTable
            Try
                Dim Result As DataTable
                Dim sql As String
                Dim HeaderTableName As String
                Dim manager As CLS_MAESTRA = New CLS_MAESTRA()
                manager.ConnectionString = Me.ConnectionString
                HeaderTableName = manager.GetHeaderTableName(BookName)
                sql = String.Format("select * from {0} where (num_doc>0);",
                                    HeaderTableName)
                Result = ExecuteDatatable(sql, Nothing, Nothing)
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs the same query as GetAddendasTable but maps each row through GetEntityObject. When
        ''' there are no rows the result is an empty list, not Nothing, unlike FindBy.
        ''' </summary>
        Public Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
            Try
                Dim Result As List(Of CLS_AddendaInfo)
                Dim sql As String
                Dim sqlTable As DataTable
                Dim Row As DataRow
                Dim HeaderTableName As String
                Dim manager As CLS_MAESTRA = New CLS_MAESTRA()
                manager.ConnectionString = Me.ConnectionString
                HeaderTableName = manager.GetHeaderTableName(BookName)
                sql = String.Format("select * from {0} where (num_doc>0)", HeaderTableName)
                sqlTable = ExecuteDatatable(sql, Nothing, Nothing)
                Result = New List(Of CLS_AddendaInfo)
                If ((Not sqlTable Is Nothing) AndAlso (sqlTable.Rows.Count > 0)) Then
                    For Each Row In sqlTable.Rows
                        Result.Add(GetEntityObject(Row))
                    Next
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Query by example: a fresh CLS_AddendaInfo supplies the default of each property, and
        ''' only the argument's properties that differ from that default become AND conditions. A
        ''' property deliberately set to its default value therefore cannot be searched for. Returns
        ''' Nothing both for a Nothing argument and when no row matches.
        ''' </summary>
        Public Function FindBy(AddendaInfo As CLS_AddendaInfo) As List(Of CLS_AddendaInfo)
            Try
                Dim Result As List(Of CLS_AddendaInfo) = Nothing
                Dim sqlTable As DataTable
                Dim sqlWhere As String
                Dim HeaderTableName As String
                Dim VerbaToAdd As String
                Dim FilterAddenda As CLS_AddendaInfo

                If Not AddendaInfo Is Nothing Then
                    FilterAddenda = New CLS_AddendaInfo()
                    ' Because the clause starts non-empty, every IIf below picks the " and "
                    ' joiner. For example, with only Rfc set to ABC the clause becomes where
                    ' (NUM_DOC>0) and (RFC='ABC').
                    sqlWhere = "where " & String.Format("(NUM_DOC>0)")
                    'Id
                    If FilterAddenda.Id <> AddendaInfo.Id Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("(NUM_DOC={0})", AddendaInfo.Id)
                    End If
                    'Rfc
                    If FilterAddenda.Rfc <> AddendaInfo.Rfc Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("(RFC='{0}')", Replace(AddendaInfo.Rfc, "'", "''"))
                    End If
                    'NombreComercial
                    If FilterAddenda.NombreComercial <> AddendaInfo.NombreComercial Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("(NombreComercial='{0}')", Replace(AddendaInfo.NombreComercial, "'", "''"))
                    End If
                    'TipoComprobante
                    If FilterAddenda.TipoComprobante <> AddendaInfo.TipoComprobante Then
                        VerbaToAdd = " and "
                        ' TipoComprobante and AddendaComplemento are compared as quoted literals,
                        ' while NUM_DOC, AddendaBookId and AddendaViewId are written unquoted.
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}='{1}')", "TipoComprobante", Replace(AddendaInfo.TipoComprobante, "'", "''"))
                    End If
                    'AddendaXmlFile
                    If FilterAddenda.AddendaXmlFile <> AddendaInfo.AddendaXmlFile Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("(AddendaXmlFile='{0}')", Replace(AddendaInfo.AddendaXmlFile, "'", "''"))
                    End If
                    'AddendaType
                    If FilterAddenda.AddendaType <> AddendaInfo.AddendaType Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}='{1}')", "AddendaType", Replace(AddendaInfo.AddendaType, "'", "''"))
                    End If
                    'AddendaBookId
                    If FilterAddenda.AddendaBookId <> AddendaInfo.AddendaBookId Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}={1})", "AddendaBookId", AddendaInfo.AddendaBookId)
                    End If
                    'AddendaViewId
                    If FilterAddenda.AdddendaViewId <> AddendaInfo.AdddendaViewId Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}={1})", "AddendaViewId", AddendaInfo.AdddendaViewId)
                    End If
                    'AddendaComplemento
                    If FilterAddenda.AddendaComplemento <> AddendaInfo.AddendaComplemento Then
                        VerbaToAdd = " and "
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}='{1}')", "AddendaComplemento", Replace(AddendaInfo.AddendaComplemento, "'", "''"))
                    End If
                    'IsAddendaGeneral
                    If FilterAddenda.IsAddendaGeneral <> AddendaInfo.IsAddendaGeneral Then
                        VerbaToAdd = " and "
                        ' The Boolean goes into the SQL as 1 or 0 rather than as the text True or
                        ' False.
                        sqlWhere = sqlWhere & IIf(sqlWhere.Trim() = String.Empty, "",
                                   VerbaToAdd) & String.Format("({0}={1})", "IsAddendaGeneral", IIf(AddendaInfo.IsAddendaGeneral, 1, 0))
                    End If
                    Dim manager As CLS_MAESTRA = New CLS_MAESTRA()
                    manager.ConnectionString = Me.ConnectionString
                    HeaderTableName = manager.GetHeaderTableName(BookName)
                    sqlTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1};",
                                                                         HeaderTableName, sqlWhere),
                                                                         Me.ConnectionString)
                    If ((Not sqlTable Is Nothing) AndAlso (sqlTable.Rows.Count > 0)) Then
                        Result = New List(Of CLS_AddendaInfo)
                        ' FilterAddenda is reused to hold each mapped row, since the default
                        ' baseline is no longer needed once the WHERE clause is built.
                        For Each Row As DataRow In sqlTable.Rows
                            FilterAddenda = GetEntityObject(Row)
                            Result.Add(FilterAddenda)
                        Next
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one header row to a CLS_AddendaInfo. When a column is NULL, text properties become
        ''' an empty string and numeric ones 0. The exceptions are TipoComprobante, AddendaViewId
        ''' and IsAddendaGeneral, which keep whatever the CLS_AddendaInfo constructor set. The row
        ''' must contain all ten columns read here, or indexing by name throws.
        ''' </summary>
        Private Function GetEntityObject(Row As DataRow) As CLS_AddendaInfo
            Try
                Dim NewAddenda As CLS_AddendaInfo = New CLS_AddendaInfo
                With NewAddenda
                    ' IIf evaluates both branches, which does no harm here because reading a
                    ' DBNull cell returns DBNull.Value without throwing. The chosen value is then
                    ' converted to the property's type.
                    .Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
                    .Rfc = IIf(Not IsDBNull(Row("RFC")), Row("RFC"), "")
                    .NombreComercial = IIf(Not IsDBNull(Row("NombreComercial")), Row("NombreComercial"), "")
                    If Not IsDBNull(Row("TipoComprobante")) Then
                        .TipoComprobante = Row("TipoComprobante")
                    End If
                    .AddendaXmlFile = IIf(Not IsDBNull(Row("AddendaXmlFile")), Row("AddendaXmlFile"), "")
                    ' AddendaType falls back to 0 when NULL, although Insert and Update send it as
                    ' a text field.
                    .AddendaType = IIf(Not IsDBNull(Row("AddendaType")), Row("AddendaType"), 0)
                    .AddendaBookId = IIf(Not IsDBNull(Row("AddendaBookId")), Row("AddendaBookId"), 0)
                    If Not IsDBNull(Row("AddendaViewId")) Then
                        .AdddendaViewId = Row("AddendaViewId")
                    End If
                    .AddendaComplemento = IIf(Not IsDBNull(Row("AddendaComplemento")), Row("AddendaComplemento"), 0)
                    If Not IsDBNull(Row("IsAddendaGeneral")) Then
                        .IsAddendaGeneral = Row("IsAddendaGeneral")
                    End If
                End With
                Return NewAddenda
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the num_doc of the document created for an operation in the header table of a book
        ''' given by number. When that table has an OperacionBookId column, the match also requires
        ''' OperationBookId, so equal operation ids from different books are told apart; otherwise
        ''' OperationBookId is ignored.
        ''' </summary>
        Public Function GetAddendaDocumentId(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As Integer
            Try
                Dim Result As Integer
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = ConnectionString
                Dim HeaderTableName = manager.GetHeaderTableName(BookId)
                ' A book number with no header table raises an error instead of building SQL
                ' against an empty table name.
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim sql As String =
                        $"IF exists (Select column_name From INFORMATION_SCHEMA.COLUMNS Where TABLE_NAME = '{HeaderTableName}' and COLUMN_NAME = 'OperacionBookId') select convert(bit, 1); else select convert(bit, 0);"
                    ' The column check and the lookup both run on CONFIG.SystemConnectionString,
                    ' while the table name was resolved with this object's ConnectionString.
                    If CBool(SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)) Then
                        ' isnull turns a NULL num_doc on a matching row into 0. If several rows
                        ' match, the scalar is the first column of the first row returned.
                        sql = $"select isnull(num_doc, 0) from {HeaderTableName} where OperacionId = {OperationId} and OperacionBookId = {OperationBookId}"
                    Else
                        sql = $"select isnull(num_doc, 0) from {HeaderTableName} where OperacionId = {OperationId}"
                    End If
                    Result = SqlHelper.ExecuteScalar(sql.ToString, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception($"No fue posible encontrar la tabla de encabezado del book {BookId}")
                End If
                Return Result
            Catch ex As Exception
                ' Every failure, including the missing-table case above, is written to the console
                ' and rethrown as a new Exception whose message carries a class and method prefix.
                ' Only the original error's message survives.
                Dim msg As String = $"{NameOf(CLS_AddendaDAO)}.GetAddendaDocumentForOperation: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Performs the same lookup as GetAddendaDocumentId but returns all columns of every
        ''' matching row and runs on this object's ConnectionString. It also decides about
        ''' OperacionBookId inside one SQL batch instead of a separate scalar query.
        ''' </summary>
        Public Function GetAddendaDocumentIdTable(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As DataTable
            Try
                Dim Result As DataTable
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = ConnectionString
                Dim HeaderTableName = manager.GetHeaderTableName(BookId)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim sql As New StringBuilder
                    sql.AppendLine($"IF exists (Select column_name From INFORMATION_SCHEMA.COLUMNS Where TABLE_NAME = '{HeaderTableName}' and COLUMN_NAME = 'OperacionBookId') {vbNewLine}")
                    sql.AppendLine($"Begin {vbNewLine}")
                    ' The two-column query is wrapped in exec so SQL Server parses it only when
                    ' this branch runs. Written directly, a table without OperacionBookId would
                    ' make the whole batch fail to compile even though the branch is skipped.
                    sql.AppendLine($"exec('select * from {HeaderTableName} where OperacionId = {OperationId} and OperacionBookId = {OperationBookId}') {vbNewLine}")
                    sql.AppendLine($"End {vbNewLine}")
                    sql.AppendLine($"Else {vbNewLine}")
                    ' Fallback branch for tables without OperacionBookId, where OperationBookId
                    ' plays no part in the match.
                    sql.AppendLine($"select * from {HeaderTableName} where OperacionId = {OperationId} {vbNewLine}")
                    Result = SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
                Else
                    Throw New Exception($"No fue posible encontrar la tabla de encabezado del book {BookId}")
                End If
                Return Result
            Catch ex As Exception
                ' Errors are logged and rethrown with the method name as prefix, as in
                ' GetAddendaDocumentId.
                Dim msg As String = $"{NameOf(CLS_AddendaDAO)}.{NameOf(GetAddendaDocumentIdTable)}: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Changes the AddendaXmlFile column of the addenda header table from nvarchar to text.
        ''' Once the type is no longer nvarchar, repeated calls do nothing. The same holds if the
        ''' column is absent, because the subquery then yields NULL and the comparison fails.
        ''' </summary>
        Public Sub AlterTableFieldAddenda()
            Try
                Dim HeaderTableName As String
                Dim manager As CLS_MAESTRA = New CLS_MAESTRA()
                manager.ConnectionString = Me.ConnectionString
                HeaderTableName = manager.GetHeaderTableName(BookName)
                ' top 1 keeps the subquery scalar in case INFORMATION_SCHEMA lists the column more
                ' than once, for instance for equally named tables in different schemas.
                SqlHelper.ExecuteNonQuery($"if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{HeaderTableName}')and(column_name='AddendaXmlFile'))='nvarchar') begin " &
                                    $"     ALTER TABLE {HeaderTableName} ALTER COLUMN AddendaXmlFile text end", Me.ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
