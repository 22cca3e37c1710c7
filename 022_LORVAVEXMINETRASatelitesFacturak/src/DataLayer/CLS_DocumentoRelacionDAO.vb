' Stores and queries "DocumentoRelacion" records, each linking a comprobante (book id plus id) to
' an operation (book id plus id) and carrying folio, receptor, amounts, UUID, currency and a
' Monto. Insert and Update turn a CLS_DocumentoRelacionInfo into a CLS_FieldValues list and hand
' it to Functions.InsertinBook or UpdateinBook under the book name m_BookNamePrefix. The deletes
' and queries each create a CLS_MAESTRA to resolve the physical table name, then run string-built
' SQL through SqlHelper. Every list-returning read maps its rows through GetDocumentoRelacion.
' SetEstatusRelacion chains UpdateIsGenerated, the operation query and the comprobante query to
' recompute a flag on the comprobante's own header table; all calls use the inherited
' ConnectionString.
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Globalization

Imports LORVAVEX.MINETRA.CONSOLOG.Utileria
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BussinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    ''' <summary>
    ''' Gets ConnectionString from CLS_BaseDataObject, and every method below passes that value both
    ''' to its CLS_MAESTRA and to SqlHelper.
    ''' </summary>
    Public Class CLS_DocumentoRelacionDAO
        Inherits CLS_BaseDataObject

