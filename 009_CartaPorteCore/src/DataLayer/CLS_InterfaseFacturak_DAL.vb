' Reads one invoice document, with the operation it references and that operation's detail rows,
' from the source database, and writes such a document set into a destination database.
' GetInvoiceFromCartaPorte returns a DataSet ordered invoice header, operation header, operation
' detail. GetInvoiceTablesFromFacturak returns empty tables with the destination layout in that
' same order. ImportInvoiceToFacturak reads a DataSet by those positions and writes it inside one
' transaction, or only refreshes the operation's client when the invoice UUID is already stored.
' Book tables are found by resolving book ids or book names to table names through CLS_MAESTRA.
' The lookup helpers return 0 when nothing matches, so the caller can raise its own message.
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace DataLayer
''' <summary>
''' Works against two connections. The ConnectionString property is used for reading source
''' documents, and each destination method takes its connection string as an explicit argument.
''' </summary>
Public Class CLS_InterfaseFacturak_DAL
    ''' <summary>
    ''' Source connection, read only by GetInvoiceFromCartaPorte. It stays Nothing when the global
    ''' configuration has no connection string, so a caller must set it before reading.
    ''' </summary>
    Public Property ConnectionString As String
    Public Sub New()
        ' The system connection string is copied only when the global configuration exists and the
        ' string is non-empty; otherwise the property keeps its default.
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub


    ''' <summary>
    ''' Obtener datos de un comprobante de CartaPorte.
    ''' </summary>
    Public Function GetInvoiceFromCartaPorte(combrobante_bookid As Integer, combrobante_id As Integer) As DataSet
        ' Resolves the invoice book id to its header table and reads the row whose NUM_DOC equals
        ' combrobante_id. It then follows that row's OperationBookId and OperationId columns to
        ' read the operation header and its detail rows. Any failure, including an unconfigured
        ' book, is rethrown with a method prefix and the original as the inner exception.
        Try
            ' CLS_MAESTRA is bound to the source connection here, so the book ids passed in are
            ' source-side ids.
            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' An empty table name means the book id is not configured, and nothing can be read
            ' from it.
            Dim comprobante_bookname As String = bfac.GetHeaderTableName(combrobante_bookid)
            If String.IsNullOrWhiteSpace(comprobante_bookname) Then
                Throw New Exception(String.Format("No se encontró el book de comprobantes emitidos con el id {0}.", combrobante_bookid))
            End If
            Dim assql As New Text.StringBuilder()
            ' The NUM_DOC>0 filter keeps non-positive ids from matching; for example,
            ' combrobante_id 0 returns no row.
            assql.AppendFormat("select top 1 * from {0} where NUM_DOC>0 and NUM_DOC = {1}", comprobante_bookname, combrobante_id)
            Dim dtFac As DataTable = SqlHelper.ExecuteDatatable(assql.ToString, ConnectionString)

            ' Both ids stay 0 when the invoice row is absent, and the book lookup below is then
            ' made with id 0.
            Dim operation_bookid As Integer = 0
            Dim operation_id As Integer = 0
            If dtFac IsNot Nothing AndAlso dtFac.Rows.Count > 0 Then
                operation_bookid = dtFac.Rows(0)("OperationBookId")
                operation_id = dtFac.Rows(0)("OperationId")
            End If

            ' The operation book has a header table and a detail table, and both must resolve
            ' before any operation data is read.
            Dim operation_bookname As String = bfac.GetHeaderTableName(operation_bookid)
            If String.IsNullOrWhiteSpace(operation_bookname) Then
                Throw New Exception(String.Format("No se encontró el book de operaciones con el id {0}.", operation_bookid))
            End If

            Dim operation_bookname_det As String = bfac.GetDetailTableName(operation_bookid)
            If String.IsNullOrWhiteSpace(operation_bookname_det) Then
                Throw New Exception(String.Format("No se encontró el book de detalles de operaciones con el id {0}.", operation_bookid))
            End If

            assql = New Text.StringBuilder()
            ' The operation header is matched by NUM_DOC only, without the >0 filter used for the
            ' invoice.
            assql.AppendFormat("select top 1 * from {0} where NUM_DOC = {1}", operation_bookname, operation_id)
            Dim dtOper As DataTable = SqlHelper.ExecuteDatatable(assql.ToString, ConnectionString)

            assql = New Text.StringBuilder()
            ' Every detail row of the operation is read.
            assql.AppendFormat("select * from {0} where NUM_DOC = {1}", operation_bookname_det, operation_id)
            Dim dtOperDet As DataTable = SqlHelper.ExecuteDatatable(assql.ToString, ConnectionString)

            ' Tables are named after the logical book names, not the physical table names, because
            ' GetInvoiceTablesFromFacturak and ImportInvoiceToFacturak resolve tables again from
            ' TableName. The detail table takes the operation book name plus DET.
            Dim bbook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            dtFac.TableName = bbook.GetBookName(combrobante_bookid)
            dtOper.TableName = bbook.GetBookName(operation_bookid)
            dtOperDet.TableName = dtOper.TableName & "DET"

            ' The order of insertion fixes the indexes 0 invoice, 1 operation and 2 operation
            ' detail, which the other two public methods read by position.
            Dim ds As New DataSet("Comprobante")
            ds.Tables.Add(dtFac)
            ds.Tables.Add(dtOper)
            ds.Tables.Add(dtOperDet)
            Return ds
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobante: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Crear tablas de salida para importar un comprobante.
    ''' </summary>
    Public Function GetInvoiceTablesFromFacturak(dsComprobante As DataSet, FacturakConnectionString As String) As DataSet
        ' Builds an empty DataSet with the destination database's column layout for the invoice
        ' header, the operation header and the operation detail. The book names come from the
        ' tables of the given DataSet. The returned tables hold no rows and carry the names that
        ' ImportInvoiceToFacturak resolves again.
        Try
            If dsComprobante Is Nothing Then Throw New Exception("No se recibieron los datos del comprobante a importar.")

            ' The invoice book is mapped by text replacement, so CP_Facturas becomes
            ' eFact_Facturas. Replace changes every occurrence of CP_, not only a leading one. The
            ' operation book keeps the same name in both databases.
            Dim invoice_bookname As String = dsComprobante.Tables(0).TableName.Replace("CP_", "eFact_")
            Dim operation_bookname As String = dsComprobante.Tables(1).TableName

            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}

            Dim header_invoice_bookname As String = bfac.GetHeaderTableName(invoice_bookname)
            If String.IsNullOrWhiteSpace(header_invoice_bookname) Then
                Throw New Exception(String.Format("No se encontró el book [{0}].", invoice_bookname))
            End If

            Dim header_operation_bookname As String = bfac.GetHeaderTableName(operation_bookname)
            If String.IsNullOrWhiteSpace(header_operation_bookname) Then
                Throw New Exception(String.Format("No se encontró el book [{0}].", operation_bookname))
            End If

            Dim detail_operation_bookname As String = bfac.GetDetailTableName(operation_bookname)
            If String.IsNullOrWhiteSpace(detail_operation_bookname) Then
                Throw New Exception(String.Format("No se encontró la tabla de detalles del book [{0}].", operation_bookname))
            End If

            Dim sql As New Text.StringBuilder()
            ' The always-false 0>1 filter with top 0 returns column metadata and no rows. The
            ' three statements run as one batch, so Fill creates three tables in statement order,
            ' named Table, Table1 and Table2 until they are renamed below.
            sql.AppendFormat("select top 0 * from {0} where 0>1;{1}", header_invoice_bookname, Environment.NewLine)
            sql.AppendFormat("select top 0 * from {0} where 0>1;{1}", header_operation_bookname, Environment.NewLine)
            sql.AppendFormat("select top 0 * from {0} where 0>1;{1}", detail_operation_bookname, Environment.NewLine)

            Dim ds As New DataSet("Comprobante")
            ' Fill opens and closes the connection itself, and the Using blocks dispose the
            ' connection, the command and the adapter.
            Using cnn As New SqlClient.SqlConnection(FacturakConnectionString)
                Using cmm As New SqlClient.SqlCommand(sql.ToString(), cnn)
                    cmm.CommandType = CommandType.Text
                    Using da As New SqlClient.SqlDataAdapter(cmm)
                        da.Fill(ds)
                    End Using
                End Using
            End Using

            ' Book names, not physical names, are set here so the importer can resolve them. The
            ' detail table gets the same DET suffix as in GetInvoiceFromCartaPorte.
            ds.Tables(0).TableName = invoice_bookname
            ds.Tables(1).TableName = operation_bookname
            ds.Tables(2).TableName = operation_bookname & "DET"

            Return ds
        Catch ex As Exception
            Throw New Exception(String.Format("GetInvoiceTablesFromFacturak: {0}", ex.Message), ex)
        End Try
    End Function


    ''' <summary>
    ''' Importar un comprobante a Facturak.
    ''' </summary>
    Public Function ImportInvoiceToFacturak(dsComprobanteFk As DataSet, FacturakConnectionString As String) As Integer
        ' Writes one invoice header and one operation header, with the operation's detail rows,
        ' into the destination database and returns the invoice NUM_DOC. Tables are read by
        ' position: 0 invoice header, 1 operation header, 2 operation detail, each named by its
        ' book. The book, series, branch and client lookups all run before the transaction object
        ' is created, so a missing reference fails before any insert.
        Try
            If dsComprobanteFk Is Nothing Then Throw New Exception("No se recibieron los datos del comprobante a importar.")
            ' Each header table must hold exactly one row; the detail table has no count check
            ' here.
            If dsComprobanteFk.Tables(0).Rows.Count <= 0 Then Throw New Exception("No se recibió el comprobante a importar.")
            If dsComprobanteFk.Tables(0).Rows.Count > 1 Then Throw New Exception("Solo es posible importar un comprobante a la vez.")
            If dsComprobanteFk.Tables(1).Rows.Count <= 0 Then Throw New Exception("No se recibió la operación a importar.")
            If dsComprobanteFk.Tables(1).Rows.Count > 1 Then Throw New Exception("Solo es posible importar una operación a la vez.")

            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}
            Dim bb As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {.ConnectionString = FacturakConnectionString}

            Dim dtHeadComp As DataTable = dsComprobanteFk.Tables(0)
            Dim dtHeadOper As DataTable = dsComprobanteFk.Tables(1)
            Dim dtDetOper As DataTable = dsComprobanteFk.Tables(2)
            Dim invoice_bookname As String = dtHeadComp.TableName
            Dim operation_bookname As String = dtHeadOper.TableName

            If True Then
                ' The UUID decides between inserting a new document and refreshing an existing
                ' one. GetInvoicIdFromFacturak returns the stored NUM_DOC, or 0 when the UUID is
                ' not stored.
                Dim UUID As String = dtHeadComp.Rows(0)("UUID").ToString.Trim()
                Dim invoice_id As Integer = GetInvoicIdFromFacturak(invoice_bookname, UUID, FacturakConnectionString)
                Dim invoice_exists_in_facturak As Boolean = False
                If invoice_id > 0 Then
                    invoice_exists_in_facturak = True
                End If

                Dim header_invoice_bookname As String = bfac.GetHeaderTableName(invoice_bookname)
                If String.IsNullOrWhiteSpace(header_invoice_bookname) Then
                    Throw New Exception(String.Format("No se encontró el book [{0}].", invoice_bookname))
                End If

                ' These book ids are written into CVE_BLOQ and into the cross-reference columns
                ' further down.
                Dim invoice_bookid As Integer = bb.GetId(invoice_bookname)

                Dim header_operation_bookname As String = bfac.GetHeaderTableName(operation_bookname)
                If String.IsNullOrWhiteSpace(header_operation_bookname) Then
                    Throw New Exception(String.Format("No se encontró el book [{0}].", operation_bookname))
                End If

                Dim operation_bookid As Integer = bb.GetId(operation_bookname)
                Dim detail_operation_bookname As String = bfac.GetDetailTableName(operation_bookname)
                If String.IsNullOrWhiteSpace(detail_operation_bookname) Then
                    Throw New Exception(String.Format("No se encontró la tabla de detalles del book [{0}].", operation_bookname))
                End If

                ' The series code is upper-cased and trimmed before the lookup; a series with no
                ' eFact_Folios row stops the import.
                Dim idSerie As String = dtHeadComp.Rows(0)("FolioSeries").ToString.ToUpper.Trim()
                Dim serieid As Integer = GetSerieId(idSerie, FacturakConnectionString)
                If serieid <= 0 Then
                    Throw New Exception(String.Format("No se encontró la serie: {0}.", idSerie))
                End If
                Dim EmisorName As String = dtHeadComp.Rows(0)("EmisorRFC").ToString.ToUpper.Trim()
                ' Branch and client are matched by RFC first; the name only chooses among several
                ' rows that share that RFC.
                Dim sucursalid As Integer = GetSucursalId(dtHeadComp.Rows(0)("EmisorRFC").ToString, dtHeadComp.Rows(0)("EmisorName").ToString, FacturakConnectionString)
                If sucursalid <= 0 Then
                    Throw New Exception(String.Format("No se encontró la sucursal: {0}.", EmisorName))
                End If
                Dim ReceptorName As String = dtHeadComp.Rows(0)("ReceptorRFC").ToString.ToUpper.Trim()
                Dim clientid As Integer = GetClientId(dtHeadComp.Rows(0)("ReceptorRFC").ToString, dtHeadComp.Rows(0)("ReceptorName").ToString, FacturakConnectionString)
                If clientid <= 0 Then
                    Throw New Exception(String.Format("No se encontró al cliente: {0}.", ReceptorName))
                End If

                ' paso records the current step, so the rethrown message shows where inside the
                ' transaction the failure happened, for example "Detalles operación: " followed by
                ' the inner message.
                Dim paso As String = "Error"

                Dim tr As New LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(FacturakConnectionString)
                Try

                    If Not invoice_exists_in_facturak Then
                        'Generar el comprobante de la operación.
                        Dim assql_comprobante As New Text.StringBuilder()
                        paso = "Operación"
                        ' The operation folio is taken through tr, the same transaction object
                        ' used for the inserts, so the counter change is committed or rolled back
                        ' together with them.
                        Dim next_folio_operation As Integer = GetNextFolio(operation_bookname, tr)
                        SetHeaderInternalValues(dtHeadOper, operation_bookid, next_folio_operation)
                        ' Links the operation to the invoice book and to the resolved client
                        ' before its insert text is built.
                        dtHeadOper.Rows(0)("ComprobanteBookId") = invoice_bookid
                        dtHeadOper.Rows(0)("IDCliente") = clientid
                        ' For a header table GetData leaves out CVE_ENC. The select @@Identity in
                        ' the same batch returns the key of the new row.
                        Dim d As Dictionary(Of String, String) = GetData(dtHeadOper.Rows(0))
                        assql_comprobante.AppendFormat("insert into {0} ({1}) values ({2});{3}", header_operation_bookname, d("Columns"), d("Values"), Environment.NewLine)
                        assql_comprobante.AppendLine("select @@Identity;")
                        ' key_operation_header becomes CVE_ENC on every detail row, tying the
                        ' details to this header.
                        Dim key_operation_header As Integer = tr.ExecuteScalar(assql_comprobante.ToString)

                        paso = "Detalles operación"
                        ' The details share the header's book id and folio and also carry its
                        ' identity key.
                        SetDetailsInternalValues(dtDetOper, operation_bookid, next_folio_operation, key_operation_header)
                        assql_comprobante.Clear()
                        Dim assql_partida As New Text.StringBuilder()
                        ' All detail rows go into one multi-row insert. The column list is written
                        ' once, from the first row, and each row adds a parenthesized values
                        ' group, separated from the previous one by a comma and a newline. For two
                        ' rows the text reads insert into T (cols) values (v1), then (v2) on the
                        ' next line.
                        For Each row As DataRow In dtDetOper.Rows
                            Dim di As Dictionary(Of String, String) = GetData(row)
                            If assql_comprobante.Length <= 0 Then
                                assql_comprobante.AppendFormat("insert into {0} ({1}) {2}values {2}", detail_operation_bookname, di("Columns"), Environment.NewLine)
                            End If
                            If assql_partida.Length > 0 Then assql_partida.AppendLine(",")
                            assql_partida.AppendFormat("({0})", di("Values"))
                        Next
                        assql_comprobante.Append(assql_partida)

                        Dim xrows As Integer = tr.ExecuteNonQuery(assql_comprobante.ToString)

                        'Generar el comprobante del CFD.
                        paso = "Comprobante"
                        ' The invoice folio is taken after the operation is inserted, from the
                        ' invoice book's own counter.
                        Dim next_folio_invoice As Integer = GetNextFolio(invoice_bookname, tr)
                        SetHeaderInternalValues(dtHeadComp, invoice_bookid, next_folio_invoice)
                        ' The invoice points back to the operation by book id and folio (NUM_DOC),
                        ' not by identity key. It also carries the resolved series, branch and
                        ' client ids.
                        dtHeadComp.Rows(0)("OperationBookId") = operation_bookid
                        dtHeadComp.Rows(0)("OperationId") = next_folio_operation
                        dtHeadComp.Rows(0)("SerieId") = serieid
                        dtHeadComp.Rows(0)("Sucursal") = sucursalid
                        dtHeadComp.Rows(0)("IDCliente") = clientid
                        Dim di2 As Dictionary(Of String, String) = GetData(dtHeadComp.Rows(0))
                        assql_comprobante.Clear()
                        assql_comprobante.AppendFormat("insert into {0} ({1}) values ({2});{3}", header_invoice_bookname, di2("Columns"), di2("Values"), Environment.NewLine)
                        assql_comprobante.AppendLine("select @@Identity;")
                        Dim key_invoice_header As Integer = tr.ExecuteScalar(assql_comprobante.ToString)

                        assql_comprobante.Clear()
                        ' Sets the link in the other direction: the operation header's
                        ' ComprobanteId gets the invoice folio, matched on NUM_DOC only.
                        assql_comprobante.AppendFormat("update {0} set ComprobanteId = '{1}' where NUM_DOC = {2};", header_operation_bookname, next_folio_invoice, next_folio_operation)
                        tr.ExecuteNonQuery(assql_comprobante.ToString)

                        ' The value returned is the invoice folio, not the identity key read
                        ' above.
                        tr.CommitTransaction()
                        Return next_folio_invoice
                    Else
                        ' For an existing invoice nothing is inserted. The batch reads the stored
                        ' invoice's operation reference and client. It then updates the
                        ' operation's IDCliente only when that client is positive and differs, so
                        ' running the import again changes nothing further in this field.
                        Dim assql_param As New Text.StringBuilder()
                        assql_param.AppendLine("declare @OperacionBookId integer; declare @OperacionId integer; declare @IdCliente integer;")
                        assql_param.AppendFormat("select @OperacionBookId = OperationBookId, @OperacionId = OperationId, @IdCliente = IDCliente from {0} where NUM_DOC > 0 and UUID = '{1}';{2}", _
                                                 header_invoice_bookname, Replace(UUID, "'", "''"), Environment.NewLine)
                        assql_param.AppendFormat("if isnull(@IdCliente,0) > 0 update {0} set IDCliente = @IdCliente where CVE_BLOQ = @OperacionBookId and NUM_DOC = @OperacionId and IDCliente <> @IdCliente;", _
                                                 header_operation_bookname)
                        tr.ExecuteNonQuery(assql_param.ToString)
                        tr.CommitTransaction()
                        ' Returns the NUM_DOC that was found by UUID before the transaction
                        ' started.
                        Return invoice_id
                    End If

                Catch ex As Exception
                    ' A failure in either branch rolls back what was sent through tr, then
                    ' rethrows with the step name as prefix.
                    If tr IsNot Nothing Then
                        tr.RollBackTransaction()
                    End If
                    Throw New Exception(String.Format("{0}: {1}", paso, ex.Message), ex)
                End Try
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobante: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Stamps the book id, folio, creation time, user initials and fixed parent and counter values
    ''' on each row of a header table before GetData builds its insert. BeginEdit and EndEdit group
    ''' each row's changes. If an assignment fails, for instance because a column is missing,
    ''' CancelEdit reverts only that row, and rows edited before it keep their new values.
    ''' </summary>
    Public Sub SetHeaderInternalValues(dt As DataTable, cve_bloq As Integer, num_doc As Integer)
        Try
            For Each row As DataRow In dt.Rows
                Try
                    row.BeginEdit()
                    row("CVE_BLOQ") = cve_bloq
                    row("NUM_DOC") = num_doc
                    ' Now() is read once per row here, whereas the detail method uses one
                    ' timestamp for all rows.
                    row("FHA_ALTA") = Now()
                    row("USUARIO") = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales
                    row("NUMDOCPADRE") = 0
                    row("BLQPADRE") = 0
                    row("CONT_ENC") = 1
                    row.EndEdit()
                Catch ex As Exception
                    row.CancelEdit()
                    Throw ex
                End Try
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("SetInternalValues: {0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same stamping to detail rows and adds CVE_ENC, the identity key of the inserted
    ''' header. GetData keeps CVE_ENC only for tables that have an idDet column.
    ''' </summary>
    Public Sub SetDetailsInternalValues(dt As DataTable, cve_bloq As Integer, num_doc As Integer, cve_enc As Integer)
        Try
            ' One timestamp is taken before the loop, so all detail rows share the same FHA_ALTA.
            Dim fhaalta As DateTime = Now()
            For Each row As DataRow In dt.Rows
                Try
                    row.BeginEdit()
                    row("CVE_BLOQ") = cve_bloq
                    row("CVE_ENC") = cve_enc
                    row("NUM_DOC") = num_doc
                    row("FHA_ALTA") = fhaalta
                    row("USUARIO") = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales
                    row("CONT_DET") = 1
                    row.EndEdit()
                Catch ex As Exception
                    row.CancelEdit()
                    Throw ex
                End Try
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("SetInternalValues: {0}", ex.Message), ex)
        End Try
    End Sub

    Public Function GetNextFolio(bookname As String, transac As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        Try
            'Obtener el folio del comprobante.
            If transac Is Nothing Then Throw New Exception("No se recibió la transacción.")

            Dim assql As New Text.StringBuilder()
            assql.AppendFormat("update dbCONF_BLOQ set FOL_ACT = FOL_ACT + 1 where DES_BLOQ = '{0}' and ESTATUS = 'A';{1}", Replace(bookname, "'", "''"), Environment.NewLine)
            assql.AppendLine("declare @FOL_ACT as integer;")
            assql.AppendLine("set @FOL_ACT = 0;")
            assql.AppendFormat("select @FOL_ACT = FOL_ACT - 1 from dbCONF_BLOQ where DES_BLOQ = '{0}' and ESTATUS = 'A';{1}", Replace(bookname, "'", "''"), Environment.NewLine)
            assql.AppendLine("select @FOL_ACT as [FOL_ACT]")

            Dim objfolio As Object = transac.ExecuteScalar(assql.ToString)
            If objfolio IsNot Nothing AndAlso Not IsDBNull(objfolio) AndAlso IsNumeric(objfolio) AndAlso objfolio > 0 Then
                Return CInt(objfolio)
            End If

            Return 0

        Catch ex As Exception
            Throw New Exception(String.Format("GetNextFolio: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the bracketed column list and the matching value list used by the inserts, returned
    ''' under the keys Columns and Values. Tables with an idDet column skip that column; all other
    ''' tables skip CVE_ENC. Every value is sent as quoted text, numbers included, with single
    ''' quotes doubled, so O'Hara becomes 'O''Hara'. DBNull in a non-date column becomes an empty
    ''' string.
    ''' </summary>
    Public Function GetData(row As DataRow) As Dictionary(Of String, String)
        Dim sCols As New Text.StringBuilder()
        Dim sVals As New Text.StringBuilder()

        Dim exclude_columns As String()
        If row.Table.Columns.Contains("idDet") Then
            exclude_columns = {"idDet"}
        Else
            exclude_columns = {"CVE_ENC"}
        End If
        For Each dc As DataColumn In row.Table.Columns

            If exclude_columns.Contains(dc.ColumnName) Then Continue For

            If sCols.Length > 0 Then sCols.Append(",")
            If sVals.Length > 0 Then sVals.Append(",")

            sCols.AppendFormat("[{0}]", dc.ColumnName)

            Select Case dc.DataType
                ' Date columns are written as yyyy-MM-dd HH:mm:ss. A DBNull turns into an empty
                ' string, fails IsDate and is sent as NULL.
                Case GetType(DateTime)
                    If IsDate(row(dc.ColumnName).ToString) Then
                        sVals.AppendFormat("'{0}'", CDate(row(dc.ColumnName)).ToString("yyyy-MM-dd HH:mm:ss"))
                    Else
                        sVals.AppendFormat("NULL")

                    End If
                Case Else
                    sVals.AppendFormat("'{0}'", row(dc.ColumnName).ToString.Replace("'", "''"))
            End Select
        Next

        Dim dict As New Dictionary(Of String, String)
        dict.Add("Columns", sCols.ToString)
        dict.Add("Values", sVals.ToString)

        Return dict
    End Function

    ''' <summary>
    ''' Obtener el id de una serie.
    ''' </summary>
    Public Function GetSerieId(serie As String, FacturakConnectionString As String) As Integer
        ' Returns the NUM_DOC of the first eFact_Folios row with a positive NUM_DOC whose Series
        ' equals the given code, or 0 when no row matches; the caller treats 0 as not found.
        Try
            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}
            Dim folios_bookname As String = bfac.GetHeaderTableName("eFact_Folios")
            If String.IsNullOrWhiteSpace(folios_bookname) Then
                Throw New Exception("No se encontró el book [eFact_Folios].")
            End If
            Dim assql As String = String.Format("select top 1 NUM_DOC from {0} where NUM_DOC>0 and Series = '{1}';", folios_bookname, Replace(serie, "'", "''"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(assql, FacturakConnectionString)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Return 0
            Return dt.Rows(0)("NUM_DOC")
        Catch ex As Exception
            Throw New Exception(String.Format("GetSerieId: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Finds the eClient NUM_DOC for an RFC. When several clients share that RFC, the one whose
    ''' name matches after RemoveSpecialCharacters, upper-casing and trimming is chosen. Returns 0
    ''' only when the RFC has no row.
    ''' </summary>
    Public Function GetClientId(rfc As String, razon_social As String, FacturakConnectionString As String) As Integer
        Try
            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}
            Dim clients_bookname As String = bfac.GetHeaderTableName("eClient")
            If String.IsNullOrWhiteSpace(clients_bookname) Then
                Throw New Exception("No se encontró el book [eClient].")
            End If
            Dim assql As String = String.Format("select NUM_DOC, RazonSocial from {0} where NUM_DOC>0 and RFC = '{1}';", clients_bookname, Replace(rfc, "'", "''"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(assql, FacturakConnectionString)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Return 0

            'El RFC existe.
            Dim razon_social_invoice As String = RemoveSpecialCharacters(razon_social.ToUpper().Trim())
            ' The marker _____PRUEBA_____ is removed only from the incoming name, not from the
            ' stored names, before the comparison.
            razon_social_invoice = razon_social_invoice.Replace("_____PRUEBA_____", "")
            For Each rw As DataRow In dt.Rows
                Dim razon_social_existente As String = RemoveSpecialCharacters(rw("RazonSocial").ToString.ToUpper.Trim())
                If razon_social_invoice.Equals(razon_social_existente, StringComparison.OrdinalIgnoreCase) Then
                    Return rw("NUM_DOC")
                End If
            Next

            ' When no name matches, the first row for the RFC is used instead of failing, so the
            ' RFC alone decides.
            Return dt.Rows(0)("NUM_DOC")
        Catch ex As Exception
            Throw New Exception(String.Format("GetClientId: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same matching as GetClientId, against eFact_Sucursales and its Nombre column. The
    ''' RFC selects the rows, the normalized name picks among them, and the first row is the
    ''' fallback. Returns 0 when the RFC is unknown.
    ''' </summary>
    Public Function GetSucursalId(rfc As String, nombre As String, FacturakConnectionString As String) As Integer
        Try
            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}
            Dim sucursal_bookname As String = bfac.GetHeaderTableName("eFact_Sucursales")
            If String.IsNullOrWhiteSpace(sucursal_bookname) Then
                Throw New Exception("No se encontró el book [eFact_Sucursales].")
            End If
            Dim assql As String = String.Format("select NUM_DOC, Nombre from {0} where NUM_DOC>0 and RFC = '{1}';", sucursal_bookname, Replace(rfc, "'", "''"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(assql, FacturakConnectionString)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Return 0

            'El RFC existe.
            Dim nombre_sucursal_invoice As String = RemoveSpecialCharacters(nombre.ToUpper().Trim())
            nombre_sucursal_invoice = nombre_sucursal_invoice.Replace("_____PRUEBA_____", "")
            For Each rw As DataRow In dt.Rows
                Dim nombre_sucursal_existente As String = RemoveSpecialCharacters(rw("Nombre").ToString.ToUpper().Trim())
                If nombre_sucursal_invoice.Equals(nombre_sucursal_existente, StringComparison.OrdinalIgnoreCase) Then
                    Return rw("NUM_DOC")
                End If
            Next

            Return dt.Rows(0)("NUM_DOC")
        Catch ex As Exception
            Throw New Exception(String.Format("GetSucursalId: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Verificar si un cfdi existe en Facturak.
    ''' </summary>
    Public Function GetInvoicIdFromFacturak(bookname As String, uuid As String, FacturakConnectionString As String) As Integer
        ' Returns the positive NUM_DOC of the first header row with the given UUID in the book's
        ' table, resolved in the database given by the argument. Returns 0 when no row has that
        ' UUID or the value is not a positive number.
        Try
            Dim bfac As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = FacturakConnectionString}
            Dim bookname_cfd As String = bfac.GetHeaderTableName(bookname)
            If String.IsNullOrWhiteSpace(bookname_cfd) Then Throw New Exception(String.Format("No se encontró el book [{0}].", bookname))

            Dim assql As New Text.StringBuilder()
            assql.AppendFormat("select top 1 NUM_DOC from {0} where NUM_DOC>0 and UUID = '{1}'", bookname_cfd, Replace(uuid, "'", "''"))
            Dim numdoc As Object = SqlHelper.ExecuteScalar(assql.ToString, FacturakConnectionString)
            If numdoc IsNot Nothing AndAlso Not IsDBNull(numdoc) AndAlso IsNumeric(numdoc) AndAlso CInt(numdoc) > 0 Then
                Return numdoc
            End If
            Return 0
        Catch ex As Exception
            Throw New Exception(String.Format("InvoiceExistsInFacturak: {0}", ex.Message), ex)
        End Try
    End Function
    ''' <summary>
    ''' Boolean form of the id lookup: true only for a positive NUM_DOC.
    ''' </summary>
    Public Function InvoiceExistsInFacturak(bookname As String, uuid As String, FacturakConnectionString As String) As Boolean
        Return GetInvoicIdFromFacturak(bookname, uuid, FacturakConnectionString) > 0
    End Function

End Class
End Namespace
