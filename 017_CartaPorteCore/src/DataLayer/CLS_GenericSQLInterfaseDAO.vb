' Reads invoice and payment records from a local interface database and checks them against book
' tables reached through a second connection. The object holds two connection strings.
' ConnectionString, set by either constructor, serves the FacturaEncabezado, PagoEncabezado and
' PagoDetalle queries. FacturakConnectionString, or a non-blank ConnString argument that overrides
' it, serves the book header, detail and product tables, whose names are resolved from book ids.
' Shared methods run SQL scripts kept as resources to create or check the interface tables, and
' each query method writes a prefixed error message to the console and rethrows it as a plain
' Exception carrying only that message.
Imports System.Text
Imports System.Windows.Forms
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace DataLayer


    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' ProgramName and SectionName together form the key the default constructor passes to
        ''' GetEntityObject to find its stored connection settings.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"

        Private CP_gGeneralConfig As New CLS_GeneralConfig_Info
        '*** Variables Locales
        Protected _ConnectionString As String = ""
        ''' <summary>
        ''' Neither constructor assigns this, so callers must set it before
        ''' GetInvoiceProcessedFAC2PAG or GetCveProdPagoDET unless they pass a non-blank ConnString,
        ''' which then takes its place for the book queries.
        ''' </summary>
        Public Property FacturakConnectionString As String
        Protected m_EncabezadoSchema As DataTable
        Protected m_DetalleSchema As DataTable

#Region " Constructor"

        Public Sub New()
            Try
                ' Looks up the stored connection entry, builds the connection string from it,
                ' checks that the database answers, and only then loads both schemas. If no entry
                ' is found, ConnectionString stays "" and the schemas stay Nothing.
                Dim oBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                Dim oInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = oBAL.GetEntityObject(ProgramName, SectionName)
                If Not oInfo Is Nothing Then
                    ConnectionString = oBAL.GetConnectionString(oInfo)
                    ' The check runs before the schema loading, so an unreachable database stops
                    ' the schemas from loading. The Catch below discards every exception, leaving
                    ' ConnectionString set but both schemas Nothing.
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(ConnectionString)
                    '*** Obtiene el schema de la tabla y los parametros
                    FillEncabezadoSchema()
                    FillDetalleSchema()
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Sub New(ConnString As String)
            ' Takes the string as given, with no connection check, and unlike the default
            ' constructor lets any exception from the schema loading reach the caller.
            ConnectionString = ConnString
            '*** Obtiene el schema de la tabla y los parametros
            FillEncabezadoSchema()
            FillDetalleSchema()
        End Sub

        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Obtiene o establece el schema del encabezado proveniente de la base de datos.
        ''' </summary>
        Public Property EncabezadoSchema() As DataTable
            Get
                Return m_EncabezadoSchema
            End Get
            Set(value As DataTable)
                m_EncabezadoSchema = value
            End Set
        End Property
        ''' <summary>
        ''' Obtiene o establece el schema del detalle proveniente de la base de datos.
        ''' </summary>
        Public Property DetalleSchema() As DataTable
            Get
                Return m_DetalleSchema
            End Get
            Set(value As DataTable)
                m_DetalleSchema = value
            End Set
        End Property
#End Region

