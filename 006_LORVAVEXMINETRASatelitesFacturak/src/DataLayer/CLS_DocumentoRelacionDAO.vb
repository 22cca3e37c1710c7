' Stores and reads relation records that link a comprobante (book id plus id) to an operation
' (book id plus id), with folio, receptor, amounts, currency, UUID, relation type and amount, in
' the book named by m_BookNamePrefix. Inserts and updates hand a list of typed field values to the
' inherited InsertinBook and UpdateinBook, while reads and deletes look up the physical header
' table through CLS_MAESTRA and run formatted SQL through SqlHelper. Every list reader turns rows
' into objects through GetDocumentoRelacion. Insert also writes the folio back onto the operation
' header, and SetEstatusRelacion recomputes each related comprobante's EstatusRelacion. Each
' method passes on the instance's ConnectionString, so it must be set before any call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Globalization

Namespace DataLayer
Public Class CLS_DocumentoRelacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name used in two ways: GetHeaderTableName resolves it to the physical table for the SQL
    ''' in this class, and it is passed directly to InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_DocumentoRelacion"

    ''' <summary>
    ''' Shared access to the same book name, so callers can name the book without creating a DAO
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
    ''' O'Brien becomes O''Brien. Nothing is passed through unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the 18 column values for the new row. IsGenerated is not among them, unlike Update,
    ''' so the new row gets whatever the book gives that column. Returns the result of InsertinBook.
    ''' </summary>
    Public Function Insert(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
        Try
            Dim FieldList As New List(Of CLS_FieldValues)

            With TipoInfo
                ' Numeric and date values are turned into text with CStr and tagged with a
                ' FieldType, which tells the book layer how to write each value.
                FieldList.Add(New CLS_FieldValues("ComprobanteBookId", CStr(TipoInfo.ComprobanteBookId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("ComprobanteId", CStr(TipoInfo.ComprobanteId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("InvoiceDate", CStr(TipoInfo.InvoiceDate), FieldType.DateField))
                FieldList.Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("SubTotal", CStr(TipoInfo.SubTotal), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("IVA", CStr(TipoInfo.IVA), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("Total", CStr(TipoInfo.Total), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("UUID", TipoInfo.UUID, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("FechaTimbrado", CStr(TipoInfo.FechaTimbrado), FieldType.DateField))
                FieldList.Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("Paridad", CStr(TipoInfo.Paridad), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("OperationBookId", CStr(TipoInfo.OperationBookId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("OperationId", CStr(TipoInfo.OperationId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("Monto", CStr(TipoInfo.Monto), FieldType.NumericField))
            End With

            ' The write-back to the operation header has its own Try. Any error in it is dropped,
            ' so the relation row is still inserted.
            Try
                ' Only rows that point to an operation (OperationId above zero) copy their folio
                ' to that operation's header table. The table is found from OperationBookId.
                If TipoInfo.OperationId > 0 Then
                    Dim OperationHeaderTableName As String = ""
                    Dim MaestraDao As New CLS_MAESTRA With {
                        .ConnectionString = Me.ConnectionString
                    }
                    OperationHeaderTableName = MaestraDao.GetHeaderTableName(Convert.ToInt32(TipoInfo.OperationBookId))
                    Dim NumeroFactura As Decimal
                    ' The folio number must parse as a decimal under invariant culture with
                    ' NumberStyles.Number. "1,234.50" parses to 1234.50 and is written as 1234.50.
                    ' A value such as "A12" fails to parse, so the header is left unchanged.
                    If Decimal.TryParse(TipoInfo.FolioNumber, NumberStyles.Number, CultureInfo.InvariantCulture, NumeroFactura) Then
                        ' Sets seriefactura to the escaped series, and numerofactura to the parsed
                        ' number as an unquoted invariant literal, on the header row whose num_doc
                        ' equals OperationId.
                        PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Update {0} set seriefactura = '{1}', numerofactura = {2} where num_doc = {3}", OperationHeaderTableName, SqlText(TipoInfo.FolioSeries), NumeroFactura.ToString(CultureInfo.InvariantCulture), TipoInfo.OperationId), ConnectionString)
                    End If
                End If
            Catch ex As Exception
            End Try

            'Obtenemos el folio del documento recien insertado
            Insert = InsertinBook(m_BookNamePrefix, FieldList, Nothing, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends the same columns as Insert plus IsGenerated, and targets the existing row through
    ''' TipoInfo.Id. Returns the result of UpdateinBook.
    ''' </summary>
    Public Function Update(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
        Try

            Dim FieldList As New List(Of CLS_FieldValues)
            With TipoInfo
                FieldList.Add(New CLS_FieldValues("ComprobanteBookId", CStr(TipoInfo.ComprobanteBookId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("ComprobanteId", CStr(TipoInfo.ComprobanteId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("InvoiceDate", CStr(TipoInfo.InvoiceDate), FieldType.DateField))
                FieldList.Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("SubTotal", CStr(TipoInfo.SubTotal), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("IVA", CStr(TipoInfo.IVA), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("Total", CStr(TipoInfo.Total), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("UUID", TipoInfo.UUID, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("FechaTimbrado", CStr(TipoInfo.FechaTimbrado), FieldType.DateField))
                FieldList.Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("Paridad", CStr(TipoInfo.Paridad), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("OperationBookId", CStr(TipoInfo.OperationBookId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("OperationId", CStr(TipoInfo.OperationId), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, FieldType.TextField))
                FieldList.Add(New CLS_FieldValues("Monto", CStr(TipoInfo.Monto), FieldType.NumericField))
                FieldList.Add(New CLS_FieldValues("IsGenerated", CStr(TipoInfo.IsGenerated), FieldType.NumericField))
            End With

            Update = UpdateinBook(m_BookNamePrefix, FieldList, Nothing, TipoInfo.Id, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes one relation row by its num_doc. Returns what ExecuteNonQuery reports for the
    ''' statement.
    ''' </summary>
    Public Function Delete(ByVal Folio As Integer) As Integer
        Try
            Dim sqlDeleteComando As String = "Delete from {0} where (num_doc = {1})"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format(sqlDeleteComando, HeaderTableName, Folio.ToString), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes every relation row tied to the given operation book and operation id. Callers can
    ''' use it to clear an operation's relations in one call.
    ''' </summary>
    Public Function Delete(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As Integer
        Try
            Dim sqlDeleteComando As String = "Delete from {0} where (OperationBookId = {1} and OperationId = {2})"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format(sqlDeleteComando, HeaderTableName, OperationBookId.ToString, OperationId.ToString), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw DataTable of every relation row with num_doc above zero, with no other
    ''' filter.
    ''' </summary>
    Public Function GetDocumentosRelacionTable() As DataTable
        Try
            Dim sqlSelectComando As String = "select * from {0} where (num_doc>0)"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(sqlSelectComando, HeaderTableName), ConnectionString)


        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copies one row into a new info object, column by column. A DBNull column is skipped, so that
    ''' property keeps the default of CLS_DocumentoRelacionInfo. The row must contain every column
    ''' named here, IsGenerated included.
    ''' </summary>
    Public Function GetDocumentoRelacion(Row As DataRow) As CLS_DocumentoRelacionInfo
        Dim Documento As CLS_DocumentoRelacionInfo = Nothing
        Try
            Documento = New CLS_DocumentoRelacionInfo

            With Documento
                If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                If Not IsDBNull(Row("ComprobanteBookId")) Then .ComprobanteBookId = Row("ComprobanteBookId")
                If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = Row("ComprobanteId")
                If Not IsDBNull(Row("FolioSeries")) Then .FolioSeries = Row("FolioSeries")
                If Not IsDBNull(Row("FolioNumber")) Then .FolioNumber = Row("FolioNumber")
                If Not IsDBNull(Row("InvoiceDate")) Then .InvoiceDate = Row("InvoiceDate")
                If Not IsDBNull(Row("ReceptorRFC")) Then .ReceptorRFC = Row("ReceptorRFC")
                If Not IsDBNull(Row("ReceptorName")) Then .ReceptorName = Row("ReceptorName")
                If Not IsDBNull(Row("SubTotal")) Then .SubTotal = Row("SubTotal")
                If Not IsDBNull(Row("IVA")) Then .IVA = Row("IVA")
                If Not IsDBNull(Row("Total")) Then .Total = Row("Total")
                If Not IsDBNull(Row("UUID")) Then .UUID = Row("UUID")
                If Not IsDBNull(Row("FechaTimbrado")) Then .FechaTimbrado = Row("FechaTimbrado")
                If Not IsDBNull(Row("Moneda")) Then .Moneda = Row("Moneda")
                If Not IsDBNull(Row("Paridad")) Then .Paridad = Row("Paridad")
                If Not IsDBNull(Row("OperationBookId")) Then .OperationBookId = Row("OperationBookId")
                If Not IsDBNull(Row("OperationId")) Then .OperationId = Row("OperationId")
                If Not IsDBNull(Row("TipoRelacion")) Then .TipoRelacion = Row("TipoRelacion")
                If Not IsDBNull(Row("Monto")) Then .Monto = Row("Monto")
                If Not IsDBNull(Row("IsGenerated")) Then .IsGenerated = Row("IsGenerated")

            End With
            Return Documento
        Catch ex As Exception
            ' Any failure, such as a missing column or a failed conversion, is written to the
            ' console and rethrown as a new exception whose message starts with the method name.
            Dim StrError As String = String.Format("CLS_DocumentoRelacionDAO.GetDocumentoRelacion: {0}", ex.Message)
            Console.WriteLine(StrError)
            Throw New Exception(StrError)
        End Try
    End Function

    ''' <summary>
    ''' Maps every row from the unfiltered table read. A Nothing table or an empty table gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Function GetDocumentosRelacion() As List(Of CLS_DocumentoRelacionInfo)
        Try

            Dim Documentos As New List(Of CLS_DocumentoRelacionInfo)
            Dim dtDocumentos As DataTable

            dtDocumentos = GetDocumentosRelacionTable()
            If (IsNothing(dtDocumentos)) = False Then
                If dtDocumentos.Rows.Count > 0 Then
                    For Each Row As DataRow In dtDocumentos.Rows
                        Dim Cuenta As CLS_DocumentoRelacionInfo = GetDocumentoRelacion(Row)
                        Documentos.Add(Cuenta)
                    Next
                End If
            End If

            Return Documentos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Despite the name, this overload returns mapped objects, not a DataTable: every relation row
    ''' of one operation. SetEstatusRelacion uses it to find the documents to process.
    ''' </summary>
    Public Function GetDocumentosRelacionTable(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
        Dim DocumentoTable As New List(Of CLS_DocumentoRelacionInfo)
        Try
            Dim sqlSelectComando As String = "select * from {0} where (num_doc>0) and OperationBookId = {1} and OperationId = {2}"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            Dim dtTicketTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(sqlSelectComando, HeaderTableName, OperationBookId.ToString, OperationId.ToString), ConnectionString)

            For Each Row As DataRow In dtTicketTable.Rows
                DocumentoTable.Add(GetDocumentoRelacion(Row))
            Next

            Return DocumentoTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches FolioSeries and FolioNumber as quoted, escaped text. Filtro is appended after the
    ''' last condition exactly as given, so it must begin with a connector such as "and".
    ''' </summary>
    Public Function GetDocumentosRelacionTableBySerieAndFolio(ByVal Serie As String, ByVal Folio As String, Optional ByVal Filtro As String = "") As List(Of CLS_DocumentoRelacionInfo)
        Dim DocumentoTable As New List(Of CLS_DocumentoRelacionInfo)
        Try
            Dim sqlSelectComando As String = "select * from {0} where (num_doc>0) and FolioSeries = '{1}' and FolioNumber = '{2}' {3}"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            ' Serie and Folio are called with ToString, so a Nothing argument raises an exception
            ' here, which is rethrown.
            Dim dtTicketTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(sqlSelectComando, HeaderTableName, SqlText(Serie.ToString), SqlText(Folio.ToString), Filtro), ConnectionString)

            For Each Row As DataRow In dtTicketTable.Rows
                DocumentoTable.Add(GetDocumentoRelacion(Row))
            Next

            Return DocumentoTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the relation rows for one comprobante as a DataTable. SetEstatusRelacion passes "and
    ''' IsGenerated = 1" as Filtro, so only generated rows are counted.
    ''' </summary>
    Public Function GetDocumentosRelacionTableAnticipos(ByVal ComprobanteBookId As Integer, ByVal ComprobanteId As Integer, Optional ByVal Filtro As String = "") As DataTable
        Try
            Dim sqlSelectComando As String = "select * from {0} where ComprobanteBookId = {1} and ComprobanteId = {2} and num_doc>0 {3}"
            Dim HeaderTableName As String = String.Empty
            Dim MaestraDao As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            HeaderTableName = MaestraDao.GetHeaderTableName(m_BookNamePrefix)

            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(sqlSelectComando, HeaderTableName, ComprobanteBookId, ComprobanteId, Filtro), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs once for each relation row of the comprobante's operation. It marks that row generated,
    ''' then sets EstatusRelacion on the referenced comprobante to 1 when the comprobante's Total
    ''' equals the sum of Monto over its generated relation rows, and to 0 otherwise.
    ''' </summary>
    Public Sub SetEstatusRelacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Estatus As Boolean)
        Try
            Dim MaestraDao As New CLS_MAESTRA With {
                        .ConnectionString = Me.ConnectionString
                    }
            Dim Monto As Decimal
            Dim sFiltro = "and IsGenerated = 1"

            Dim DocumentosRelacion As List(Of CLS_DocumentoRelacionInfo) = GetDocumentosRelacionTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
            For Each Documento As CLS_DocumentoRelacionInfo In DocumentosRelacion
                ' This must happen before the sum below, so that the current document's own Monto
                ' is counted among the IsGenerated = 1 rows.
                UpdateIsGenerated(Documento)
                ' The sum restarts for each document, because each one can reference a different
                ' comprobante.
                Monto = 0
                Dim dtAnticipos As DataTable = GetDocumentosRelacionTableAnticipos(CInt(Documento.ComprobanteBookId), CInt(Documento.ComprobanteId), sFiltro)
                For Each item As DataRow In dtAnticipos.Rows
                    ' Example: Total 1000 with generated amounts 600 and 400 gives 1000, so the
                    ' status is 1. If only the 600 row is generated, the sum is 600 and the status
                    ' is 0.
                    Monto += CDec(item("Monto"))
                Next
                ' The comprobante's header table is found from its own book id, not from the
                ' relation book.
                Dim HeaderTableName = MaestraDao.GetHeaderTableName(CInt(Documento.ComprobanteBookId))
                ' The comparison is exact decimal equality between the document's Total and the
                ' summed Monto. The update targets the header row whose num_doc equals
                ' ComprobanteId.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Update {0} set {1} = {2} where num_doc = {3}",
                                                                        HeaderTableName,
                                                                        "EstatusRelacion",
                                                                        If(CDec(Documento.Total) = Monto, 1, 0),
                                                                        Documento.ComprobanteId.ToString()), ConnectionString, 99)

            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Sets IsGenerated to 1 on the relation row whose NUM_DOC equals Documento.Id. Only Id is read
    ''' from the object.
    ''' </summary>
    Public Sub UpdateIsGenerated(ByVal Documento As CLS_DocumentoRelacionInfo)
        Try
            Dim MaestraDao As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = MaestraDao.GetHeaderTableName(m_BookNamePrefix)
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Update {0} set IsGenerated = 1 where NUM_DOC = {1};", HeaderTableName, Documento.Id), ConnectionString, 99)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
End Namespace
