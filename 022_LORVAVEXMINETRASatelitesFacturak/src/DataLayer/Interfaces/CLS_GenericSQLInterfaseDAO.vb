' Reads pending invoice and payment instructions from an interface database and cross-checks them
' against book, serie and product tables in a second database. The parameterless constructor gets
' the interface connection string from stored connection info. The string constructor takes it as
' given. Both then call FillEncabezadoSchema and FillDetalleSchema. Shared methods run embedded
' SQL scripts against a connection the caller supplies. Instance queries use ConnectionString for
' interface tables and FacturakConnectionString, or an optional ConnString override, for book
' tables. Most methods write errors to the console and rethrow them with the method name as
' prefix.
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Reflection
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Clase de acceso a datos SQL para la manipulación de información
    ''' </summary> 
    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Constantes"
        ''' <summary>
        ''' The parameterless constructor passes this key pair to
        ''' CLS_DatabaseConnection.GetEntityObject to find the stored connection info.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"
#End Region

#Region "Variables"
        ''' <summary>
        ''' Starts empty, so when no stored connection info is found, instance queries run with an
        ''' empty connection string.
        ''' </summary>
        Protected _ConnectionString As String = ""
        Protected m_EncabezadoSchema As DataTable
        Protected m_DetalleSchema As DataTable
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Any exception is swallowed, so the object is still built with whatever was set before
        ''' the failure. InterfaseCartaPorteBal is not created on this path, unlike in the string
        ''' constructor.
        ''' </summary>
        Public Sub New()
            Try
                Dim dbcon As CLS_DatabaseConnection = New CLS_DatabaseConnection()
                Dim info As CLS_DatabaseConnectionInfo = dbcon.GetEntityObject(ProgramName, SectionName)
                If info IsNot Nothing Then
                    Me.ConnectionString = dbcon.GetConnectionString(info)
                    ' Verification comes before the schema loads, so a connection that fails here
                    ' skips both Fill calls through the empty Catch.
                    SqlHelper.VerifyDatabaseConnection(Me.ConnectionString)
                    FillEncabezadoSchema()
                    FillDetalleSchema()
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' The string is not verified here, and exceptions from the schema loads reach the caller.
        ''' </summary>
        Public Sub New(ConnString As String)
            Me.ConnectionString = ConnString
            FillEncabezadoSchema()
            FillDetalleSchema()
            InterfaseCartaPorteBal = New CLS_InterfaseCartaPorte_BAL()
        End Sub
#End Region

#Region "Propiedades"
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing in this class assigns it, so callers must set it, or pass ConnString, before
        ''' GetInvoiceProcessedFAC2PAG or GetCveProdPagoDET touch book tables.
        ''' </summary>
        Public Property FacturakConnectionString As String
        Public Property EncabezadoSchema() As DataTable
            Get
                Return m_EncabezadoSchema
            End Get
            Set(ByVal value As DataTable)
                m_EncabezadoSchema = value
            End Set
        End Property
        Public Property DetalleSchema() As DataTable
            Get
                Return m_DetalleSchema
            End Get
            Set(ByVal value As DataTable)
                m_DetalleSchema = value
            End Set
        End Property
#End Region

