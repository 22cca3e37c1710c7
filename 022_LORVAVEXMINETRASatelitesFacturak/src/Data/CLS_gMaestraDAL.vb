' Reads and writes the header table of the gMaestra book and maps its rows to CLS_gMaestraInfo by
' reflection. The table name is resolved through CLS_MAESTRA on each query. A column map (property
' name to column name) comes either from the DataBaseFieldName constants or from a FieldNames
' instance. Each read builds a where fragment, passes it to Table for the SQL, and then uses List
' and Fill to turn the rows into objects with that same map. Reads see only rows with NUM_DOC > 0,
' because Delete negates NUM_DOC instead of removing the row.
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' The gMaestra book: one row per imported CFDI (issued, received, payroll), with its XML. Each
    ''' property of CLS_gMaestraInfo maps to the column its DataBaseFieldName constant of the same name
    ''' gives, or, in the FieldName overloads, the column the FieldNames property of the same name gives.
    ''' </summary>
    Public Class CLS_gMaestraDAL
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "gMaestra"

        ''' <summary>
        ''' Built once by reflection. Each public shared field of DataBaseFieldName gives a key (the
        ''' field's name, which is matched to a CLS_gMaestraInfo property) and its value (the column
        ''' name). Every map lookup falls back to it, and it is the only map that Fields and
        ''' AltergMaestra use.
        ''' </summary>
        Private Shared ReadOnly Columns As Dictionary(Of String, String) =
            GetType(CLS_gMaestraInfo.DataBaseFieldName).GetFields(BindingFlags.Public Or BindingFlags.Static).ToDictionary(Function(f) f.Name, Function(f) CStr(f.GetValue(Nothing)))

        ' Property name to column name: the FieldNames' string properties, or DataBaseFieldName without one.
        Private Shared Function Map(FieldName As CLS_gMaestraInfo.FieldNames) As Dictionary(Of String, String)
            ' Nothing means the default constants. Otherwise only the instance's string,
            ' non-indexed properties count, and a property left Nothing maps to no column, so
            ' Table and Fill skip it.
            If FieldName Is Nothing Then Return Columns
            Return FieldName.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.PropertyType Is GetType(String) AndAlso p.GetIndexParameters().Length = 0).
                ToDictionary(Function(p) p.Name, Function(p) CStr(p.GetValue(FieldName)))
        End Function

        Private Shared Function Col(m As Dictionary(Of String, String), Name As String) As String
            Dim c As String = Nothing
            ' A name present in m wins, even when its value is Nothing. A name absent from m falls
            ' back to Columns, and a name absent from both raises KeyNotFoundException. Keys
            ' compare case-sensitively.
            Return If(m.TryGetValue(Name, c), c, Columns(Name))
        End Function

        Private Shared Function Prop(name As String) As PropertyInfo
            ' The lookup ignores case, so a map key that differs from the property only in case
            ' still finds it. It returns Nothing when no public instance property matches.
            Return GetType(CLS_gMaestraInfo).GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        Private Function HeaderTable() As String
            ' Makes one CLS_MAESTRA lookup per call, with this instance's connection string, so
            ' every query here resolves the table name again.
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
        End Function

        Private Function Dal(conn As String) As CLS_gMaestraDAL
            ' An empty or Nothing connection string reuses this instance. Any other value gives a
            ' new DAL on that connection, and the conn overloads call into it.
            Return If(String.IsNullOrEmpty(conn), Me, New CLS_gMaestraDAL With {.ConnectionString = conn})
        End Function

        Private Function Table(m As Dictionary(Of String, String), where As String, names() As String, values() As Object, Optional IncludeXML As Boolean = True) As DataTable
            ' Without XML, the select lists the distinct non-null mapped columns in brackets,
            ' leaving out the one Col(m, "XML") names, compared ignoring case. For example, a map
            ' whose values are Mes, Año and Xml selects "[Mes], [Año]".
            Dim cols = If(IncludeXML, "*", String.Join(", ", m.Values.Where(Function(c) c IsNot Nothing).Distinct().Where(Function(c) Not c.Equals(Col(m, "XML"), StringComparison.OrdinalIgnoreCase)).Select(Function(c) $"[{c}]")))
            ' where must be empty or start with " and ", since it is appended after NUM_DOC > 0.
            ' names and values pair parameter names with their values by position.
            Return ExecuteDatatable($"select {cols} from {HeaderTable()} where NUM_DOC > 0{where} order by NUM_DOC", names, values)
        End Function

        Private Function List(m As Dictionary(Of String, String), dt As DataTable) As List(Of CLS_gMaestraInfo)
            ' Each row becomes an entity through Fill, using the same map that chose its columns,
            ' and keeps the NUM_DOC order.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) Fill(r, m)).ToList()
        End Function

        Private Shared Function Fill(Row As DataRow, m As Dictionary(Of String, String)) As CLS_gMaestraInfo
            Dim info As New CLS_gMaestraInfo
            For Each c In m
                Dim p = Prop(c.Key)
                ' A property keeps the default of a new CLS_gMaestraInfo when its column is
                ' unmapped, absent from the result (as XML is when left out) or NULL.
                ' Convert.ChangeType turns the database value into the property's type, for
                ' example a decimal column into an Integer property, and raises an exception for a
                ' value it can't convert.
                If p IsNot Nothing AndAlso p.CanWrite AndAlso c.Value IsNot Nothing AndAlso Row.Table.Columns.Contains(c.Value) AndAlso Not IsDBNull(Row(c.Value)) Then
                    p.SetValue(info, Convert.ChangeType(Row(c.Value), p.PropertyType))
                End If
            Next
            Return info
        End Function

        ' The records of a month and/or year (and origins, a list like "'Clientes','Proveedores'" or
        ' "Clientes,Proveedores", sent as parameters); Cancelled: Nothing all, False live ones, True cancelled ones.
        Private Function Periodo(m As Dictionary(Of String, String), Mes As String, Anio As Integer?, IncludeXML As Boolean, Origenes As String, Optional Cancelled As Boolean? = Nothing) As DataTable
            ' Each filter appends its own " and ..." clause and, when it has one, its parameter,
            ' so names and values stay in the same order. Mes set to Nothing drops the month
            ' filter, and an Anio without a value drops the year filter.
            Dim names As New List(Of String), values As New List(Of Object), where = ""
            If Mes IsNot Nothing Then where &= $" and {Col(m, "Mes")} = @Mes" : names.Add("@Mes") : values.Add(Mes)
            If Anio.HasValue Then where &= $" and {Col(m, "Año")} = @Anio" : names.Add("@Anio") : values.Add(Anio.Value)
            If Not String.IsNullOrWhiteSpace(Origenes) Then
                ' Each comma-separated origin is trimmed of spaces, then of single quotes, and
                ' becomes its own parameter. For example, "'Clientes', 'Proveedores'" gives @O0 =
                ' Clientes, @O1 = Proveedores and an "in (@O0,@O1)" test on the mapped Origen
                ' column. An empty piece, as in "Clientes,", becomes an empty-string parameter.
                Dim o = Origenes.Split(","c).Select(Function(x) x.Trim().Trim("'"c)).ToList()
                Dim ps = o.Select(Function(x, i) $"@O{i}").ToList()
                where &= $" and {Col(m, "Origen")} in ({String.Join(",", ps)})" : names.AddRange(ps) : values.AddRange(o)
            End If
            ' A NULL cancellation mark counts as 0, that is, live. True keeps rows whose mark is
            ' any non-zero value, and False keeps rows whose mark is 0 or NULL. The comparison is
            ' written into the SQL text, not passed as a parameter.
            If Cancelled.HasValue Then where &= $" and isnull({Col(m, "Cancelado")},0) {If(Cancelled.Value, "<>", "=")} 0"
            Return Table(m, where, names.ToArray(), values.ToArray(), IncludeXML)
        End Function

        Public Function GetEntityObjects(Row As DataRow) As CLS_gMaestraInfo
            ' The row must carry the default column names, as rows from select * or from Table
            ' with Columns do.
            Return Fill(Row, Columns)
        End Function

        Public Function GetEntityObjects(Row As DataRow, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Return Fill(Row, Map(FieldName))
        End Function

        Public Function GetEntityObjects(Id As Integer) As CLS_gMaestraInfo
            ' Returns Nothing when no live record has this NUM_DOC. A negative Id never matches,
            ' because of the NUM_DOC > 0 filter.
            Return List(Columns, Table(Columns, " and NUM_DOC = @Id", {"@Id"}, {Id})).FirstOrDefault()
        End Function

        Public Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
            ' Returns every live record, XML included, in NUM_DOC order.
            Return List(Columns, Table(Columns, "", Nothing, Nothing))
        End Function

        Public Function GetEntityObjects(Origen As String) As List(Of CLS_gMaestraInfo)
            Return GetEntityObjects(Origen, Nothing)
        End Function

        Public Function GetEntityObjects(Origen As String, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            ' Origen is compared for equality as one parameter, unlike Periodo's comma-separated
            ' list. A Nothing FieldName uses the default map.
            Return List(m, Table(m, $" and {Col(m, "Origen")} = @Origen", {"@Origen"}, {Origen}))
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String) As CLS_gMaestraInfo
            ' The CType gives Nothing the FieldNames type. A bare Nothing could match the
            ' connection-string and transaction overloads as well.
            Return GetEntityObjectsByUUID(UUID, CType(Nothing, CLS_gMaestraInfo.FieldNames))
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Dim m = Map(FieldName)
            ' A Nothing UUID is sent as "", so it matches only records whose UUID is empty, not
            ' NULL ones.
            Return List(m, Table(m, $" and {Col(m, "uuid")} = @UUID", {"@UUID"}, {If(UUID, "")})).FirstOrDefault()
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
            Return Dal(conn).GetEntityObjectsByUUID(UUID)
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
            ' Runs on the transaction's connection and inside its transaction, so it sees rows the
            ' transaction has written but not committed. The table name itself is still resolved
            ' through this instance's connection string. The UUID column is named directly, not
            ' through the map.
            Dim cmd As New SqlClient.SqlCommand($"select * from {HeaderTable()} where NUM_DOC > 0 and UUID = @UUID", Transaction.Connection, Transaction.Transaction)
            cmd.Parameters.AddWithValue("@UUID", If(UUID, ""))
            Dim dt As New DataTable
            Using da As New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return If(dt.Rows.Count > 0, GetEntityObjects(dt.Rows(0)), Nothing)
        End Function

        ''' <summary>NUM_DOC of the live record of UUID, 0 when there is none.</summary>
        Public Function GetComprobanteId(UUID As String) As Integer
            ' With no order by, any one of several live rows sharing the UUID may be returned.
            Dim v = ExecuteScalar($"select top 1 NUM_DOC from {HeaderTable()} where NUM_DOC > 0 and UUID = @UUID", {"@UUID"}, {If(UUID, "")})
            Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
        End Function

        Private Function Value(Name As String, where As String, v As Object) As String
            ' Name and where are put into the SQL text as they stand, so callers pass only column
            ' names. A missing row and a NULL or empty column both give "".
            Dim r = ExecuteScalar($"select top 1 isnull({Name},'') from {HeaderTable()} where NUM_DOC > 0 and {where} = @v", {"@v"}, {v})
            Return If(r Is Nothing OrElse IsDBNull(r), "", CStr(r))
        End Function

        Public Function GetXML(gMaestraID As Integer) As String
            Return Value("Xml", "NUM_DOC", gMaestraID)
        End Function

        Public Function GetXML(UUID As String) As String
            Return Value("Xml", "UUID", If(UUID, ""))
        End Function

        Public Function GetAcuseCancelado(gMaestraID As Integer) As String
            Return Value("AcuseCancelado", "NUM_DOC", gMaestraID)
        End Function

        Public Function GetAcuseCancelado(UUID As String) As String
            Return Value("AcuseCancelado", "UUID", If(UUID, ""))
        End Function

        Public Function GetDtMaestraById(Id As Integer) As DataTable
            ' Returns the same row as GetEntityObjects(Id), but as a DataTable with every column,
            ' XML included.
            Return Table(Columns, " and NUM_DOC = @Id", {"@Id"}, {Id})
        End Function

        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
            Return GetEntityObjectsByFechas(FechaInicial, FechaFinal, Nothing)
        End Function

        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            ' between includes both ends. If FechaFinal is at midnight, records stamped later that
            ' day are left out.
            Return List(m, Table(m, $" and {Col(m, "FechaTimbrado")} between @Ini and @Fin", {"@Ini", "@Fin"}, {FechaInicial, FechaFinal}))
        End Function

        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional Origen As String = Nothing) As List(Of CLS_gMaestraInfo)
            Return List(Columns, Periodo(Columns, Mes, Anio, IncludeXML, Origen))
        End Function

        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = Nothing) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            Return List(m, Periodo(m, Mes, Anio, IncludeXML, Origen))
        End Function

        Public Function GetCancelledEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = Nothing) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            ' True makes Periodo keep only records whose cancellation mark is non-zero.
            Return List(m, Periodo(m, Mes, Anio, IncludeXML, Origen, True))
        End Function

        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            ' Returns the whole month, cancelled records included; IncludeXML decides whether XML
            ' is selected.
            Return Periodo(Columns, Mes, Anio, IncludeXML, Nothing)
        End Function

        ''' <summary>The month's records, without their XML; the cancelled ones only when IncludeCancelled.</summary>
        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeCancelled As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = Nothing) As DataTable
            ' The CType matters: If(IncludeCancelled, Nothing, False) alone would be typed Boolean
            ' and turn Nothing into False, which would drop cancelled records in both cases.
            Return Periodo(Map(FieldName), Mes, Anio, False, Origen, If(IncludeCancelled, CType(Nothing, Boolean?), False))
        End Function

        Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer) As DataTable
            ' Selects without XML, and cancelled records are included.
            Return Periodo(Columns, Mes, Anio, False, Nothing)
        End Function

        Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
            Return Periodo(Map(FieldName), Mes, Anio, False, Nothing)
        End Function

        Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
            ' Mes is Nothing, so every month of the year is returned, without XML.
            Return List(Columns, Periodo(Columns, Nothing, Anio, False, Nothing))
        End Function

        Public Function GetEntityObjectsbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Dim m = Map(FieldName)
            Return List(m, Periodo(m, Nothing, Anio, False, Nothing))
        End Function

        Public Function GetDTbyAño(Anio As Integer) As DataTable
            Return Periodo(Columns, Nothing, Anio, False, Nothing)
        End Function

        Public Function GetDTbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
            Return Periodo(Map(FieldName), Nothing, Anio, False, Nothing)
        End Function

        ''' <summary>The live records no accounting entry (póliza) has been generated for.</summary>
        Public Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
            ' PolizaGenerada is named directly. A NULL value counts as not generated, and
            ' cancelled records are not filtered out.
            Return List(Columns, Table(Columns, " and isnull(PolizaGenerada,0) = 0", Nothing, Nothing))
        End Function

        ''' <summary>Clears the generated-entry mark of the records Ids (NUM_DOC), so they are accounted again.</summary>
        Public Function DesmarcarPoliza(Ids As List(Of String)) As Boolean
            ' A Nothing or empty Ids list returns False without querying.
            If Ids Is Nothing OrElse Ids.Count = 0 Then Return False
            Dim ps = Ids.Select(Function(x, i) $"@I{i}").ToArray()
            ' Each Id becomes a parameter @I0, @I1 and so on, converted with CInt, so a
            ' non-numeric string raises an error before the update runs. Returns True when at
            ' least one row changed.
            Return ExecuteNonQuery($"update {HeaderTable()} set PolizaGenerada = 0, FechaGeneracionPoliza = null where NUM_DOC in ({String.Join(",", ps)})", ps, Ids.Select(Function(x) CObj(CInt(x))).ToArray()) > 0
        End Function

        Public Function ActualizarFechaCambioEstatus(gMaestraInfo As CLS_gMaestraInfo) As Boolean
            ' Date.MinValue stands for no date and is stored as NULL. CObj makes both If branches
            ' Object, so DBNull.Value and a date can share the parameter. Returns True only when a
            ' row with that ID exists.
            Return ExecuteNonQuery($"update {HeaderTable()} set FechaCambioEstatus = @Fecha where NUM_DOC = @Id", {"@Fecha", "@Id"}, {If(gMaestraInfo.FechaCambioEstatus = Date.MinValue, CObj(DBNull.Value), gMaestraInfo.FechaCambioEstatus), gMaestraInfo.ID}) > 0
        End Function

        ''' <summary>The empty table (columns only) of Book: tipo "1" its header table, "2" its detail table.</summary>
        Public Function GetTableSchemaG(Book As String, tipo As String) As DataTable
            Dim m As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' top 0 returns the column layout with no rows. Any tipo other than "2" selects the
            ' header table.
            Return ExecuteDatatable($"select top 0 * from {If(tipo = "2", m.GetDetailTableName(Book), m.GetHeaderTableName(Book))}", Nothing, Nothing)
        End Function

        ''' <summary>Adds to the book's table the mapped columns it lacks.</summary>
        Public Sub AltergMaestra()
            Dim t = HeaderTable()
            ' Existing column names are upper-cased so the comparison with the mapped names
            ' ignores case. The query filters on TABLE_NAME only, so a same-named table in another
            ' schema also adds its columns to the list.
            Dim have = ExecuteDatatable("select COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @t", {"@t"}, {t}).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).ToUpperInvariant()).ToList()
            For Each c In Columns.Where(Function(x) Not have.Contains(x.Value.ToUpperInvariant()))
                Dim p = Prop(c.Key)
                Dim pt = If(p Is Nothing, GetType(String), p.PropertyType)
                ' A mapped name with no property counts as String. String maps to nvarchar(max),
                ' Date to datetime, Integer and Boolean to int, and any other type to
                ' decimal(18,6); for example, a missing column mapped to a Decimal property is
                ' added as decimal(18,6). Columns are added as nullable, so existing rows get
                ' NULL.
                Dim sqlType = If(pt Is GetType(String), "nvarchar(max)", If(pt Is GetType(Date), "datetime", If(pt Is GetType(Integer) OrElse pt Is GetType(Boolean), "int", "decimal(18,6)")))
                ExecuteNonQuery($"alter table {t} add [{c.Value}] {sqlType} null", Nothing, Nothing)
            Next
        End Sub

        Public Function BuidQueryAnioMesOrigenIndex() As String
            Dim t = HeaderTable()
            ' The sysindexes check on the index name makes a rerun do nothing once the index
            ' exists. For header table T, the index is idx_T_AnioMesOrigen. Anio, Mes and Origen
            ' are named directly, not through the map.
            Return $"if not exists (select name from sysindexes where name = 'idx_{t}_AnioMesOrigen') create index [idx_{t}_AnioMesOrigen] on [dbo].[{t}] ([Anio], [Mes], [Origen])"
        End Function

        Public Function CreateAnioMesOrigenIndex() As Boolean
            ' Returns True whenever ExecuteNonQuery returns, whether the index was created or
            ' already existed.
            ExecuteNonQuery(BuidQueryAnioMesOrigenIndex(), Nothing, Nothing)
            Return True
        End Function

        ' The record's values as book fields; NUM_DOC is the book's own.
        Private Shared Function Fields(info As CLS_gMaestraInfo) As List(Of CLS_FieldValues)
            Dim list As New List(Of CLS_FieldValues)
            ' "Id" is skipped because the book assigns NUM_DOC itself. Keys without a matching
            ' property are dropped.
            For Each c In Columns.Where(Function(x) x.Key <> "Id")
                Dim p = Prop(c.Key)
                If p Is Nothing Then Continue For
                Dim v = p.GetValue(info)
                Dim kind = ModEnums.FieldType.Texto
                If TypeOf v Is Date Then
                    kind = ModEnums.FieldType.Fecha
                    ' Date.MinValue means no date and is written as Nothing.
                    If CDate(v) = Date.MinValue Then v = Nothing
                ElseIf TypeOf v Is Boolean Then
                    kind = ModEnums.FieldType.Numero
                    ' Booleans are written as numbers, with True as 1 and False as 0.
                    v = If(CBool(v), 1, 0)
                ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String Then
                    kind = ModEnums.FieldType.Numero
                End If
                list.Add(New CLS_FieldValues(c.Value, v, kind))
            Next
            Return list
        End Function

        ''' <summary>Inserts the record; returns the new NUM_DOC.</summary>
        Public Function Insert(info As CLS_gMaestraInfo) As Integer
            ' Passes no detail rows: gMaestra is written as a header only.
            Return Functions.InsertinBook(BookName, Fields(info), Nothing, ConnectionString)
        End Function

        Public Function Insert(info As CLS_gMaestraInfo, conn As String) As Integer
            Return Dal(conn).Insert(info)
        End Function

        ''' <summary>Same as Insert; the book write runs on its own connection, as CLS_gComprobanteDAL's does.</summary>
        Public Function Insert(info As CLS_gMaestraInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Return Insert(info)
        End Function

        Public Function Update(info As CLS_gMaestraInfo) As Integer
            ' info.ID selects the NUM_DOC to update. The returned value is whatever UpdateinBook
            ' returns.
            Return Functions.UpdateinBook(BookName, Fields(info), Nothing, info.ID, ConnectionString)
        End Function

        Public Function Update(info As CLS_gMaestraInfo, conn As String) As Integer
            Return Dal(conn).Update(info)
        End Function

        Public Function Update(info As CLS_gMaestraInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            ' The transaction is not used; the update runs on this instance's connection, as
            ' Update(info) does.
            Return Update(info)
        End Function

        ''' <summary>Soft delete, as the other g books do: NUM_DOC turns negative.</summary>
        Public Function Delete(Id As Integer) As Integer
            ' Negation keeps the row but hides it from every read, since all reads filter on
            ' NUM_DOC > 0. Returns 0 when no row has NUM_DOC = Id. Because the where is a plain
            ' equality, Delete(-12) on deleted record 12 turns it back into 12.
            Return ExecuteNonQuery($"update {HeaderTable()} set NUM_DOC = -NUM_DOC where NUM_DOC = @Id", {"@Id"}, {Id})
        End Function
    End Class
End Namespace
