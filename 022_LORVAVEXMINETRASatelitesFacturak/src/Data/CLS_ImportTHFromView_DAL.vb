' Reads invoice rows from a named view, either over Oracle or over SQL Server, filtered by an RFC
' and a whole-day date range, and maps each returned row into a CLS_ImportTHFromView_Info. The
' constructor seeds ConnectionString from the global system configuration, and callers may replace
' it before querying. TestConnection ignores that setting and builds its own Oracle connection
' from separate parts, only to report whether it opens. Every method writes failures to the
' console and rethrows a new Exception whose message starts with a method label, so the original
' exception type and stack trace are not carried along.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.DataAccess
Imports Oracle.ManagedDataAccess.Client

Namespace Data
    Public Class CLS_ImportTHFromView_DAL
        Public Const BookName As String = "ImportTHRowFromView_"
        Public HeaderTableName As String = ""
        Private m_ConnectionString As String
        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The global value is copied only when it has text; otherwise ConnectionString stays
        ''' Nothing and must be set by the caller before either query method runs.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub


        ''' <summary>
        ''' Vista and FechaBusquedaField are spliced into the SQL text as they are, so they must be
        ''' valid Oracle identifiers. Only RFC travels as a bind value. Returns Nothing, not an
        ''' empty table, when no row matches.
        ''' </summary>
        Public Function GetEntityObjectsByFechas(ByVal Vista As String, ByVal FechaBusquedaField As String, RFC As String, ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable

            Dim dtResults As New DataTable
            Dim dtStartTime As Date = Now

            Dim vFilter As String = String.Empty
            Dim vFechaInicial As String
            Dim vFechaFinal As String
            ' The time of day is dropped, so both bounds are whole days.
            vFechaInicial = FechaInicial.ToString("yyyy/MM/dd")
            vFechaFinal = FechaFinal.ToString("yyyy/MM/dd")

            Dim Connection As New OracleConnection()
            ' The filter keys 'Cliente' rows on RFC_EMISOR and 'Proveedor' rows on RFC_RECEPTOR,
            ' both against the same :RFC bind. The RFC argument at index 2 is never placed in the
            ' text. Dates are re-parsed with CDate and formatted again to match the 'yyyy/mm/dd'
            ' mask given to TO_DATE. The upper bound is "< end day + 1", so for days D1 to D2 rows
            ' from D1 00:00 up to, but not including, the midnight after D2 qualify, and the whole
            ' final day is kept.
            Try

                'Crear filtro default de acuerdo a RFC
                vFilter = String.Format(" WHERE ((ORIGEN='Cliente' AND {0}=:RFC) OR (ORIGEN='Proveedor' AND {1}=:RFC)) AND {3} >= TO_DATE ('{4}', 'yyyy/mm/dd') AND {3} < TO_DATE ('{5}', 'yyyy/mm/dd') + 1", "RFC_EMISOR", "RFC_RECEPTOR", RFC, FechaBusquedaField, Format(CDate(vFechaInicial), "yyyy/MM/dd"), Format(CDate(vFechaFinal), "yyyy/MM/dd"))

                Connection.ConnectionString = m_ConnectionString
                Dim sql As String = String.Format("SELECT * FROM {0} {1}", Vista, vFilter)

                Connection.Open()

                Dim cmd As New OracleCommand()
                cmd.Connection = Connection
                ' The timeout is in seconds, so a slow view may run for up to three minutes before
                ' failing.
                cmd.CommandTimeout = 180
                cmd.CommandType = CommandType.Text
                cmd.CommandText = String.Format("SELECT * FROM {0} {1}", Vista, vFilter)
                ' Binding by name lets the one "RFC" parameter fill both :RFC placeholders.
                ' Oracle's default positional binding would need one parameter per occurrence.
                cmd.BindByName = True
                ' A Nothing RFC is sent as an empty string, which matches no non-empty RFC column.
                cmd.Parameters.Add(New OracleParameter("RFC", If(RFC, String.Empty)))

                If Not String.IsNullOrWhiteSpace(cmd.CommandText) Then
                    Dim da As New OracleDataAdapter(cmd)
                    ' Fill leaves an already open connection open, so the explicit Close below is
                    ' needed.
                    da.Fill(dtResults)
                End If

                Connection.Close()
            Catch ex As System.Exception
                Dim lError As String = String.Format("CLS_ImportTHFromView_DAL.GetEntityObjectsByFechas: {0}", ex.Message)
                Console.WriteLine(lError)
                Throw New Exception(lError)
            Finally
                ' Covers the exception path, where the Close in the Try block was skipped.
                If Connection.State = ConnectionState.Open Then Connection.Close()
            End Try
            ' Zero rows yields Nothing, so callers must test for Nothing before reading Rows.
            If dtResults IsNot Nothing AndAlso dtResults.Rows.Count > 0 Then Return dtResults
            Return Nothing
        End Function

        ''' <summary>
        ''' The SQL Server form matches the RFC against either column with no ORIGEN test. It uses
        ''' the ConnectionString property and lets SqlDataAdapter open and close its own connection
        ''' during Fill.
        ''' </summary>
        Public Function GetEntityObjectsByFechasSQLSERVER(ByVal Vista As String, ByVal FechaBusquedaField As String, RFC As String, ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable

            Dim dtResults As New DataTable
            Dim dtStartTime As Date = Now

            Dim vFilter As String = String.Empty
            Dim vFechaInicial As String
            Dim vFechaFinal As String
            vFechaInicial = FechaInicial.ToString("yyyy/MM/dd")
            vFechaFinal = FechaFinal.ToString("yyyy/MM/dd")

            Try

                'Crear filtro default de acuerdo a RFC
                vFilter = String.Format(" WHERE ({0}=@RFC OR {1}=@RFC) AND {3} >= '{4}' AND {3} < DATEADD(day, 1, '{5}')", "RFC_EMISOR", "RFC_RECEPTOR", RFC, FechaBusquedaField, vFechaInicial, vFechaFinal)

                Dim sql As String = String.Format("SELECT * FROM {0} {1}", Vista, vFilter)

                Dim lResults As New DataTable
                Using da As New SqlDataAdapter(sql, ConnectionString)
                    ' SQL Server named parameters may appear more than once, so one @RFC value
                    ' serves both comparisons.
                    da.SelectCommand.Parameters.AddWithValue("@RFC", If(RFC, String.Empty))
                    da.Fill(lResults)
                End Using

                ' Same contract as the Oracle method: Nothing when empty.
                If lResults.Rows.Count > 0 Then Return lResults
                Return Nothing
            Catch ex As System.Exception
                Dim lError As String = String.Format("GetEntityObjectsByFechasSQLSERVER.GetEntityObjectsByFechas: {0}", ex.Message)
                Console.WriteLine(lError)
                Throw New Exception(lError)
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Any Nothing argument makes Trim throw before the Try, so that error reaches the caller
        ''' unwrapped. An empty argument throws the plain validation message.
        ''' </summary>
        Function TestConnection(PROTOCOL As String, HOST As String, PORT As String, SERVICE_NAME As String, User As String, Password As String) As Boolean
            Dim Connection As New OracleConnection()


            If PROTOCOL.Trim() = String.Empty OrElse HOST.Trim() = String.Empty OrElse PORT.Trim() = String.Empty OrElse SERVICE_NAME.Trim() = String.Empty OrElse User.Trim() = String.Empty Then Throw New Exception("Es necesarios que todos los parámetros de conexión estén completos.")

            If Password.Trim() = String.Empty Then Throw New Exception("Es necesarios que todos los parámetros de conexión estén completos.")

            Try
                Dim lResult As Boolean = False
                Try
                    ' The TNS descriptor is assembled inline from the arguments, and the password
                    ' becomes part of the connection string.
                    Connection.ConnectionString = String.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id = {4}; Password = {5}; Connection Timeout=60; ",
                                                            PROTOCOL, HOST, PORT, SERVICE_NAME, User, Password)

                    Connection.Open()

                    ' The method returns True after a successful open. Every failure surfaces as
                    ' an exception, never as False.
                    If Connection.State = ConnectionState.Open AndAlso Not lResult Then lResult = True

                    Connection.Close()
                Catch ex As Exception
                    ' A failure is wrapped twice, here and in the outer Catch, so the message
                    ' reads "CLS_ImportTHFromView_DAL.TestConnection: La conexión no pude
                    ' realizarse: …".
                    Throw New Exception("La conexión no pude realizarse: " & ex.Message)
                End Try


                Return lResult

            Catch ex As System.Exception
                Dim lError As String = String.Format("CLS_ImportTHFromView_DAL.TestConnection: {0}", ex.Message)
                Console.WriteLine(lError)
                Throw New Exception(lError)
            Finally
                If Connection.State = ConnectionState.Open Then Connection.Close()
            End Try

        End Function

        ''' <summary>
        ''' Obtiene un objeto entidad
        ''' </summary>
        ''' <param name="Row">Datarow a partir del dto.</param>
        ''' <returns>Objeto Entidad</returns>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ImportTHFromView_Info

            ' Each column is read by name, so a row from a view that lacks any listed column
            ' throws and is wrapped. DBNull leaves the property at its default. Num_Doc feeds Id.
            ' A Nothing row returns an empty entity rather than Nothing. A value that cannot
            ' convert to its property's type also throws.
            Try
                Dim lResult As New CLS_ImportTHFromView_Info
                If Row IsNot Nothing Then
                    With lResult

                        If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
                        If Not IsDBNull(Row("VERSION")) Then .VERSION = Row("VERSION")
                        If Not IsDBNull(Row("TIPO_COMPROBANTE")) Then .TIPO_COMPROBANTE = Row("TIPO_COMPROBANTE")
                        If Not IsDBNull(Row("FACTURA")) Then .FACTURA = Row("FACTURA")
                        If Not IsDBNull(Row("SERIE")) Then .SERIE = Row("SERIE")
                        If Not IsDBNull(Row("UUID")) Then .UUID = Row("UUID")
                        If Not IsDBNull(Row("ORIGEN")) Then .ORIGEN = Row("ORIGEN")
                        If Not IsDBNull(Row("FECHA_TIMBRADO")) Then .FECHA_TIMBRADO = Row("FECHA_TIMBRADO")
                        If Not IsDBNull(Row("NOMBRE_EMISOR")) Then .NOMBRE_EMISOR = Row("NOMBRE_EMISOR")
                        If Not IsDBNull(Row("NOMBRE_RECEPTOR")) Then .NOMBRE_RECEPTOR = Row("NOMBRE_RECEPTOR")
                        If Not IsDBNull(Row("RFC_EMISOR")) Then .RFC_EMISOR = Row("RFC_EMISOR")
                        If Not IsDBNull(Row("RFC_RECEPTOR")) Then .RFC_RECEPTOR = Row("RFC_RECEPTOR")
                        If Not IsDBNull(Row("FECHA_FACTURACION")) Then .FECHA_FACTURACION = Row("FECHA_FACTURACION")
                        If Not IsDBNull(Row("FORMA_PAGO")) Then .FORMA_PAGO = Row("FORMA_PAGO")
                        If Not IsDBNull(Row("METODO_PAGO")) Then .METODO_PAGO = Row("METODO_PAGO")
                        If Not IsDBNull(Row("MONEDA")) Then .MONEDA = Row("MONEDA")
                        If Not IsDBNull(Row("TIPO_CAMBIO")) Then .TIPO_CAMBIO = Row("TIPO_CAMBIO")
                        If Not IsDBNull(Row("SUBTOTAL")) Then .SUBTOTAL = Row("SUBTOTAL")
                        If Not IsDBNull(Row("IVA")) Then .IVA = Row("IVA")
                        If Not IsDBNull(Row("TOTAL")) Then .TOTAL = Row("TOTAL")
                        If Not IsDBNull(Row("CANCELADO")) Then .CANCELADO = Row("CANCELADO")
                        If Not IsDBNull(Row("CLAVE_NOMINA")) Then .CLAVE_NOMINA = Row("CLAVE_NOMINA")
                        If Not IsDBNull(Row("TIPO_NOMINA")) Then .TIPO_NOMINA = Row("TIPO_NOMINA")
                        If Not IsDBNull(Row("PERIODICIDAD_PAGO")) Then .PERIODICIDAD_PAGO = Row("PERIODICIDAD_PAGO")
                        If Not IsDBNull(Row("PERIODICIDAD_NOMINA")) Then .PERIODICIDAD_NOMINA = Row("PERIODICIDAD_NOMINA")
                        If Not IsDBNull(Row("USO_CFDI")) Then .USO_CFDI = Row("USO_CFDI")
                        If Not IsDBNull(Row("XML_CADENA")) Then .XML_CADENA = Row("XML_CADENA")
                        If Not IsDBNull(Row("XML_VALUE")) Then .XML_VALUE = Row("XML_VALUE")
                        If Not IsDBNull(Row("APLICADO")) Then .APLICADO = Row("APLICADO")

                    End With
                End If
                Return lResult
            Catch ex As System.Exception
                Dim lError As String = String.Format("CLS_ImportTHFromView_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(lError)
                Throw New Exception(lError)
            End Try
        End Function

    End Class
End Namespace