#Region "Campos"
        ''' <summary>
        ''' Book name used in two ways: as the book key for InsertinBook and UpdateinBook, and as
        ''' the lookup key for GetHeaderTableName when raw SQL needs the physical table.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "eFact_DocumentoRelacion"
        ''' <summary>
        ''' Exposes the same string as m_BookNamePrefix, so callers can use it without an instance.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

#End Region

#Region "Metodos Públicos"

        Public Sub New()
            MyBase.New()
        End Sub
#Region "Forma Estándar"

        ''' <summary>
        ''' Builds the field list for a new record and also stamps the invoice folio onto the linked
        ''' operation's header row. IsGenerated is not part of this list, unlike in Update. Returns
        ''' whatever InsertinBook returns.
        ''' </summary>
        Public Function Insert(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
            Try
                Dim m_FieldValues As New List(Of CLS_FieldValues)

                m_FieldValues.Add(New CLS_FieldValues("ComprobanteBookId", TipoInfo.ComprobanteBookId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("ComprobanteId", TipoInfo.ComprobanteId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("InvoiceDate", TipoInfo.InvoiceDate, ModEnums.FieldType.DateTime))
                m_FieldValues.Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("SubTotal", TipoInfo.SubTotal, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("IVA", TipoInfo.IVA, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("Total", TipoInfo.Total, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("UUID", TipoInfo.UUID, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("FechaTimbrado", TipoInfo.FechaTimbrado, ModEnums.FieldType.DateTime))
                m_FieldValues.Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("Paridad", TipoInfo.Paridad, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("OperationBookId", TipoInfo.OperationBookId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("OperationId", TipoInfo.OperationId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("Monto", TipoInfo.Monto, ModEnums.FieldType.Numeric))


                ' The folio stamp runs only when the record points at an operation (OperationId >
                ' 0) and FolioNumber parses as a number under the invariant culture. For example,
                ' "00123" becomes numerofactura = 123, while "A-12" fails the parse and skips the
                ' stamp. Any exception in this block is swallowed, so a failed header update never
                ' stops the insert below.
                Try
                    Dim NumeroFactura As Decimal
                    If TipoInfo.OperationId > 0 AndAlso Decimal.TryParse(TipoInfo.FolioNumber, NumberStyles.Float, CultureInfo.InvariantCulture, NumeroFactura) Then
                        Dim TableName As String = ""
                        With New CLS_MAESTRA
                            .ConnectionString = ConnectionString
                            Dim SqlReg As String = ""
                            ' The header table is looked up by the operation's numeric book id,
                            ' not by this class's book name, so the UPDATE goes to the operation's
                            ' table. The row is matched by num_doc = OperationId.
                            TableName = .GetHeaderTableName(Convert.ToInt32(TipoInfo.OperationBookId))
                            ' FolioSeries has its single quotes doubled before it is placed in the
                            ' literal. numerofactura is written from the parsed decimal in
                            ' invariant form, so a comma decimal separator never reaches the SQL.
                            SqlReg = $"Update {TableName} set seriefactura = '{Replace(TipoInfo.FolioSeries, "'", "''")}', numerofactura = {NumeroFactura.ToString(CultureInfo.InvariantCulture)} where num_doc = {TipoInfo.OperationId}"
                            SqlHelper.ExecuteNonQuery(SqlReg, ConnectionString)
                        End With
                    End If
                Catch ex As Exception

                End Try
                ' Runs after the header stamp, whatever happened there.
                Return Functions.InsertinBook(m_BookNamePrefix, m_FieldValues, Nothing,
                                               ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Uses the same field list as Insert plus IsGenerated, and targets the existing row by
        ''' TipoInfo.Id, which GetDocumentoRelacion fills from NUM_DOC. Unlike Insert, this method
        ''' does not touch the operation's header table.
        ''' </summary>
        Public Function Update(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
            Try
                Dim m_FieldValues As New List(Of CLS_FieldValues)

                m_FieldValues.Add(New CLS_FieldValues("ComprobanteBookId", TipoInfo.ComprobanteBookId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("ComprobanteId", TipoInfo.ComprobanteId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("InvoiceDate", TipoInfo.InvoiceDate, ModEnums.FieldType.DateTime))
                m_FieldValues.Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("SubTotal", TipoInfo.SubTotal, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("IVA", TipoInfo.IVA, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("Total", TipoInfo.Total, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("UUID", TipoInfo.UUID, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("FechaTimbrado", TipoInfo.FechaTimbrado, ModEnums.FieldType.DateTime))
                m_FieldValues.Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("Paridad", TipoInfo.Paridad, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("OperationBookId", TipoInfo.OperationBookId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("OperationId", TipoInfo.OperationId, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, ModEnums.FieldType.Text))
                m_FieldValues.Add(New CLS_FieldValues("Monto", TipoInfo.Monto, ModEnums.FieldType.Numeric))
                m_FieldValues.Add(New CLS_FieldValues("IsGenerated", TipoInfo.IsGenerated, ModEnums.FieldType.Numeric))

                Return Functions.UpdateinBook(m_BookNamePrefix, m_FieldValues, Nothing, TipoInfo.Id,
                                               ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Removes the single relation row whose num_doc equals Folio and returns the result of
        ''' SqlHelper.ExecuteNonQuery. The argument is an Integer formatted into the SQL, so it
        ''' needs no quoting.
        ''' </summary>
        Public Function Delete(Folio As Integer) As Integer
            Try
                Dim SQL As String
                Dim TableName As String

                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    TableName = .GetHeaderTableName(m_BookNamePrefix)

                    SQL = String.Format("Delete from {0} where (num_doc = {1})",
                                        TableName, Folio.ToString)

                    Return SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
                End With
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function

        ''' <summary>
        ''' Removes every relation row belonging to one operation, matching OperationBookId and
        ''' OperationId together, and returns the result of SqlHelper.ExecuteNonQuery.
        ''' </summary>
        Public Function Delete(OperationBookId As Integer, OperationId As Integer) As Integer
            Try
                Dim SQL As String
                Dim TableName As String

                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    TableName = .GetHeaderTableName(m_BookNamePrefix)

                    SQL = String.Format("Delete from {0} where (OperationBookId = {1} and OperationId = {2})",
                                        TableName, OperationBookId.ToString, OperationId.ToString)

                    Return SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
                End With
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns the raw rows of the relation table. The num_doc&gt;0 condition, which every read
        ''' in this class repeats, leaves out rows whose num_doc is zero or negative.
        ''' </summary>
        Public Function GetDocumentosRelacionTable() As DataTable
            Try
                Dim TableName As String
                Dim SQL As String

                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    TableName = .GetHeaderTableName(m_BookNamePrefix)

                    SQL = String.Format("select * from {0} where (num_doc>0)",
                                        TableName)
                    Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                End With
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Copies one DataRow into a new info object column by column. A NULL column leaves the
        ''' matching property at its default. Every listed column must exist in the row. Any
        ''' missing-column or cast error is written to the console and rethrown as a new Exception
        ''' whose message starts with the method name.
        ''' </summary>
        Public Function GetDocumentoRelacion(Row As DataRow) As CLS_DocumentoRelacionInfo
            Dim resultmtc As CLS_DocumentoRelacionInfo = Nothing
            Try
                Dim TipoInfo As New CLS_DocumentoRelacionInfo
                With TipoInfo
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = CType(Row("NUM_DOC"), Integer)
                    If Not IsDBNull(Row("ComprobanteBookId")) Then .ComprobanteBookId = CType(Row("ComprobanteBookId"), Double)
                    If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = CType(Row("ComprobanteId"), Double)
                    If Not IsDBNull(Row("FolioSeries")) Then .FolioSeries = CType(Row("FolioSeries"), String)
                    If Not IsDBNull(Row("FolioNumber")) Then .FolioNumber = CType(Row("FolioNumber"), String)
                    If Not IsDBNull(Row("InvoiceDate")) Then .InvoiceDate = CType(Row("InvoiceDate"), Date)
                    If Not IsDBNull(Row("ReceptorRFC")) Then .ReceptorRFC = CType(Row("ReceptorRFC"), String)
                    If Not IsDBNull(Row("ReceptorName")) Then .ReceptorName = CType(Row("ReceptorName"), String)
                    If Not IsDBNull(Row("SubTotal")) Then .SubTotal = CType(Row("SubTotal"), Double)
                    If Not IsDBNull(Row("IVA")) Then .IVA = CType(Row("IVA"), Double)
                    If Not IsDBNull(Row("Total")) Then .Total = CType(Row("Total"), Double)
                    If Not IsDBNull(Row("UUID")) Then .UUID = CType(Row("UUID"), String)
                    If Not IsDBNull(Row("FechaTimbrado")) Then .FechaTimbrado = CType(Row("FechaTimbrado"), Date)
                    If Not IsDBNull(Row("Moneda")) Then .Moneda = CType(Row("Moneda"), String)
                    If Not IsDBNull(Row("Paridad")) Then .Paridad = CType(Row("Paridad"), Double)
                    If Not IsDBNull(Row("OperationBookId")) Then .OperationBookId = CType(Row("OperationBookId"), Double)
                    If Not IsDBNull(Row("OperationId")) Then .OperationId = CType(Row("OperationId"), Double)
                    If Not IsDBNull(Row("TipoRelacion")) Then .TipoRelacion = CType(Row("TipoRelacion"), String)
                    If Not IsDBNull(Row("Monto")) Then .Monto = CType(Row("Monto"), Double)
                    If Not IsDBNull(Row("IsGenerated")) Then .IsGenerated = CType(Row("IsGenerated"), Double)
                End With
                resultmtc = TipoInfo
            Catch ex As Exception
                Dim m_Error = String.Format("CLS_DocumentoRelacionDAO.GetDocumentoRelacion: {0}", ex.Message)
                Console.WriteLine(m_Error)
                Throw New Exception(m_Error)
            End Try
            Return resultmtc
        End Function

        ''' <summary>
        ''' Maps every row of GetDocumentosRelacionTable through GetDocumentoRelacion. When the
        ''' table is Nothing or empty, the result is an empty list rather than Nothing.
        ''' </summary>
        Public Function GetDocumentosRelacion() As List(Of CLS_DocumentoRelacionInfo)
            Try
                Dim TipoList As List(Of CLS_DocumentoRelacionInfo) = New List(Of CLS_DocumentoRelacionInfo)
                Dim preTable As DataTable = GetDocumentosRelacionTable()
                If Not preTable Is Nothing AndAlso preTable.Rows.Count > 0 Then
                    For Each Row As DataRow In preTable.Rows
                        Dim TipoInfo = GetDocumentoRelacion(Row)

                        TipoList.Add(TipoInfo)
                    Next
                End If
                Return TipoList
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Despite its name, this overload returns mapped objects rather than a DataTable. It keeps
        ''' only the rows of one operation, and SetEstatusRelacion uses it to find the relations to
        ''' process.
        ''' </summary>
        Public Function GetDocumentosRelacionTable(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
            Dim MasterList As New List(Of CLS_DocumentoRelacionInfo)
            Try
                Dim TableName As String
                Dim SQL As String
                Dim Table As DataTable

                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    TableName = .GetHeaderTableName(m_BookNamePrefix)

                    SQL = String.Format("select * from {0} where (num_doc>0) and OperationBookId = {1} and OperationId = {2}",
                                        TableName, OperationBookId.ToString, OperationId.ToString)
                    Table = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                    ' If GetDocumentoRelacion throws for any row, the whole call fails and no
                    ' partial list is returned.
                    For Each row As DataRow In Table.Rows
                        MasterList.Add(GetDocumentoRelacion(row))
                    Next

                End With

                Return MasterList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds relations by exact series and folio text, both quote-escaped. Filtro is appended
        ''' verbatim after the folio condition, so it must start with its own connective, for
        ''' example "and IsGenerated = 1"; an empty Filtro adds nothing.
        ''' </summary>
        Public Function GetDocumentosRelacionTableBySerieAndFolio(Serie As String, Folio As String, Optional Filtro As String = "") As List(Of CLS_DocumentoRelacionInfo)
            Dim MasterList As New List(Of CLS_DocumentoRelacionInfo)
            Try
                Dim TableName As String
                Dim SQL As String
                Dim Table As DataTable

                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    TableName = .GetHeaderTableName(m_BookNamePrefix)

                    SQL = String.Format("select * from {0} where (num_doc>0) and FolioSeries = '{1}' and FolioNumber = '{2}' {3}",
                                        TableName, Replace(Serie.ToString, "'", "''"), Replace(Folio.ToString, "'", "''"), Filtro)
                    Table = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                    For Each row As DataRow In Table.Rows
                        MasterList.Add(GetDocumentoRelacion(row))
                    Next

                End With

                Return MasterList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the relation rows of one comprobante as a DataTable rather than mapped objects.
        ''' Filtro follows the same verbatim "and ..." convention as in the folio search, and
        ''' SetEstatusRelacion passes its IsGenerated filter here.
        ''' </summary>
        Public Function GetDocumentosRelacionTableAnticipos(ComprobanteBookId As Integer, ComprobanteId As Integer, Optional Filtro As String = "") As DataTable
            Try
                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString

                    Dim TableName = .GetHeaderTableName(m_BookNamePrefix)

                    Dim SQL = String.Format("select * from {0} where ComprobanteBookId = {1} and ComprobanteId = {2} and num_doc>0 {3}",
                                        TableName, ComprobanteBookId, ComprobanteId, Filtro)
                    Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                End With
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Only ComprobanteInfo.OperationBookId and OperationId are read; they select the
        ''' operation's relations. Each relation is first marked generated. Then the generated
        ''' Montos of its comprobante are summed, and the comprobante header's EstatusRelacion is
        ''' set to 1 when that sum equals the relation's Total, or 0 otherwise.
        ''' </summary>
        Public Sub SetEstatusRelacion(ComprobanteInfo As CLS_ComprobanteInfo, Estatus As Boolean)
            Try
                Dim TableName As String
                Dim SQL As String

                Dim Monto As Decimal
                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString
                    ' Starts with "and" because GetDocumentosRelacionTableAnticipos appends it
                    ' after its own WHERE conditions.
                    Dim Filtro As String = "and IsGenerated = 1"
                    Dim DocList = GetDocumentosRelacionTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                    For Each Doc In DocList
                        ' Must come before the sum below, so that the current relation already
                        ' counts as generated and its Monto is included in the total.
                        UpdateIsGenerated(Doc)

                        ' Reset for each relation, so each comprobante's sum starts from zero.
                        Monto = 0
                        Dim Documentos = GetDocumentosRelacionTableAnticipos(Doc.ComprobanteBookId, Doc.ComprobanteId, Filtro)
                        For Each Relacion As DataRow In Documentos.Rows
                            ' Sums Monto over every generated relation of the same comprobante,
                            ' including relations from other operations. A NULL Monto in any
                            ' matched row makes CDec throw, which ends the whole loop.
                            Monto += CDec(Relacion.Item("Monto"))
                        Next

                        ' The comprobante's header table comes from its own book id, so the flag
                        ' is written outside the relation table.
                        TableName = .GetHeaderTableName(Convert.ToInt32(Doc.ComprobanteBookId))

                        ' Both sides are compared as Decimal after converting Total from Double.
                        ' For example, a Total of 1000 against generated Montos 400 and 600 gives
                        ' 1, while against 400 alone it gives 0.
                        SQL = String.Format("Update {0} set {1} = {2} where num_doc = {3}", TableName, "EstatusRelacion", If(CDec(Doc.Total) = Monto, 1, 0), Doc.ComprobanteId.ToString)
                        SqlHelper.ExecuteNonQuery(SQL, ConnectionString, 99)
                    Next
                End With
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Sets IsGenerated = 1 on the relation row whose NUM_DOC equals Documento.Id. Repeating
        ''' the call leaves the row unchanged, and an Id that matches no row updates nothing.
        ''' </summary>
        Public Sub UpdateIsGenerated(Documento As CLS_DocumentoRelacionInfo)
            Try
                With New CLS_MAESTRA
                    .ConnectionString = ConnectionString
                    Dim TableName = .GetHeaderTableName(m_BookNamePrefix)
                    Dim SQL = $"Update {TableName} set IsGenerated = 1 where NUM_DOC = {Documento.Id};"
                    SqlHelper.ExecuteNonQuery(SQL, ConnectionString, 99)
                End With
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

#End Region

#End Region


    End Class
End Namespace
