' Reads pending invoice and payment records from an interface SQL database and checks them against
' book tables in a second database. The interface database is reached through ConnectionString,
' which each constructor sets before the header and detail schemas are filled. The second database
' is reached through FacturakConnectionString, or through a connection string passed to a method.
' Shared methods run embedded SQL scripts that create or verify tables. Every method except the
' constructors writes any exception's message, prefixed with a method name, to the console and
' rethrows it as a new Exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Imports LORVAVEX.PROCNASA.DataAccess

Imports System.Text
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Constantes"

    ''' <summary>
    ''' Program and section keys passed to CLS_DatabaseConnection.GetEntityObject to look up the
    ''' interface database connection info.
    ''' </summary>
    Public Const ProgramName As String = "WelvoNia"
    Public Const SectionName As String = "ProcessFacturas"

#End Region

#Region "Variables privadas"

    Protected _ConnectionString As String = ""

    ''' <summary>
    ''' Fallback connection for the series, book-table and product lookups below when their
    ''' ConnString argument is blank.
    ''' </summary>
    Private _FacturakConnectionString As String

#End Region

    ''' <summary>
    ''' Created only by the constructor that takes a connection string; after the parameterless
    ''' constructor it stays Nothing.
    ''' </summary>
    Public InterfaseCartaPorteBal As CLS_InterfaseCartaPorte_BAL

    Public Sub New()

        ' Any exception in this block is swallowed. The object can then be left without schemas,
        ' and possibly with ConnectionString still "".
        Try

            'Recuperamos la conexion a la base de datos

            Dim DatabaseConnection As New CLS_DatabaseConnection

            'Recuperamos la informacion de la conexion
            Dim ConnInfo As CLS_DatabaseConnectionInfo = DatabaseConnection.GetEntityObject(ProgramName, SectionName)

            ' When no connection info is found, nothing else runs and ConnectionString keeps its
            ' initial "".
            If ConnInfo IsNot Nothing Then
                'Llenamos la cadena de conexion
                ConnectionString = DatabaseConnection.GetConnectionString(ConnInfo)

                ' The connection is checked before the schemas are filled. If the check throws,
                ' control jumps to the empty catch and neither schema is loaded.
                SqlHelper.VerifyDatabaseConnection(ConnectionString)

                'Recuperamos el esquema de las tablas Encabezado y Detalle

                FillEncabezadoSchema()
                FillDetalleSchema()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Skips the configuration lookup and the connection check and uses the string as given. Unlike
    ''' the other constructor, it lets schema-loading errors propagate and creates
    ''' InterfaseCartaPorteBal.
    ''' </summary>
    Public Sub New(ConnString As String)
        ConnectionString = ConnString
        FillEncabezadoSchema()
        FillDetalleSchema()
        InterfaseCartaPorteBal = New CLS_InterfaseCartaPorte_BAL


    End Sub

#Region "Propiedades"

    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property

    Public Property FacturakConnectionString As String
        Get
            Return _FacturakConnectionString
        End Get
        Set(value As String)
            _FacturakConnectionString = value
        End Set
    End Property

    Protected m_EncabezadoSchema As DataTable
    Public Property EncabezadoSchema As DataTable
        Get
            Return m_EncabezadoSchema
        End Get
        Set(value As DataTable)
            m_EncabezadoSchema = value
        End Set
    End Property

    Protected m_DetalleSchema As DataTable
    Public Property DetalleSchema As DataTable
        Get
            Return m_DetalleSchema
        End Get
        Set(value As DataTable)
            m_DetalleSchema = value
        End Set
    End Property

#End Region

#Region "Metodos Shared"

    ''' <summary>
    ''' Runs the whole embedded script in one ExecuteNonQuery call. Returns True only when the
    ''' script was found and ran; an empty script falls through to the function's default False.
    ''' </summary>
    Public Shared Function CreateDatabaseTables(ConnString As String) As Boolean

        Try

            'Recuperamos el script del sql de las tablas en el proyecto
            Dim Script As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNia.sql")

            If Not String.IsNullOrEmpty(Script) Then

                SqlHelper.ExecuteNonQuery(Script, ConnString)


                Return True

            End If

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    ''' <summary>
    ''' Same flow as CreateDatabaseTables with a different embedded script. An empty script also
    ''' shows an information message box before returning False.
    ''' </summary>
    Public Shared Function VerifyDatabaseTables33(ConnString As String) As Boolean

        Try

            'Recuperamos el script del sql de las tablas en el proyecto
            Dim Script As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNiaVerificar33.sql")

            If Not String.IsNullOrEmpty(Script) Then

                SqlHelper.ExecuteNonQuery(Script, ConnString)


                Return True
            Else
                MessageBox.Show("No se pudo completar el proceso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

#End Region
    ''' <summary>
    ''' Same flow as VerifyDatabaseTables33, using the WelvoNiaVerificar40.sql script.
    ''' </summary>
    Public Shared Function VerifyDatabaseTables40(ConnString As String) As Boolean

        Try

            'Recuperamos el script del sql de las tablas en el proyecto
            Dim Script As String = CLS_ReflectionDAO.LoadEmbeddedScript("WelvoNiaVerificar40.sql")

            If Not String.IsNullOrEmpty(Script) Then

                SqlHelper.ExecuteNonQuery(Script, ConnString)


                Return True
            Else
                MessageBox.Show("No se pudo completar el proceso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.CreateDatabaseTables: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
#Region "Overridable Methods"

    ''' <summary>
    ''' Selects headers still pending. isnull turns a NULL flag into 0, so rows with
    ''' FacturakProcesado NULL or 0 are returned and any other value is skipped.
    ''' </summary>
    Public Function GetInvoicesToProcess() As DataTable
        Try

            Dim Consulta As New StringBuilder

            Consulta.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
            Consulta.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
            Consulta.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
            Consulta.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))

            Return SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString)

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    Public Function GetInvoicesToProcessPago() As DataTable
        Try

            Dim Consulta As New StringBuilder

            ' Same pending filter on PagoEncabezado. The appended pieces join into one column
            ' list, so every piece except the last before "from" must end with a comma.
            Consulta.AppendLine(String.Format("select {0}, {1}, ", "NUM_DOC", "CuentaPago"))
            Consulta.AppendLine(String.Format("{0}, RazonSocial, ", "RFC"))
            Consulta.AppendLine(String.Format("{0}, ", "EmisorRFC"))
            Consulta.AppendLine(String.Format("{0}, {1}, ", "NumOperacion", "FechaPago"))
            Consulta.AppendLine(String.Format("{0}, Estatus,MotivoCancelacion, FolioSustitucion, EsEditable, FacturakFileNameTXT, NoDeControl ", "ReceptorEmail"))
            Consulta.AppendLine(String.Format("from PagoEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))
            Return SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString)

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcessPago: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    ''' <summary>
    ''' Checks that the payment detail rows of header Id lead, through their series' book, to a
    ''' generated document whose referenced comprobante exists in its own book table.
    ''' </summary>
    Public Function GetInvoiceProcessedFAC2PAG(Id As String, Optional ConnString As String = "") As Boolean
        Try
            Dim Consulta As New StringBuilder
            Dim flagCpagoEncontrada As Boolean = False
            Dim eBookDAL As New CLS_MAESTRA With {
                .ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
            }

            ' A non-numeric Id throws here and is rethrown wrapped. The details come from the
            ' interface database (ConnectionString), but the later lookups use ConnString or
            ' FacturakConnectionString.
            Consulta.AppendLine(String.Format("Select * From PagoDetalle Where IdEncabezado = {0};", Long.Parse(Id)))

            Dim dtPago As DataTable = SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString)

            If (dtPago Is Nothing OrElse dtPago.Rows.Count <= 0) Then
                Return (False)
            End If

            ' flagCpagoEncontrada is set only when a row reaches the final lookup. A row whose
            ' series, table or generated document is not found leaves the previous row's result in
            ' place.
            For Each r As DataRow In dtPago.Rows

                Dim pagoSerie As String = IIf(Not IsDBNull(r("Serie")), r("Serie").ToString.Trim, "")
                Dim pagoFolio As String = ""
                Dim pagoNoControl As String = ""
                'Seccion problematica solo por te preguntar si aqui encuentra una serie
                If Not IsDBNull(r("Folio")) AndAlso Not String.IsNullOrWhiteSpace(r("Folio")) Then
                    pagoFolio = r("Folio").ToString.Trim
                Else
                    pagoNoControl = If(Not IsDBNull(r("NoDeControl")), r("NoDeControl").ToString.Trim, "")
                End If


                Dim SerieBal As New CLS_SerieBAL
                ' Without ConnString the series object keeps its own default connection rather
                ' than FacturakConnectionString.
                If Not String.IsNullOrWhiteSpace(ConnString) Then
                    SerieBal.ConnectionString = ConnString
                End If

                Dim serieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(pagoSerie)

                If (serieInfo IsNot Nothing) Then

                    Dim HeaderTableName As String = eBookDAL.GetHeaderTableName(serieInfo.BookId)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then

                        Consulta.Clear()

                        ' Builds the filter column and value from whichever identifier was found.
                        ' For example, Folio "A'12" gives "FolioNumber = 'A''12'". With no folio,
                        ' the filter is NoControl = pagoNoControl, which may be ''.
                        Consulta.AppendLine(String.Format("Select * From {0} Where {2} = '{1}' And IsGenerated = 1 And Num_Doc > 0;", HeaderTableName, IIf(Not String.IsNullOrWhiteSpace(pagoFolio), pagoFolio.Replace("'", "''"), pagoNoControl.Replace("'", "''")), IIf(Not String.IsNullOrWhiteSpace(pagoFolio), "FolioNumber", "NoControl")))

                        Dim dtCPago As DataTable = SqlHelper.ExecuteDatatable(Consulta.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))

                        If (dtCPago IsNot Nothing AndAlso dtCPago.Rows.Count > 0) Then
                            Consulta.Clear()
                            ' Only the first matching generated document is used, and its
                            ' ComprobanteBookID and ComprobanteID point to the referenced invoice.
                            Dim ComprobanteBookID As Integer = CInt(dtCPago.Rows(0)("ComprobanteBookID"))
                            Dim ComprobanteID As Integer = CInt(dtCPago.Rows(0)("ComprobanteID"))
                            Dim tableNameFact As String = eBookDAL.GetHeaderTableName(ComprobanteBookID)
                            If (Not String.IsNullOrEmpty(tableNameFact)) Then
                                Consulta.AppendLine(String.Format("Select * From {0} Where NUM_DOC = {1};", tableNameFact, ComprobanteID))

                                Dim dtFact As DataTable = SqlHelper.ExecuteDatatable(Consulta.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                                flagCpagoEncontrada = IIf(dtFact IsNot Nothing AndAlso dtFact.Rows.Count > 0, True, False)
                                ' The first row whose referenced invoice is missing ends the loop
                                ' with False.
                                If (flagCpagoEncontrada = False) Then
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Worked example: details [found, missing, found] return False at the second row.
            ' Details [found, unknown series] return True. If no row reaches the final lookup, the
            ' result is False.
            Return flagCpagoEncontrada

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoiceProcessedFAC2PAG: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    ''' <summary>
    ''' Returns the folio for a control number in book dbENC{BookId}, or "" when NoControl is empty.
    ''' Also returns "" when no row matches. Other failures, including a non-numeric BookId or a
    ''' connection error, are rethrown with only their message.
    ''' </summary>
    Public Function GetFoliobyNoControl(BookId As String, NoControl As String, ConnString As String) As String
        Dim FolioReturn As String = ""
        Try
            If (Not String.IsNullOrEmpty(NoControl)) Then
                ' BookId "7" selects table dbENC7. Long.Parse keeps the table suffix numeric, and
                ' single quotes in NoControl are doubled.
                Dim Query As String = String.Format("Select FolioNumber From dbENC{0} WHERE NoControl = '{1}' And Num_Doc > 0;", Long.Parse(BookId), NoControl.Replace("'", "''"))
                ' A blank ConnString falls back to the interface ConnectionString, not to
                ' FacturakConnectionString as the other book lookups do.
                Dim dtFolio As DataTable = SqlHelper.ExecuteDatatable(Query.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                If dtFolio IsNot Nothing AndAlso dtFolio.Rows.Count > 0 Then
                    FolioReturn = dtFolio.Rows(0)("FolioNumber").ToString.Trim
                End If
            End If
        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetFoliobyNoControl: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try
        Return (FolioReturn)
    End Function

    Public Function GetObservacionesFromPagoDetalle(IdEncabezado As Integer) As String

        Try

            ' The Integer parameter is interpolated directly, so the filter is always numeric.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable($"select Observaciones from PagoDetalle where idencabezado = {IdEncabezado}", ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first detail row is read, and no order is specified. A DBNull value
                ' converts to "".
                Return dt.Rows(0)("Observaciones").ToString
            Else
                Return ""
            End If

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetObservacionesFromPagoDetalle: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    Public Function GetCveProdPagoDET(FolioFact As String, SerieFact As String, Optional ConnString As String = "") As DataTable
        Try

            Dim eBookBAL As New CLS_MAESTRA With {
                .ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
            }
            ' The product table name is resolved by the "eProduct" key, using the same connection
            ' choice as the series lookup.
            Dim ProductTableName As String = eBookBAL.GetHeaderTableName("eProduct")

            Dim SerieBAL As New CLS_SerieBAL With {
                .ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)
            }
            Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(SerieFact)
            Dim Query_dbArea As DataTable = Nothing
            If (SerieInfo IsNot Nothing) Then
                ' For a series with BookId 3 and folio "15", this joins dbDET3 to the product
                ' table on ClaveProducto = Clave, with Num_Doc = '15'. A Nothing folio becomes ''.
                Dim Query As String = String.Format("Select P.NUM_DOC, PDET.ClaveProducto From dbDET{0} PDET inner join {2} P ON PDET.ClaveProducto = P.Clave where PDET.Num_Doc  = '{1}';", SerieInfo.BookId, If(FolioFact, "").Replace("'", "''"), ProductTableName)
                Query_dbArea = SqlHelper.ExecuteDatatable(Query.ToString, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
            End If

            ' Nothing when the series is unknown; otherwise the query's table, which may have no
            ' rows.
            Return Query_dbArea

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetCveProdPagoDET: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    Public Function GetInvoicesToProcessMultiEmpresa() As DataTable
        Try

            Dim Consulta As New StringBuilder

            ' Same pending filter as GetInvoicesToProcess. The extra columns are appended with
            ' leading commas so they continue the list after Fecha.
            Consulta.AppendLine(String.Format("select {0}, {1}, ", "Id", "NoDeControl"))
            Consulta.AppendLine(String.Format("{0}, {1}, ", "NoDeOrden", "NoDeRemision"))
            Consulta.AppendLine(String.Format("{0}, {1} ", "Serie", "Fecha"))
            Consulta.AppendLine(String.Format(",{0} ", "RFC"))
            Consulta.AppendLine(String.Format(",{0} ", "FacturakFileNameTXT"))
            Consulta.AppendLine(String.Format(",{0} ", "NoFacturaFolio"))
            Consulta.AppendLine(String.Format(",{0} ", "TipoDocumento"))
            Consulta.AppendLine(String.Format("from FacturaEncabezado where isnull({0},0) = 0;", "FacturakProcesado"))

            Return SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString)

        Catch ex As Exception

            Dim msg As String
            msg = String.Format("CLS_GenericSQLInterfaseDAO.GetInvoicesToProcess: {0}", ex.Message)

            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

#End Region

End Class
End Namespace