#Region "Metodos"
        ''' <summary>
        ''' Doubles single quotes so the value can sit inside a '...' SQL literal, for example
        ''' O'Brien becomes O''Brien. Nothing becomes an empty string.
        ''' </summary>
        Private Shared Function SqlLiteral(Value As String) As String
            If Value Is Nothing Then Return ""
            Return Value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Returns True once the embedded script has run. An empty or missing script falls out of
        ''' the If, so the function returns Boolean's default, False. Failures are rethrown with a
        ''' prefixed message.
        ''' </summary>
        Public Shared Function CreateDatabaseTables(ConnString As String) As Boolean
            Try
                Dim ScriptString As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNia.sql")
                If Not String.IsNullOrEmpty(ScriptString) Then
                    SqlHelper.ExecuteNonQuery(ScriptString, ConnString)
                    Return True
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Follows the same pattern with its own script. When the script text is empty, it also
        ''' shows an information MessageBox before returning False, so it expects to run where a UI
        ''' can be shown.
        ''' </summary>
        Public Shared Function VerifyDatabaseTables33(ConnString As String) As Boolean
            Try
                Dim ScriptString As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNiaVerificar33.sql")
                If Not String.IsNullOrEmpty(ScriptString) Then
                    SqlHelper.ExecuteNonQuery(ScriptString, ConnString)
                    Return True
                Else
                    MessageBox.Show("No se pudo completar el proceso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Does the same as VerifyDatabaseTables33 but runs the 40 script.
        ''' </summary>
        Public Shared Function VerifyDatabaseTables40(ConnString As String) As Boolean
            Try
                Dim ScriptString As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNiaVerificar40.sql")
                If Not String.IsNullOrEmpty(ScriptString) Then
                    SqlHelper.ExecuteNonQuery(ScriptString, ConnString)
                    Return True
                Else
                    MessageBox.Show("No se pudo completar el proceso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' isnull maps NULL to 0, so headers whose FacturakProcesado is NULL or 0 count as
        ''' unprocessed. The format arguments are fixed column names, not user input.
        ''' </summary>
        Public Function GetInvoicesToProcess() As DataTable
            Try
                Dim qry As New StringBuilder
                qry.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
                qry.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
                qry.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
                qry.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString)
                Return dt
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Trae instruciones a procesar de pagos
        ''' </summary>
        Public Function GetInvoicesToProcessPago() As DataTable
            Try
                Dim qry As New StringBuilder
                ' Uses the same unprocessed filter as GetInvoicesToProcess, but on PagoEncabezado.
                ' The select list mixes formatted and literal column names.
                qry.AppendLine(String.Format("select {0}, {1}, ", "NUM_DOC", "CuentaPago"))
                qry.AppendLine(String.Format("{0}, RazonSocial, ", "RFC"))
                qry.AppendLine(String.Format("{0}, ", "EmisorRFC"))
                qry.AppendLine(String.Format("{0}, {1}, ", "NumOperacion", "FechaPago"))
                qry.AppendLine(String.Format("{0}, Estatus,MotivoCancelacion, EsEditable, FacturakFileNameTXT, NoDeControl ", "ReceptorEmail"))
                qry.AppendLine(String.Format("from PagoEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString)
                Return dt
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcessPago: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Walks the PagoDetalle rows of header Id. Each row is resolved through its serie to a
        ''' book header table, then to the generated document, then to its linked payment document.
        ''' Rows whose serie, book table or document is not found are skipped and leave Result
        ''' unchanged. The first row whose payment document is missing ends the loop with False. The
        ''' result is True only if at least one row reached the final lookup and every such row
        ''' found its payment. No detail rows gives False.
        ''' </summary>
        Public Function GetInvoiceProcessedFAC2PAG(Id As String, Optional ConnString As String = "") As Boolean
            Try
                Dim Result As Boolean = False
                Dim qry As New StringBuilder

                Dim MaestraBal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' Uses the override when it is not blank, otherwise FacturakConnectionString. The
                ' same choice repeats for every book query below.
                MaestraBal.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)

                qry.AppendLine(String.Format("Select * From PagoDetalle Where IdEncabezado = '{0}';", SqlLiteral(Id)))
                Dim dtDet As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString)

                If dtDet IsNot Nothing AndAlso dtDet.Rows.Count > 0 Then
                    For Each rowdet As DataRow In dtDet.Rows
                        Dim Serie As String = IIf(Not IsDBNull(rowdet.Item("Serie")), rowdet.Item("Serie").ToString().Trim(), "")
                        Dim FolioNumber As String = ""
                        Dim NoControl As String = ""
                        ' Folio takes precedence; NoDeControl is read only when Folio is null or
                        ' blank. At most one of the two local values is filled, and both can end
                        ' up empty.
                        If Not IsDBNull(rowdet.Item("Folio")) AndAlso Not String.IsNullOrWhiteSpace(rowdet.Item("Folio")) Then
                            FolioNumber = rowdet.Item("Folio").ToString().Trim()
                        Else
                            NoControl = If(Not IsDBNull(rowdet.Item("NoDeControl")), rowdet.Item("NoDeControl").ToString().Trim(), "")
                        End If

                        ' A new CLS_SerieBAL is created and queried for every detail row.
                        Dim SerieBAL As New CLS_SerieBAL
                        SerieBAL.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                        Dim SerieInfoObj As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(Serie)

                        If SerieInfoObj IsNot Nothing Then
                            Dim BookTableName As String = MaestraBal.GetHeaderTableName(SerieInfoObj.BookId)
                            If Not String.IsNullOrEmpty(BookTableName) Then
                                qry.Clear()
                                ' The column and value are chosen together. Folio "125" filters
                                ' FolioNumber = '125', while a blank folio with NoControl "A-7"
                                ' filters NoControl = 'A-7'. Only generated documents with a
                                ' positive Num_Doc match.
                                qry.AppendLine(String.Format("Select * From {0} Where {2} = '{1}' And IsGenerated = 1 And Num_Doc > 0;", BookTableName, SqlLiteral(IIf(Not String.IsNullOrWhiteSpace(FolioNumber), FolioNumber, NoControl)), IIf(Not String.IsNullOrWhiteSpace(FolioNumber), "FolioNumber", "NoControl")))
                                Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))

                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                    Dim ComprobanteBookID As Integer
                                    Dim ComprobanteID As Integer
                                    qry.Clear()

                                    ' Only the first matching row is used. Both values are
                                    ' converted implicitly to Integer, so DBNull here raises an
                                    ' exception, which is rethrown.
                                    ComprobanteBookID = dt.Rows(0)("ComprobanteBookID")
                                    ComprobanteID = dt.Rows(0)("ComprobanteID")

                                    ' ComprobanteBookID names the book of the linked payment
                                    ' document. Its header table is searched for NUM_DOC =
                                    ' ComprobanteID.
                                    Dim PagoHTName As String = MaestraBal.GetHeaderTableName(ComprobanteBookID)
                                    If Not String.IsNullOrEmpty(PagoHTName) Then
                                        qry.AppendLine(String.Format("Select * From {0} Where NUM_DOC = {1};", PagoHTName, ComprobanteID))
                                        Dim dtPAG As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                                        Result = IIf(dtPAG IsNot Nothing AndAlso dtPAG.Rows.Count > 0, True, False)
                                        ' Stops checking further rows once a linked payment
                                        ' document is missing, so the False is what the function
                                        ' returns.
                                        If Not Result Then
                                            Exit For
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Next
                End If

                Return Result
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoiceProcessedFAC2PAG: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Reads FolioNumber from table dbENC followed by BookId, using the first matching row. An
        ''' empty NoControl returns "" without querying. Every error is swallowed, including the one
        ''' Rows(0) raises when nothing matches, so callers get "".
        ''' </summary>
        Public Function GetFoliobyNoControl(BookId As String, NoControl As String, ConnString As String) As String
            Dim Folio As String = ""
            Try
                If Not String.IsNullOrEmpty(NoControl) Then
                    Dim qry As String = String.Format("Select FolioNumber From dbENC{0} WHERE NoControl = '{1}' And Num_Doc > 0;", BookId, SqlLiteral(NoControl))
                    ' Falls back to Me.ConnectionString here, whereas the other book queries fall
                    ' back to FacturakConnectionString.
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, Me.ConnectionString))
                    Folio = dt.Rows(0)("FolioNumber").ToString().Trim()
                End If
            Catch
            End Try
            Return Folio
        End Function

        ''' <summary>
        ''' Returns Observaciones from the first detail row of the header, or "" when there are
        ''' none. IdEncabezado is an Integer, so it goes into the query unquoted.
        ''' </summary>
        Public Function GetObservacionesFromPagoDetalle(IdEncabezado As Integer) As String
            Try
                Dim qry As String = String.Format("select Observaciones from PagoDetalle where idencabezado = {0}", IdEncabezado)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry, Me.ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt.Rows(0)("Observaciones").ToString()
                Else
                    Return ""
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetObservacionesFromPagoDetalle: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Joins the detail table dbDET followed by the serie's BookId to the product table,
        ''' matching ClaveProducto to Clave, for detail rows whose Num_Doc equals FolioFact. Returns
        ''' Nothing when the serie is unknown.
        ''' </summary>
        Public Function GetCveProdPagoDET(FolioFact As String, SerieFact As String, Optional ConnString As String = "") As DataTable
            Try
                Dim MaestraBal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                MaestraBal.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                ' Looks up the product catalog's header table by the fixed key "eProduct" instead
                ' of a numeric book id.
                Dim ProductTableName As String = MaestraBal.GetHeaderTableName("eProduct")
                Dim SerieBAL As New CLS_SerieBAL
                SerieBAL.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
                Dim SerieInfoObj As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(SerieFact)
                Dim dt As DataTable = Nothing
                If SerieInfoObj IsNot Nothing Then
                    Dim qry As String = String.Format("Select P.NUM_DOC, PDET.ClaveProducto From dbDET{0} PDET inner join {2} P ON PDET.ClaveProducto = P.Clave where PDET.Num_Doc  = '{1}';", SerieInfoObj.BookId, SqlLiteral(FolioFact), ProductTableName)
                    dt = SqlHelper.ExecuteDatatable(qry.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, Me.FacturakConnectionString))
                End If
                Return dt
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetCveProdPagoDET: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


#End Region

#Region "MultiEmpresa"
        ''' <summary>
        ''' Trae intrucciones a procesar dinámicamente
        ''' </summary>
        Public Function GetInvoicesToProcessMultiEmpresa() As DataTable
            ' Uses the same unprocessed filter and base columns as GetInvoicesToProcess, plus four
            ' more. The leading commas continue the select list across lines.
            Try
                Dim qry As New StringBuilder
                qry.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
                qry.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
                qry.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
                qry.AppendLine(String.Format(",{0} ", "RFC"))
                qry.AppendLine(String.Format(",{0} ", "FacturakFileNameTXT"))
                qry.AppendLine(String.Format(",{0} ", "NoFacturaFolio"))
                qry.AppendLine(String.Format(",{0} ", "TipoDocumento"))
                qry.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(qry.ToString(), Me.ConnectionString)
                Return dt
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region

#Region "Car Portes"
        ''' <summary>
        ''' Only the string constructor assigns this field, so it stays Nothing after the
        ''' parameterless constructor.
        ''' </summary>
        Public InterfaseCartaPorteBal As CLS_InterfaseCartaPorte_BAL
#End Region

    End Class

End Namespace
