' Turns parsed CFDI invoices into rows of in-memory DataTables and then writes them to SQL Server
' in one pass. BuildDataBooksG is called once per invoice, after BooksList holds a table for each
' book. It walks the invoice's header, lines, taxes, payments and foreign-trade goods through
' AddEntityRow, which copies each entity's scalar properties by reflection and stamps the row with
' a local number from the Id* counters and its parent's local number. InsertBooksG then reads each
' book's starting folio, shifts every own number and parent link by those folios as the Parents
' map says, bulk-copies each table, advances the folios, and rolls everything back on any error.
' GetPagosG, GetComercioExterior and the tax getters produce the entity lists BuildDataBooksG
' takes, and FillFromXml fills objects from XML by matching names.
Imports System.Reflection
Imports System.Xml.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' The bulk import of CFDI files (CLS_IoXMLBAL.ImportarXMLBULK): the books of a group of files
    ''' are built in memory (BooksList, one table per book with the book's own columns), each row
    ''' numbered from 0 by the Id* counters and linked to its parent by those local numbers; then
    ''' InsertBooksG numbers them from each book's folio and writes them all in one transaction.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL

        ''' <summary>One book of a bulk import: its name and the rows to write (with its table's columns).</summary>
        Public Class ZalrevikBooks
            Public Property BookName As String
            Public Property DataContent As DataTable
        End Class

        ''' <summary>
        ''' Book and InsertBooksG treat Nothing as having no books. AddEntityRow only writes into
        ''' tables already listed here, so this list must hold a table per book before
        ''' BuildDataBooksG runs.
        ''' </summary>
        Public Property BooksList As List(Of ZalrevikBooks)

        ' The local number the next row of each book takes.
        Public Property IdMaestra As Integer
        Public Property IdComprobante As Integer
        Public Property IdImpuestoTras As Integer
        Public Property IdImpuestoRet As Integer
        Public Property IdPago As Integer
        Public Property IdPagoDocto As Integer
        Public Property IdPagoImpuesto As Integer
        Public Property IdPagoRet As Integer
        Public Property IdPagoTras As Integer
        Public Property IdRecibo As Integer
        Public Property IdBitacora As Integer
        Public Property IdComercioExterior As Integer
        Public Property IdComercioExteriorMercancia As Integer
        Public Property IdMercanciaDescripcionEspecifica As Integer

        ' Each book's parent: (parent book, column of the child holding the parent's number).
        ' gComprobanteDET has no folio of its own: its NUM_DOC is its header's.
        Private Shared ReadOnly Parents As New Dictionary(Of String, String()) From {
            {"gComprobanteENC", {"gMaestra", "IdgMaestra"}},
            {"gComprobanteDET", {"gComprobanteENC", "NUM_DOC"}},
            {"gTraslados", {"gMaestra", "IdComprobante"}},
            {"gRetenciones", {"gMaestra", "IdComprobante"}},
            {"ComplementosPagosPago", {"gMaestra", "OperacionId"}},
            {"ComplementosPagosDoctoRelacionado", {"ComplementosPagosPago", "OperacionId"}},
            {"ComplementosPagosImpuestos", {"ComplementosPagosPago", "OperacionId"}},
            {"ComplementosPagosTraslado", {"ComplementosPagosImpuestos", "OperacionId"}},
            {"ComplementosPagosRetencion", {"ComplementosPagosImpuestos", "OperacionId"}},
            {"gRecibos", {"gComprobanteENC", "ComprobanteId"}},
            {"gComercioExterior", {"gMaestra", "OperacionId"}},
            {"gComercioExteriorMercancia", {"gComercioExterior", "OperacionId"}},
            {"gMercanciaDescripcionEspecifica", {"gComercioExteriorMercancia", "OperacionId"}}}

        ''' <summary>The book entry for Table (the rows go straight into it).</summary>
        Public Function AddDTToProcessG(Table As DataTable, BookName As String) As ZalrevikBooks
            Return New ZalrevikBooks With {.BookName = BookName, .DataContent = Table}
        End Function

        ''' <summary>A new row of Table with the values of its row Id, numbered Id + 1 (the next local number).</summary>
        Public Function AddGenericRowG(Table As DataTable, Id As Integer) As DataRow
            ' The copy only receives the source row's values and is not added to Table, so the
            ' caller must add it. Id must be an existing row index or Rows(Id) throws. For
            ' example, Id 2 copies the third row and numbers the copy 3.
            Dim row = Table.NewRow()
            row.ItemArray = Table.Rows(Id).ItemArray
            If Table.Columns.Contains("NUM_DOC") Then row("NUM_DOC") = Id + 1
            Return row
        End Function

        Private Function Book(Name As String) As DataTable
            ' A missing BooksList acts as an empty list. A book that isn't found gives Nothing,
            ' which makes AddEntityRow skip the row. Names match exactly, with case, and the first
            ' entry with the name wins.
            Dim b = If(BooksList, New List(Of ZalrevikBooks)).Find(Function(x) x.BookName = Name)
            Return If(b Is Nothing, Nothing, b.DataContent)
        End Function

        ' Sets a column when the table has it, as the column's type takes it (DBNull when it can't).
        Private Shared Sub SetValue(row As DataRow, Column As String, Value As Object)
            ' A null column name or a column the table lacks is ignored, so an entity can carry
            ' properties that have no column in a given book.
            If Column Is Nothing OrElse Not row.Table.Columns.Contains(Column) Then Return
            Dim c = row.Table.Columns(Column)
            ' Date.MinValue stands for an unset date and is stored as DBNull, just like Nothing.
            If Value Is Nothing OrElse (TypeOf Value Is Date AndAlso CDate(Value) = Date.MinValue) Then
                row(c) = DBNull.Value
                Return
            End If
            ' A Boolean headed for a non-Boolean column is first turned into 1 or 0, so True in an
            ' Int32 or Decimal column stores 1.
            If TypeOf Value Is Boolean AndAlso c.DataType IsNot GetType(Boolean) Then Value = If(CBool(Value), 1, 0)
            Try
                ' Object columns take the value as it is. Other columns convert it with the
                ' invariant culture, so the string "1.5" becomes 1.5 in a Decimal column whatever
                ' the machine's culture.
                row(c) = If(c.DataType Is GetType(Object), Value, Convert.ChangeType(Value, c.DataType, Globalization.CultureInfo.InvariantCulture))
            Catch
                ' A value the column's type can't take, such as "abc" for a Decimal, leaves the
                ' cell DBNull instead of failing the whole invoice.
                row(c) = DBNull.Value
            End Try
        End Sub

        ' Property name to column name: the entity's DataBaseFieldName (or Fields) constants, else the property names.
        Private Shared Function EntityColumns(t As Type) As Dictionary(Of String, String)
            ' DataBaseFieldName wins when both nested types exist; Fields is only looked at when
            ' it is absent.
            Dim names = If(t.GetNestedType("DataBaseFieldName"), t.GetNestedType("Fields"))
            If names IsNot Nothing Then
                ' Only public shared String fields count. The field's name is the property to read
                ' and its value is the column to write, and lookups ignore case.
                Return names.GetFields(BindingFlags.Public Or BindingFlags.Static).Where(Function(f) f.FieldType Is GetType(String)).
                    ToDictionary(Function(f) f.Name, Function(f) CStr(f.GetValue(Nothing)), StringComparer.OrdinalIgnoreCase)
            End If
            ' Without a names type, every public instance property maps to a column of the same
            ' name. Indexed properties are left out because they can't be read without arguments.
            Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.GetIndexParameters().Length = 0).
                ToDictionary(Function(p) p.Name, Function(p) p.Name, StringComparer.OrdinalIgnoreCase)
        End Function

        ' Adds a row for info to Name's table, numbered Id and linked to its parent (ParentColumn = ParentId).
        Private Function AddEntityRow(Name As String, info As Object, Id As Integer, ParentColumn As String, ParentId As Integer) As DataRow
            Dim table = Book(Name)
            ' Without this book's table or without an entity, nothing is added and Nothing is
            ' returned, but the caller's counter still moves on.
            If table Is Nothing OrElse info Is Nothing Then Return Nothing
            Dim row = table.NewRow()
            For Each c In EntityColumns(info.GetType())
                ' Properties are found case-insensitively, so a names-type field may differ in
                ' case from its property.
                Dim p = info.GetType().GetProperty(c.Key, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p Is Nothing OrElse p.GetIndexParameters().Length > 0 Then Continue For
                Dim v = p.GetValue(info)
                ' Only strings, value types and nulls are copied. Nested objects and lists are
                ' left to their own books and rows.
                If v Is Nothing OrElse TypeOf v Is String OrElse v.GetType().IsValueType Then SetValue(row, c.Value, v)
            Next
            ' The bookkeeping columns are set after the entity's values, so they override any
            ' entity property mapped to the same column.
            SetValue(row, "CVE_BLOQ", 0)
            SetValue(row, "FHA_ALTA", Date.Now)
            ' With no current user, the null-conditional yields Nothing, which SetValue stores as
            ' DBNull.
            SetValue(row, "USUARIO", PROCNASA.[GLOBAL].gUsuario?.Iniciales)
            SetValue(row, "NUMDOCPADRE", 0)
            SetValue(row, "BLQPADRE", 0)
            SetValue(row, "CONT_ENC", 1)
            ' NUM_DOC holds the local number here; InsertBooksG later adds the book's folio to it.
            SetValue(row, "NUM_DOC", Id)
            ' A book with no parent passes Nothing and gets no link.
            If ParentColumn IsNot Nothing Then SetValue(row, ParentColumn, ParentId)
            table.Rows.Add(row)
            Return row
        End Function

        Private Shared Function Items(info As Object, PropertyName As String) As IEnumerable(Of Object)
            ' Nothing, a missing property or a non-enumerable value all give an empty sequence, so
            ' the loops in BuildDataBooksG simply run zero times.
            If info Is Nothing Then Return Enumerable.Empty(Of Object)()
            Dim p = info.GetType().GetProperty(PropertyName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Dim v = If(p Is Nothing, Nothing, TryCast(p.GetValue(info), IEnumerable))
            Return If(v Is Nothing, Enumerable.Empty(Of Object)(), v.Cast(Of Object)())
        End Function

        ''' <summary>
        ''' Adds one CFDI to the books: its gMaestra row, its invoice header and lines, its taxes,
        ''' its payments (with their related documents and taxes) and its foreign-trade complement.
        ''' Returns an error message, or an empty string.
        ''' </summary>
        Public Function BuildDataBooksG(gMaestraInfo As CLS_gMaestraInfo, gComprobanteInfo As CLS_gComprobanteInfo, Traslados As List(Of CLS_gTrasladosInfo), Retenciones As List(Of CLS_gRetencionesInfo), Pagos As List(Of EntityObjects.Complementos.CLS_Pago), ComercioExterior As List(Of CLS_ComercioExteriorInfo)) As String
            Try
                ' The number is kept before the counter moves so that every child row of this
                ' invoice links to it. With counters starting at 0, the first invoice of a batch
                ' gets 0, the next 1, and so on.
                Dim maestraId = IdMaestra
                AddEntityRow(BookName, gMaestraInfo, maestraId, Nothing, 0)
                IdMaestra += 1

                If gComprobanteInfo IsNot Nothing Then
                    Dim comprobanteId = IdComprobante
                    ' The header links to the gMaestra row through IdgMaestra.
                    AddEntityRow("gComprobanteENC", gComprobanteInfo, comprobanteId, "IdgMaestra", maestraId)
                    ' RENGLON restarts at 1 for each header, so a header with three lines numbers
                    ' them 1, 2 and 3.
                    Dim renglon = 0
                    For Each d In Items(gComprobanteInfo, "Detalle")
                        renglon += 1
                        ' Lines take the header's number as their NUM_DOC and get no parent
                        ' column. InsertBooksG turns that NUM_DOC into the header's final number
                        ' through the Parents entry for gComprobanteDET.
                        Dim row = AddEntityRow("gComprobanteDET", d, comprobanteId, Nothing, 0)
                        If row IsNot Nothing Then SetValue(row, "RENGLON", renglon)
                    Next
                    IdComprobante += 1
                End If

                For Each t In If(Traslados, New List(Of CLS_gTrasladosInfo))
                    ' Taxes link to the gMaestra number, not the header's, in the IdComprobante
                    ' column. With two transferred taxes on the first invoice, the taxes take 0
                    ' and 1 and both carry IdComprobante 0.
                    AddEntityRow("gTraslados", t, IdImpuestoTras, "IdComprobante", maestraId)
                    IdImpuestoTras += 1
                Next
                For Each r In If(Retenciones, New List(Of CLS_gRetencionesInfo))
                    AddEntityRow("gRetenciones", r, IdImpuestoRet, "IdComprobante", maestraId)
                    IdImpuestoRet += 1
                Next

                For Each p In If(Pagos, New List(Of EntityObjects.Complementos.CLS_Pago))
                    ' Each payment's number is kept so its related documents and tax groups can
                    ' link to it under OperacionId, while the counter keeps growing across
                    ' invoices.
                    Dim pagoId = IdPago
                    AddEntityRow("ComplementosPagosPago", p, pagoId, "OperacionId", maestraId)
                    IdPago += 1
                    For Each d In Items(p, "Documentos")
                        AddEntityRow("ComplementosPagosDoctoRelacionado", d, IdPagoDocto, "OperacionId", pagoId)
                        IdPagoDocto += 1
                    Next
                    For Each i In Items(p, "Impuestos")
                        ' Transferred and withheld tax rows link to their tax group's number, not
                        ' to the payment's.
                        Dim impuestoId = IdPagoImpuesto
                        AddEntityRow("ComplementosPagosImpuestos", i, impuestoId, "OperacionId", pagoId)
                        IdPagoImpuesto += 1
                        For Each t In Items(i, "Traslados")
                            AddEntityRow("ComplementosPagosTraslado", t, IdPagoTras, "OperacionId", impuestoId)
                            IdPagoTras += 1
                        Next
                        For Each r In Items(i, "Retenciones")
                            AddEntityRow("ComplementosPagosRetencion", r, IdPagoRet, "OperacionId", impuestoId)
                            IdPagoRet += 1
                        Next
                    Next
                Next

                For Each c In If(ComercioExterior, New List(Of CLS_ComercioExteriorInfo))
                    ' Foreign-trade rows nest three levels, each linked through OperacionId:
                    ' complement to gMaestra, goods to complement, and specific descriptions to
                    ' goods.
                    Dim comercioId = IdComercioExterior
                    AddEntityRow("gComercioExterior", c, comercioId, "OperacionId", maestraId)
                    IdComercioExterior += 1
                    For Each m In Items(c, "Mercancias")
                        Dim mercanciaId = IdComercioExteriorMercancia
                        AddEntityRow("gComercioExteriorMercancia", m, mercanciaId, "OperacionId", comercioId)
                        IdComercioExteriorMercancia += 1
                        For Each d In Items(m, "DescripcionesEspecificas")
                            AddEntityRow("gMercanciaDescripcionEspecifica", d, IdMercanciaDescripcionEspecifica, "OperacionId", mercanciaId)
                            IdMercanciaDescripcionEspecifica += 1
                        Next
                    Next
                Next
                Return String.Empty
            Catch ex As Exception
                ' Any error ends this invoice with a message. Rows already added for it stay in
                ' the books and the counters stay advanced.
                Return String.Format("BuildDataBooksG: {0}", ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Writes every book of BooksList in one transaction: each book's rows are numbered from its
        ''' folio (the next free NUM_DOC), the links to parent rows follow their parents' numbers, and
        ''' the folios move past the rows written. Returns an error message, or an empty string.
        ''' </summary>
        Public Function InsertBooksG() As String
            ' Without a BooksList there is nothing to write, and the call reports success.
            If BooksList Is Nothing Then Return String.Empty
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Using conn As New SqlClient.SqlConnection(ConnectionString)
                conn.Open()
                ' The folio reads, bulk copies, folio updates and the final header-key update all
                ' run in this one transaction.
                Dim tx = conn.BeginTransaction()
                Try
                    ' First number of each book (its header book's for gComprobanteDET).
                    Dim offsets As New Dictionary(Of String, Integer)
                    Dim tables As New Dictionary(Of String, String)
                    ' Books without a table or without rows are left out of both dictionaries, so
                    ' they are neither written nor used as offsets for their children.
                    For Each b In BooksList.Where(Function(x) x.DataContent IsNot Nothing AndAlso x.DataContent.Rows.Count > 0)
                        If b.BookName = "gComprobanteDET" Then
                            ' Lines go to the header book's detail table and get no offset of
                            ' their own; their NUM_DOC is relinked below as the parent column.
                            tables(b.BookName) = maestra.GetDetailTableName("gComprobanteENC")
                        Else
                            tables(b.BookName) = maestra.GetHeaderTableName(b.BookName)
                            ' Every offset is read before any row is written, so a child book can
                            ' be shifted by its parent's folio whatever their order in BooksList.
                            offsets(b.BookName) = NextNumber(b.BookName, tables(b.BookName), conn, tx)
                        End If
                    Next
                    For Each b In BooksList.Where(Function(x) tables.ContainsKey(x.BookName))
                        Dim t = b.DataContent
                        For Each row As DataRow In t.Rows
                            ' The own number becomes the folio plus the local number. With a folio
                            ' of 500, local rows 0, 1 and 2 become 500, 501 and 502.
                            If offsets.ContainsKey(b.BookName) AndAlso t.Columns.Contains("NUM_DOC") Then row("NUM_DOC") = offsets(b.BookName) + CInt(row("NUM_DOC"))
                            Dim parent As String() = Nothing
                            ' The link is shifted only when the parent book is written in this
                            ' batch, the child has the column and the cell is not DBNull.
                            ' Otherwise the link keeps its local value.
                            If Parents.TryGetValue(b.BookName, parent) AndAlso offsets.ContainsKey(parent(0)) AndAlso t.Columns.Contains(parent(1)) AndAlso Not IsDBNull(row(parent(1))) Then
                                ' For gComprobanteDET the parent column is NUM_DOC itself, so a
                                ' line with local 0 under a header folio of 500 becomes 500, the
                                ' header's number.
                                row(parent(1)) = offsets(parent(0)) + CInt(row(parent(1)))
                            End If
                        Next
                        ' The destination's column names are read so that only columns existing
                        ' there are mapped.
                        Dim have = ExecuteDatatable("select COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @t", {"@t"}, {tables(b.BookName)}).
                            Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
                        Using bulk As New SqlClient.SqlBulkCopy(conn, SqlClient.SqlBulkCopyOptions.Default, tx)
                            bulk.DestinationTableName = tables(b.BookName)
                            ' The bulk-copy timeout is in seconds.
                            bulk.BulkCopyTimeout = 9999
                            For Each c As DataColumn In t.Columns
                                ' Names match without regard to case and take the destination's
                                ' spelling. DataTable columns with no match are not copied.
                                Dim dest = have.Find(Function(x) x.Equals(c.ColumnName, StringComparison.OrdinalIgnoreCase))
                                If dest IsNot Nothing Then bulk.ColumnMappings.Add(c.ColumnName, dest)
                            Next
                            bulk.WriteToServer(t)
                        End Using
                        If offsets.ContainsKey(b.BookName) Then
                            Dim cmd As New SqlClient.SqlCommand("update dbCONF_BLOQ set FOL_ACT = @Fol where DES_BLOQ = @Book", conn, tx)
                            ' The folio moves past the rows written: a folio of 500 with 3 rows
                            ' stores 503, which NextNumber then reads as the next free number.
                            ' This matches the local numbers when they run from 0 without gaps.
                            cmd.Parameters.AddWithValue("@Fol", offsets(b.BookName) + t.Rows.Count)
                            cmd.Parameters.AddWithValue("@Book", b.BookName)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    ' Lines written apart from their header take the header's key.
                    If tables.ContainsKey("gComprobanteDET") AndAlso tables.ContainsKey("gComprobanteENC") Then
                        ' col_length gives NULL for a missing column. The update runs through
                        ' exec, so it is only compiled when both tables have CVE_ENC. Only lines
                        ' still without a key are filled, matched to their header by NUM_DOC.
                        Dim cmd As New SqlClient.SqlCommand(String.Format("if col_length('{0}','CVE_ENC') is not null and col_length('{1}','CVE_ENC') is not null " &
                            "exec('update D set CVE_ENC = H.CVE_ENC from {0} D inner join {1} H on H.NUM_DOC = D.NUM_DOC where D.CVE_ENC is null')",
                            tables("gComprobanteDET"), tables("gComprobanteENC")), conn, tx)
                        cmd.ExecuteNonQuery()
                    End If
                    tx.Commit()
                    Return String.Empty
                Catch ex As Exception
                    Try
                        ' A failing rollback is swallowed, so the message returned is the original
                        ' error's.
                        tx.Rollback()
                    Catch
                    End Try
                    Return String.Format("InsertBooksG: {0}", ex.Message)
                End Try
            End Using
        End Function

        ' The book's next free NUM_DOC: its folio, or past the highest number stored.
        Private Shared Function NextNumber(Book As String, Table As String, conn As SqlClient.SqlConnection, tx As SqlClient.SqlTransaction) As Integer
            ' Both numbers come from one query inside the transaction. The first is FOL_ACT, or 0
            ' when the book has no row in dbCONF_BLOQ. The second is one past the table's highest
            ' NUM_DOC, or 1 when the table is empty.
            Dim cmd As New SqlClient.SqlCommand(String.Format("select (select isnull(max(FOL_ACT),0) from dbCONF_BLOQ where DES_BLOQ = @Book), (select isnull(max(NUM_DOC),0) + 1 from {0})", Table), conn, tx)
            cmd.Parameters.AddWithValue("@Book", Book)
            Using r = cmd.ExecuteReader()
                r.Read()
                ' The larger number wins, so a folio behind the stored rows can't reuse their
                ' numbers: FOL_ACT 480 with NUM_DOC up to 499 gives 500.
                Return Math.Max(Convert.ToInt32(r(0)), Convert.ToInt32(r(1)))
            End Using
        End Function

        ''' <summary>
        ''' The live gMaestra records (NUM_DOC, UUID) of the UUIDs in Lista, a list like 'A','B''C'
        ''' (single quotes doubled inside each value).
        ''' </summary>
        Public Function GetListaUUIDG(Lista As String) As DataTable
            Dim uuids As New List(Of String)
            If Not String.IsNullOrWhiteSpace(Lista) Then
                ' Each match is a quoted value with doubled quotes inside, so 'A','B''C' yields A
                ' and B'C. Text outside quotes is ignored.
                For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Lista, "'((?:[^']|'')*)'")
                    uuids.Add(m.Groups(1).Value.Replace("''", "'"))
                Next
            End If
            ' The where 1 = 0 query gives an empty table with the result's columns, so a blank
            ' list still returns a table with NUM_DOC and UUID.
            Dim result As DataTable = ExecuteDatatable($"select NUM_DOC, UUID from {HeaderTable()} where 1 = 0", Nothing, Nothing)
            ' UUIDs go as parameters in batches of 1000, which keeps each command under SQL
            ' Server's limit of 2100 parameters. Each batch is its own command, so the names
            ' restart at @U0.
            For i = 0 To uuids.Count - 1 Step 1000
                Dim part = uuids.Skip(i).Take(1000).ToList()
                Dim ps = part.Select(Function(x, n) $"@U{n}").ToArray()
                ' Merge appends each batch's rows to the result.
                result.Merge(ExecuteDatatable($"select NUM_DOC, UUID from {HeaderTable()} where NUM_DOC > 0 and UUID in ({String.Join(",", ps)})", ps, part.Cast(Of Object).ToArray()))
            Next
            Return result
        End Function

        ' SAT tax code and name.
        Private Shared Function TaxCode(Impuesto As String) As String
            ' Names and codes both map to the SAT code, ignoring case and surrounding spaces.
            ' Anything else comes back unchanged and untrimmed, and Nothing comes back as Nothing.
            Select Case If(Impuesto, "").Trim().ToUpperInvariant()
                Case "ISR", "001" : Return "001"
                Case "IVA", "002" : Return "002"
                Case "IEPS", "003" : Return "003"
                Case Else : Return Impuesto
            End Select
        End Function

        Private Shared Function TaxName(Impuesto As String) As String
            ' This goes through TaxCode so that a name or a code both give the name: " iva " and
            ' "002" both give IVA.
            Select Case TaxCode(Impuesto)
                Case "001" : Return "ISR"
                Case "002" : Return "IVA"
                Case "003" : Return "IEPS"
                Case Else : Return Impuesto
            End Select
        End Function

        ''' <summary>The transferred taxes of a CFDI 3.2.</summary>
        Public Function GetImpuestosTrasladados32G(Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CLS_gTrasladosInfo)
            Dim list As New List(Of CLS_gTrasladosInfo)
            If Comprobante?.Impuestos?.Traslados Is Nothing Then Return list
            For Each t In Comprobante.Impuestos.Traslados
                ' Only the tax, rate and amount are read from a 3.2 transfer, so the factor type
                ' is fixed to Tasa and the rate and amount are converted with CDec.
                list.Add(New CLS_gTrasladosInfo With {.Clave_Impuesto = TaxCode(t.impuesto.ToString()), .impuesto = TaxName(t.impuesto.ToString()), .TipoFactor = "Tasa", .tasa = CDec(t.tasa), .importe = CDec(t.importe)})
            Next
            Return list
        End Function

        ''' <summary>The transferred taxes of a CFDI 3.3.</summary>
        Public Function GetImpuestosTrasladados33G(Comprobante As EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_gTrasladosInfo)
            Dim list As New List(Of CLS_gTrasladosInfo)
            If Comprobante?.Impuestos?.Traslados Is Nothing Then Return list
            For Each t In Comprobante.Impuestos.Traslados
                ' A 3.3 transfer supplies the factor type and the rate or quota directly.
                list.Add(New CLS_gTrasladosInfo With {.Clave_Impuesto = TaxCode(t.Impuesto), .impuesto = TaxName(t.Impuesto), .TipoFactor = t.TipoFactor.ToString(), .tasa = t.TasaOCuota, .importe = t.Importe})
            Next
            Return list
        End Function

        ''' <summary>The withheld taxes of a CFDI 3.2.</summary>
        Public Function GetImpuestosRetenidos32G(Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CLS_gRetencionesInfo)
            Dim list As New List(Of CLS_gRetencionesInfo)
            If Comprobante?.Impuestos?.Retenciones Is Nothing Then Return list
            For Each r In Comprobante.Impuestos.Retenciones
                ' Withheld taxes keep only the code, name and amount, with no rate or factor type.
                list.Add(New CLS_gRetencionesInfo With {.Clave_Impuesto = TaxCode(r.impuesto.ToString()), .impuesto = TaxName(r.impuesto.ToString()), .importe = CDec(r.importe)})
            Next
            Return list
        End Function

        ''' <summary>The withheld taxes of a CFDI 3.3.</summary>
        Public Function GetImpuestosRetenidos33G(Comprobante As EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_gRetencionesInfo)
            Dim list As New List(Of CLS_gRetencionesInfo)
            If Comprobante?.Impuestos?.Retenciones Is Nothing Then Return list
            For Each r In Comprobante.Impuestos.Retenciones
                list.Add(New CLS_gRetencionesInfo With {.Clave_Impuesto = TaxCode(r.Impuesto), .impuesto = TaxName(r.Impuesto), .importe = r.Importe})
            Next
            Return list
        End Function

        ''' <summary>The payments (Pago nodes of the Pagos complement, with their related documents and taxes) of the CFDI file; an empty list when it has none.</summary>
        Public Function GetPagosG(FilePath As String) As List(Of EntityObjects.Complementos.CLS_Pago)
            Dim list As New List(Of EntityObjects.Complementos.CLS_Pago)
            ' Loading throws for a missing or malformed file, and the exception is not caught
            ' here.
            Dim doc = XDocument.Load(FilePath)
            ' Names match by local name, so the complement is read under any namespace prefix.
            ' Pagos nodes are found at any depth, but only their direct Pago children become
            ' payments.
            For Each pagos In doc.Descendants().Where(Function(e) e.Name.LocalName = "Pagos")
                For Each p In pagos.Elements().Where(Function(e) e.Name.LocalName = "Pago")
                    Dim pago As New EntityObjects.Complementos.CLS_Pago
                    FillFromXml(pago, p)
                    list.Add(pago)
                Next
            Next
            Return list
        End Function

        ''' <summary>The foreign-trade complements (ComercioExterior nodes, with their goods) of a CFDI 3.3.</summary>
        Public Function GetComercioExterior(Comprobante As EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_ComercioExteriorInfo)
            Dim list As New List(Of CLS_ComercioExteriorInfo)
            If Comprobante?.Complemento?.Any Is Nothing Then Return list
            For Each node In Comprobante.Complemento.Any
                ' Each complement node is reparsed from its XML text so LINQ to XML can search it.
                ' DescendantsAndSelf finds ComercioExterior whether it is the node itself or
                ' nested inside it.
                Dim e = XElement.Parse(node.OuterXml)
                For Each cce In e.DescendantsAndSelf().Where(Function(x) x.Name.LocalName = "ComercioExterior")
                    Dim info As New CLS_ComercioExteriorInfo
                    FillFromXml(info, cce)
                    list.Add(info)
                Next
            Next
            Return list
        End Function

        ' Element names kept under another property name.
        Private Shared ReadOnly XmlAliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"DoctoRelacionado", "Documentos"}}

        ' Copies the node's attributes to the properties of the same name, and its child nodes to the
        ' object or list properties of their name (a child with only child nodes holds the list's items).
        Private Shared Sub FillFromXml(target As Object, node As XElement)
            Dim t = target.GetType()
            For Each a In node.Attributes()
                ' Attributes match property names without regard to case; read-only or absent
                ' properties are skipped.
                Dim p = t.GetProperty(a.Name.LocalName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p Is Nothing OrElse Not p.CanWrite Then Continue For
                ' Nullable properties take their underlying type, so Decimal? is filled like
                ' Decimal.
                Dim pt = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                ' A value that fails to parse, such as an enum name that isn't defined, leaves the
                ' property as it was.
                Try
                    If pt Is GetType(String) Then
                        p.SetValue(target, a.Value)
                    ElseIf pt.IsEnum Then
                        p.SetValue(target, [Enum].Parse(pt, a.Value, True))
                    ElseIf pt.IsValueType Then
                        ' Other value types such as Decimal or Date convert with the invariant
                        ' culture, so 1234.50 reads as 1234.5. Class-typed properties other than
                        ' String are not set from attributes.
                        p.SetValue(target, Convert.ChangeType(a.Value, pt, Globalization.CultureInfo.InvariantCulture))
                    End If
                Catch
                End Try
            Next
            For Each child In node.Elements()
                Dim name = child.Name.LocalName
                Dim aliasName As String = Nothing
                ' DoctoRelacionado elements fill the Documentos property, so each related document
                ' of a payment becomes one item there.
                If XmlAliases.TryGetValue(name, aliasName) Then name = aliasName
                Dim p = t.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p Is Nothing Then Continue For
                Dim pt = p.PropertyType
                ' Generic list properties collect items. A missing list is created when the
                ' property can be written; without a list, the child is skipped.
                If pt.IsGenericType AndAlso GetType(IList).IsAssignableFrom(pt) Then
                    Dim items = TryCast(p.GetValue(target), IList)
                    If items Is Nothing AndAlso p.CanWrite Then
                        items = CType(Activator.CreateInstance(pt), IList)
                        p.SetValue(target, items)
                    End If
                    If items Is Nothing Then Continue For
                    Dim itemType = pt.GetGenericArguments()(0)
                    ' A child with no attributes but with child nodes is a wrapper, so
                    ' <Traslados><Traslado/><Traslado/></Traslados> adds two items. Any other
                    ' child, such as each repeated DoctoRelacionado, is one item itself.
                    Dim nodes = If(Not child.HasAttributes AndAlso child.HasElements, child.Elements(), {child})
                    For Each n In nodes
                        Dim item = Activator.CreateInstance(itemType)
                        ' Each item is filled recursively, so nesting goes as deep as the XML.
                        FillFromXml(item, n)
                        items.Add(item)
                    Next
                ElseIf pt.IsClass AndAlso pt IsNot GetType(String) AndAlso pt.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                    Dim value = p.GetValue(target)
                    If value Is Nothing AndAlso p.CanWrite Then
                        value = Activator.CreateInstance(pt)
                        p.SetValue(target, value)
                    End If
                    If value IsNot Nothing Then FillFromXml(value, child)
                End If
            Next
        End Sub
    End Class
End Namespace