#Region "Shared Methods"

        Public Shared Function CreateDatabaseTables(ConnString As String) As Boolean
            Try
                ' The whole script is stored as a resource and runs as a single ExecuteNonQuery
                ' call. If the resource is empty the function reaches its end without a Return and
                ' yields False.
                Dim sqlStm As String = My.Resources.CP_WelvoNia
                If Not String.IsNullOrEmpty(sqlStm) Then
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlStm, ConnString)
                    Return True
                End If
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        Public Shared Function VerifyDatabaseTables33(ConnString As String) As Boolean
            Try
                ' When this resource is empty, a message box is shown and the function falls
                ' through to return False. This works only where a UI thread can show dialogs.
                Dim sqlStm As String = My.Resources.CP_WelvoNiaVerificar33
                If Not String.IsNullOrEmpty(sqlStm) Then
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlStm, ConnString)
                    Return True
                Else
                    MessageBox.Show("No se pudo completar el proceso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

#End Region

        Public Function GetInvoicesToProcess() As DataTable
            Try
                Dim strSQL As New StringBuilder
                strSQL.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
                strSQL.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
                strSQL.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
                ' isnull maps a NULL flag to 0, so headers never flagged are returned along with
                ' those explicitly set to 0. Anything nonzero is skipped.
                strSQL.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        Public Function GetInvoicesToProcessPago() As DataTable
            Try
                Dim strSQL As New StringBuilder
                strSQL.AppendLine(String.Format("select {0}, {1}, ", "NUM_DOC", "CuentaPago"))
                strSQL.AppendLine(String.Format("{0}, RazonSocial, ", "RFC"))
                strSQL.AppendLine(String.Format("{0}, ", "EmisorRFC"))
                strSQL.AppendLine(String.Format("{0}, {1}, ", "NumOperacion", "FechaPago"))
                strSQL.AppendLine(String.Format("{0}, Estatus,EsEditable, FacturakFileNameTXT, NoDeControl ", "ReceptorEmail"))
                ' Uses the same processed-flag filter as GetInvoicesToProcess, applied here to
                ' payment headers.
                strSQL.AppendLine(String.Format("from PagoEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcessPago: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        ''' <summary>
        ''' Returns True only if each payment detail line that gets as far as the final lookup finds
        ''' its source document. It follows a chain: detail row, series, book header table, the
        ''' generated record matching the folio or control number, then the document named by its
        ''' ComprobanteBookID and ComprobanteID.
        ''' </summary>
        Public Function GetInvoiceProcessedFAC2PAG(Id As String, Optional ConnString As String = "") As Boolean
            Try
                Dim Resp As Boolean = False
                Dim strSQL As New StringBuilder
                Dim oBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' A non-blank ConnString wins over FacturakConnectionString. The detail query
                ' below still uses ConnectionString.
                oBAL.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                Dim oBAL2 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = oBAL

                ' Doubling single quotes keeps an Id such as O'1 inside the string literal. A
                ' Nothing Id becomes "".
                strSQL.AppendLine(String.Format("Select * From PagoDetalle Where IdEncabezado = '{0}';", If(Id, "").Replace("'", "''")))
                Dim dtPD As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)
                If Not dtPD Is Nothing AndAlso dtPD.Rows.Count > 0 Then
                    For Each rPD As DataRow In dtPD.Rows
                        Dim Serie As String = IIf(Not IsDBNull(rPD("Serie")), rPD("Serie").ToString.Trim, "")
                        Dim FolioDoc As String = ""
                        Dim NoControl As String = ""
                        ' Folio is preferred. NoDeControl is read only when Folio is NULL or
                        ' blank, so exactly one of FolioDoc and NoControl can be non-empty.
                        If Not IsDBNull(rPD("Folio")) AndAlso Not String.IsNullOrWhiteSpace(rPD("Folio")) Then
                            FolioDoc = rPD("Folio").ToString.Trim
                        Else
                            NoControl = If(Not IsDBNull(rPD("NoDeControl")), rPD("NoDeControl").ToString.Trim, "")
                        End If

                        Dim oLogic As New CLS_SerieBAL
                        ' Without ConnString, the series lookup keeps whatever connection
                        ' CLS_SerieBAL uses by default rather than FacturakConnectionString.
                        If Not String.IsNullOrWhiteSpace(ConnString) Then oLogic.ConnectionString = ConnString
                        Dim oSerieInfo As CLS_SerieInfo = oLogic.GetSeriesBySerie(Serie)
                        If Not oSerieInfo Is Nothing Then
                            'Obtengo con el Libro al que pertenece el Documento de PAGO la clave unica del mismo
                            Dim sTable As String = oBAL2.GetHeaderTableName(oSerieInfo.BookId)
                            If Not String.IsNullOrEmpty(sTable) Then
                                strSQL.Clear()
                                ' The filter column follows the key. Folio "120" gives FolioNumber
                                ' = '120', while an empty folio with control "C-9" gives NoControl
                                ' = 'C-9'. Only generated rows with Num_Doc above 0 qualify.
                                strSQL.AppendLine(String.Format("Select * From {0} Where {2} = '{1}' And IsGenerated = 1 And Num_Doc > 0;", sTable, IIf(Not String.IsNullOrWhiteSpace(FolioDoc), FolioDoc, NoControl).ToString.Replace("'", "''"), IIf(Not String.IsNullOrWhiteSpace(FolioDoc), "FolioNumber", "NoControl")))
                                Dim dtMaestra As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                                If Not dtMaestra Is Nothing AndAlso dtMaestra.Rows.Count > 0 Then
                                    strSQL.Clear()
                                    ' Only the first matching row is used. Its book id resolves a
                                    ' second header table, and its document id is inserted as a
                                    ' number.
                                    Dim nLibro As Integer = dtMaestra.Rows(0)("ComprobanteBookID")
                                    Dim nDoc As Integer = dtMaestra.Rows(0)("ComprobanteID")
                                    Dim sTablaDoc As String = oBAL2.GetHeaderTableName(nLibro)
                                    If Not String.IsNullOrEmpty(sTablaDoc) Then
                                        strSQL.AppendLine(String.Format("Select * From {0} Where NUM_DOC = {1};", sTablaDoc, nDoc))
                                        Dim dtDoc As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                                        Resp = If(Not dtDoc Is Nothing AndAlso dtDoc.Rows.Count > 0, True, False)
                                        ' The first missing document ends the loop with False.
                                        If Not Resp Then Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Rows whose series or table names do not resolve leave Resp unchanged. For
                ' example, a found row followed by an unresolved one gives True, and no detail
                ' rows at all gives False.
                Return Resp
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoiceProcessedFAC2PAG: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        ''' <summary>
        ''' Returns "" for an empty NoControl and when no row matches. Other failures, such as a
        ''' connection error, are rethrown with only their message.
        ''' </summary>
        Public Function GetFoliobyNoControl(BookId As String, NoControl As String, ConnString As String) As String
            Dim nRes As String = ""
            Try
                If Not String.IsNullOrEmpty(NoControl) Then
                    ' The header table name is built from BookId. For example, BookId "12" queries
                    ' dbENC12. BookId is inserted unescaped, while NoControl has its quotes
                    ' doubled.
                    Dim strSQL As String = String.Format("Select FolioNumber From dbENC{0} WHERE NoControl = '{1}' And Num_Doc > 0;", BookId, NoControl.Replace("'", "''"))
                    ' Falls back to ConnectionString, not FacturakConnectionString, when
                    ' ConnString is blank.
                    Dim dtfact As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                    If Not dtfact Is Nothing AndAlso dtfact.Rows.Count > 0 Then
                        nRes = dtfact.Rows(0).Item("FolioNumber").ToString.Trim
                    End If
                End If
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetFoliobyNoControl: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

            Return nRes

        End Function

        Public Function GetObservacionesFromPagoDetalle(IdEncabezado As Integer) As String
            Try
                ' Only the first detail row's Observaciones is returned, even when the header has
                ' several lines.
                Dim strSQL As String = String.Format("select Observaciones from PagoDetalle where idencabezado = {0}", IdEncabezado)
                Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' A NULL value becomes "" through DBNull.ToString.
                    Return dt.Rows(0)("Observaciones").ToString
                Else
                    Return ""
                End If
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetObservacionesFromPagoDetalle: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        Public Function GetCveProdPagoDET(FolioFact As String, SerieFact As String, Optional ConnString As String = "") As DataTable
            Try
                Dim oBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oBAL.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                Dim oBAL2 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = oBAL

                ' Resolves the product catalogue table from the book named "eProduct". The join
                ' below uses it through its Clave column.
                Dim sTablePROD As String = oBAL2.GetHeaderTableName("eProduct")

                Dim bLogic As New CLS_SerieBAL
                bLogic.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                Dim oInfo As CLS_SerieInfo = bLogic.GetSeriesBySerie(SerieFact)

                Dim dtResp As DataTable = Nothing
                If Not oInfo Is Nothing Then
                    ' The detail table comes from the series' book. For example, a series with
                    ' BookId 7 reads dbDET7 and keeps detail lines whose ClaveProducto exists in
                    ' the product table, returning that product's NUM_DOC with the key.
                    Dim strSQL As String = String.Format("Select P.NUM_DOC, PDET.ClaveProducto From dbDET{0} PDET inner join {2} P ON PDET.ClaveProducto = P.Clave where PDET.Num_Doc  = '{1}';", oInfo.BookId, If(FolioFact, "").Replace("'", "''"), sTablePROD)
                    dtResp = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                End If

                ' Nothing when the series is not found, and otherwise the query result, which may
                ' have no rows.
                Return dtResp
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetCveProdPagoDET: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        Public Function GetInvoicesToProcessMultiEmpresa() As DataTable
            Try
                Dim strSQL As New StringBuilder
                strSQL.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
                strSQL.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
                strSQL.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
                ' Each extra column begins with its own comma, so the list stays valid after the
                ' "Serie, Fecha" line, which has no trailing comma.
                strSQL.AppendLine(String.Format(",{0} ", "RFC"))
                strSQL.AppendLine(String.Format(",{0} ", "FacturakFileNameTXT"))
                strSQL.AppendLine(String.Format(",{0} ", "NoFacturaFolio"))
                strSQL.AppendLine(String.Format(",{0} ", "TipoDocumento"))
                strSQL.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

    End Class

End Namespace
