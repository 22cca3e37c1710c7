' Reads and writes payment-receipt complement records kept in book tables: a receipt header
' (m_BookName), payments (m_BookName2), related documents (m_BookName3) and tax transfers
' (m_BookName6). Each reader resolves the book's physical header table through
' CLS_MAESTRA.GetHeaderTableName, formats the SQL text, runs it with ExecuteDatatable and maps
' rows through GetEntityObject6 or GetEntityObject2. Each writer gathers column/value pairs as
' CLS_FieldValues and passes them with a book name to Functions.InsertinBook or UpdateinBook.
' GetNumDocByNoControl chains two lookups: a control number to a voucher id pair, then that pair
' to a payment NUM_DOC. Every method rethrows any exception raised inside its Try block.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Returns the tax-transfer rows of book m_BookName6 linked to one operation, skipping rows
        ''' whose num_doc is not positive. The list is empty, never Nothing, when the table name
        ''' cannot be resolved or no row matches.
        ''' </summary>
        Public Function GetComplementoByOperationId6(OperationId As Integer) As List(Of CLS_Traslado)
            Dim lstResult As New List(Of CLS_Traslado)

            Try
                ' The physical table name is looked up on every call from the book name, using
                ' this object's connection string, rather than being cached.
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }.GetHeaderTableName(m_BookName6)
                ' With no resolvable table the query is skipped and the empty list created above
                ' is returned.
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim Sql As String =
                        String.Format(
                            "select * from {0} where (num_doc > 0) and (OperacionId={1});",
                            tableName, OperationId)
                    ' No parameter collection is passed because OperationId is already formatted
                    ' into the SQL text.
                    Dim dtResult As DataTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        For Each dtRow As DataRow In dtResult.Rows
                            lstResult.Add(GetEntityObject6(dtRow))
                        Next
                    End If
                End If
                Return lstResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one row to a CLS_Traslado, taking Id from NUM_DOC; a Nothing row yields Nothing.
        ''' Only Base is checked for DBNull, so the other five columns are assigned exactly as the
        ''' row holds them.
        ''' </summary>
        Private Function GetEntityObject6(row As DataRow) As CLS_Traslado
            Dim rep As CLS_Traslado = Nothing
            If row IsNot Nothing Then
                rep = New CLS_Traslado
                With rep
                    .Id = row("NUM_DOC")
                    .Impuesto = row("Impuesto")
                    .TipoFactor = row("TipoFactor")
                    .TasaOCuota = row("TasaOCuota")
                    .Importe = row("Importe")
                    ' Base is optional: when the column is DBNull it keeps whatever default
                    ' CLS_Traslado gives it.
                    If Not IsDBNull(row("Base")) Then
                        .Base = Convert.ToDecimal(row("Base"))
                    End If
                End With
            End If
            Return rep
        End Function

        ''' <summary>
        ''' Looks up one payment in book m_BookName2 by NUM_DOC. When the table is unresolved or
        ''' nothing matches, it returns a freshly constructed CLS_Pago instead of Nothing, so
        ''' callers cannot test for Nothing to detect absence.
        ''' </summary>
        Public Function GetComplementoByNumDoc(NumDoc As Integer) As CLS_Pago
            Try
                Dim lstResult As New CLS_Pago
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim Sql As String = String.Format("select * from {0} where (NUM_DOC={1});", tableName, NumDoc)
                    Dim dtResult As DataTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        ' Only the first row is mapped even if several share the NUM_DOC;
                        ' GetComplementoByNumDocmMulti returns them all.
                        lstResult = GetEntityObject2(dtResult.Rows(0))
                    End If
                End If
                Return lstResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as GetComplementoByNumDoc but maps every matching row, returning an empty
        ''' list when none match or the table is unresolved.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(NumDoc As Integer) As List(Of CLS_Pago)
            Dim lstResult As New List(Of CLS_Pago)

            Try
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim Sql As String = String.Format("Select * From {0} Where NUM_DOC={1};", tableName, NumDoc)
                    Dim dtResult As DataTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        For Each dtRow As DataRow In dtResult.Rows
                            lstResult.Add(GetEntityObject2(dtRow))
                        Next
                    End If
                End If
                Return lstResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the payment NUM_DOC for a control number in two steps: it reads ComprobanteId and
        ''' ComprobanteBookId from the header table of book BookId, then searches the m_BookName2
        ''' table for that pair. If the first step finds nothing, it repeats it against the book of
        ''' series "PAG". The result is 0 whenever a step finds no row.
        ''' </summary>
        Public Function GetNumDocByNoControl(NoControl As String, BookId As Integer) As Integer
            Dim intResult As Integer = 0

            Try
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tableName) Then
                    ' The header table name is built directly as dbENC plus the book id, e.g.
                    ' BookId 12 gives dbENC12, without going through GetHeaderTableName. Single
                    ' quotes in NoControl are doubled so the value stays one SQL literal: AB'1
                    ' becomes 'AB''1'.
                    Dim Sql As String = String.Format("Select ComprobanteId, ComprobanteBookId from dbENC{0} where NoControl = '{1}' And ComprobanteId > 0 And Num_Doc > 0;", BookId, Replace(NoControl, "'", "''"))
                    Dim dtResult As DataTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        ' Both ids are read into strings and later inserted unquoted into the next
                        ' query, so the SQL relies on them holding numeric text.
                        Dim ComprobanteId As String = dtResult.Rows(0)("ComprobanteId")
                        Dim ComprobanteBookId As String = dtResult.Rows(0)("ComprobanteBookId")
                        Sql = String.Format("SELECT Num_Doc FROM {0} where ComprobanteId = {1} And ComprobanteBookId = {2}", tableName, ComprobanteId, ComprobanteBookId)
                        dtResult = Me.ExecuteDatatable(Sql, Nothing, Nothing)

                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            ' When several payments carry the same voucher pair, only the first
                            ' row's Num_Doc is returned.
                            intResult = dtResult.Rows(0)("Num_Doc")
                        End If
                    Else
                        Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                        ' If no series object comes back for "PAG", reading Serie.BookId below
                        ' raises an exception that the Catch rethrows.
                        Dim Serie As CLS_SerieInfo = SerieBAL.GetSeriesBySerie("PAG")
                        ' Same query as the first search, now against the header table of the
                        ' series' book.
                        Sql = String.Format("Select ComprobanteId, ComprobanteBookId from dbENC{0} where NoControl = '{1}' And ComprobanteId > 0 And Num_Doc > 0;", Serie.BookId, Replace(NoControl, "'", "''"))
                        dtResult = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                            Dim ComprobanteId As String = dtResult.Rows(0)("ComprobanteId")
                            Dim ComprobanteBookId As String = dtResult.Rows(0)("ComprobanteBookId")
                            Sql = String.Format("SELECT Num_Doc FROM {0} where ComprobanteId = {1} And ComprobanteBookId = {2}", tableName, ComprobanteId, ComprobanteBookId)
                            dtResult = Me.ExecuteDatatable(Sql, Nothing, Nothing)

                            If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                                intResult = dtResult.Rows(0)("Num_Doc")
                            End If
                        End If
                    End If
                End If

                Return intResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Creates the receipt header in book m_BookName with its version and operation link,
        ''' returning InsertinBook's result unchanged. Fields added without a type rely on
        ''' CLS_FieldValues' default field type.
        ''' </summary>
        Public Function Insert(RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                With RecepcionPagos
                    lstFields.Add(New CLS_FieldValues("Version", .Version))
                    lstFields.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.Integer))
                    lstFields.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, ModEnums.FieldType.Integer))
                End With
                Return Functions.InsertinBook(m_BookName, lstFields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites only the Version of an existing header; NUM_DOC is sent as a field and the Id
        ''' is also passed as the record key.
        ''' </summary>
        Public Function Update(RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                With RecepcionPagos
                    lstFields.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.Integer))
                    lstFields.Add(New CLS_FieldValues("Version", .Version))
                End With
                ' IIf yields an Object that is converted back to Integer on return: the record's
                ' Id when UpdateinBook reports more than zero, otherwise 0.
                Return IIf(Functions.UpdateinBook(m_BookName, lstFields, Nothing, RecepcionPagos.Id, ConnectionString) > 0, RecepcionPagos.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts one payment into book m_BookName2. OperacionId, RFC and NoDeControl are written
        ''' only here, because Update2 does not send them, so changing them later needs another
        ''' path.
        ''' </summary>
        Public Function Insert2(Pago As CLS_Pago) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                With Pago
                    ' CuentaPago and FechaPago carry explicit Textbox and Datebox types; every
                    ' other field uses the default type of CLS_FieldValues.
                    lstFields.Add(New CLS_FieldValues("CuentaPago", .CuentaPago, ModEnums.FieldType.Textbox))
                    lstFields.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.Datebox))
                    lstFields.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP))
                    lstFields.Add(New CLS_FieldValues("MonedaP", .MonedaP))
                    lstFields.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    lstFields.Add(New CLS_FieldValues("Monto", .Monto))
                    lstFields.Add(New CLS_FieldValues("NumOperacion", .NumOperacion))
                    lstFields.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    lstFields.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    lstFields.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    lstFields.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    lstFields.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    lstFields.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    lstFields.Add(New CLS_FieldValues("CertPago", .CertPago))
                    lstFields.Add(New CLS_FieldValues("CadPago", .CadPago))
                    lstFields.Add(New CLS_FieldValues("SelloPago", .SelloPago))
                    lstFields.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.Integer))
                    lstFields.Add(New CLS_FieldValues("RFC", .RFC))
                    lstFields.Add(New CLS_FieldValues("TotalPropina", .TotalPropina))
                    lstFields.Add(New CLS_FieldValues("GranTotalPago", .GranTotalPago))
                    lstFields.Add(New CLS_FieldValues("NoDeControl", .NoDeControl))
                End With
                Return Functions.InsertinBook(m_BookName2, lstFields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites an existing payment identified by Pago.Id with the same fields as Insert2,
        ''' minus OperacionId, RFC and NoDeControl, which keep their stored values.
        ''' </summary>
        Public Function Update2(Pago As CLS_Pago) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                With Pago
                    lstFields.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.Integer))
                    lstFields.Add(New CLS_FieldValues("CuentaPago", .CuentaPago, ModEnums.FieldType.Textbox))
                    lstFields.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.Datebox))
                    lstFields.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP))
                    lstFields.Add(New CLS_FieldValues("MonedaP", .MonedaP))
                    lstFields.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP))
                    lstFields.Add(New CLS_FieldValues("Monto", .Monto))
                    lstFields.Add(New CLS_FieldValues("NumOperacion", .NumOperacion))
                    lstFields.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd))
                    lstFields.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt))
                    lstFields.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante))
                    lstFields.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen))
                    lstFields.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario))
                    lstFields.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago))
                    lstFields.Add(New CLS_FieldValues("CertPago", .CertPago))
                    lstFields.Add(New CLS_FieldValues("CadPago", .CadPago))
                    lstFields.Add(New CLS_FieldValues("SelloPago", .SelloPago))
                    lstFields.Add(New CLS_FieldValues("TotalPropina", .TotalPropina))
                    lstFields.Add(New CLS_FieldValues("GranTotalPago", .GranTotalPago))
                End With
                ' Returns Pago.Id when UpdateinBook reports more than zero affected, otherwise 0,
                ' the same convention as Update.
                Return IIf(Functions.UpdateinBook(m_BookName2, lstFields, Nothing, Pago.Id, ConnectionString) > 0, Pago.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts one related document into book m_BookName3, linked to its operation through
        ''' OperacionId, and returns InsertinBook's result. No update counterpart for this book
        ''' exists in this class part.
        ''' </summary>
        Public Function Insert3(Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                With Doc
                    lstFields.Add(New CLS_FieldValues("IdDocumento", .IdDocumento))
                    lstFields.Add(New CLS_FieldValues("Serie", .Serie))
                    lstFields.Add(New CLS_FieldValues("Folio", .Folio))
                    lstFields.Add(New CLS_FieldValues("MonedaDR", .MonedaDR))
                    lstFields.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR))
                    lstFields.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR))
                    lstFields.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad))
                    lstFields.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt))
                    lstFields.Add(New CLS_FieldValues("ImpPagado", .ImpPagado))
                    lstFields.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto))
                    lstFields.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.Integer))
                    lstFields.Add(New CLS_FieldValues("PropinaAnt", .PropinaAnt))
                    lstFields.Add(New CLS_FieldValues("PropinaPagada", .PropinaPagada))
                    lstFields.Add(New CLS_FieldValues("PropinaInsoluto", .PropinaInsoluto))
                    lstFields.Add(New CLS_FieldValues("GranTotal", .GranTotal))
                    lstFields.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR))
                End With
                Return Functions.InsertinBook(m_BookName3, lstFields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
