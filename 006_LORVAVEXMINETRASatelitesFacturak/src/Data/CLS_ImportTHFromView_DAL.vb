' Reads invoice rows from an external view by RFC and date range, either from Oracle or from SQL
' Server, checks that an Oracle server can be reached, and maps one result row into a
' CLS_ImportTHFromView_Info object. Both query methods return Nothing instead of an empty table,
' so callers must test for Nothing before walking the rows they may then pass to GetEntityObject.
' The constructor takes the connection string from Procnasa.GLOBAL.CONFIG, and callers can
' override it through ConnectionString before querying. Every method writes a failure to the
' console and rethrows it as a plain Exception prefixed with its own name, carrying over only the
' original message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Data
Public Class CLS_ImportTHFromView_DAL
    Public Const BookName As String = "ImportTHRowFromView_"
    Public HeaderTableName As String = ""
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property
    ''' <summary>
    ''' If the configured system connection string is blank, ConnectionString stays Nothing and must
    ''' be set before either query method is called.
    ''' </summary>
    Sub New()
        If Not String.IsNullOrWhiteSpace(Procnasa.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    ''' <summary>
    ''' Oracle query: a row matches when it is a 'Cliente' row whose RFC_EMISOR equals RFC, or a
    ''' 'Proveedor' row whose RFC_RECEPTOR equals RFC, and its FechaBusquedaField lies from the
    ''' start of FechaInicial up to, but not including, the day after FechaFinal. A timestamp late
    ''' on the final day therefore still passes.
    ''' </summary>
    Function GetEntityObjectsByFechas(ByVal Vista As String, ByVal FechaBusquedaField As String, ByVal RFC As String, ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Dim mDataTable As New DataTable
        Dim _Now As Date = Now
        Dim Filter As String = String.Empty

        Dim FechaInicialString As String = FechaInicial.ToString("yyyy/MM/dd")
        Dim FechaFinalString As String = FechaFinal.ToString("yyyy/MM/dd")
        Dim oConnection As New Oracle.ManagedDataAccess.Client.OracleConnection

        Try
            ' Vista and FechaBusquedaField are pasted in as identifiers, and the dates are pasted
            ' as literals for TO_DATE with the mask 'yyyy/mm/dd'. Only the RFC is sent as a bind
            ' variable, and it appears twice as :RFC.
            Filter = String.Format(" WHERE ((ORIGEN='Cliente' AND {0}=:RFC) OR (ORIGEN='Proveedor' AND {1}=:RFC)) AND {2} >= TO_DATE ('{3}', 'yyyy/mm/dd') AND {2} < TO_DATE ('{4}', 'yyyy/mm/dd') + 1" _
                                    , "RFC_EMISOR" _
                                    , "RFC_RECEPTOR" _
                                    , FechaBusquedaField _
                                    , Format(CDate(FechaInicialString), "yyyy/MM/dd") _
                                    , Format(CDate(FechaFinalString), "yyyy/MM/dd"))

            oConnection.ConnectionString = Me.m_ConnectionString
            Dim SQL As String = String.Format("SELECT * FROM {0} {1}", Vista, Filter)
            oConnection.Open()
            Dim oCommand As New Oracle.ManagedDataAccess.Client.OracleCommand
            oCommand.Connection = oConnection
            ' The value is in seconds, so a slow view gets three minutes before the driver aborts
            ' the command.
            oCommand.CommandTimeout = 180
            oCommand.CommandType = CommandType.Text

            oCommand.CommandText = String.Format("SELECT * FROM {0} {1}", Vista, Filter)
            ' With BindByName on, the single "RFC" parameter fills both :RFC placeholders.
            ' Positional binding, the driver default, would expect one parameter for each
            ' occurrence.
            oCommand.BindByName = True
            ' A Nothing RFC is bound as an empty string, so the comparison returns no rows instead
            ' of failing on a missing value.
            oCommand.Parameters.Add(New Oracle.ManagedDataAccess.Client.OracleParameter("RFC", If(RFC, String.Empty)))

            If Not String.IsNullOrWhiteSpace(oCommand.CommandText) Then
                Dim da As New Oracle.ManagedDataAccess.Client.OracleDataAdapter(oCommand)
                da.Fill(mDataTable)
            End If
            oConnection.Close()

        Catch ex As Exception
            Dim strMsg As String = String.Format("CLS_ImportTHFromView_DAL.GetEntityObjectsByFechas: {0}", ex.Message)
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        Finally
            ' Closes the connection when an exception skipped the Close inside the Try.
            If oConnection.State = ConnectionState.Open Then oConnection.Close()
        End Try

        ' An empty result becomes Nothing, so the caller sees the same value for "no rows" in both
        ' query methods.
        If mDataTable IsNot Nothing AndAlso mDataTable.Rows.Count > 0 Then
            Return mDataTable
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' SQL Server variant: it has no ORIGEN condition, so a row matches when either RFC_EMISOR or
    ''' RFC_RECEPTOR equals RFC. The RFC is written inline with single quotes doubled, so O'X
    ''' becomes 'O''X'. The upper bound uses DATEADD(day, 1, FechaFinal), so the whole final day is
    ''' included.
    ''' </summary>
    Function GetEntityObjectsByFechasSQLSERVER(ByVal Vista As String, ByVal FechaBusquedaField As String, ByVal RFC As String, ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Dim mDataTable As New DataTable
        Dim _Now As Date = Now
        Dim Filter As String = String.Empty

        Dim FechaInicialString As String = FechaInicial.ToString("yyyy/MM/dd")
        Dim FechaFinalString As String = FechaFinal.ToString("yyyy/MM/dd")

        Try
            Filter = String.Format(" WHERE ({0}='{2}' OR {1}='{2}') AND {3} >= '{4}' AND {3} < DATEADD(day, 1, '{5}')" _
                                    , "RFC_EMISOR" _
                                    , "RFC_RECEPTOR" _
                                    , If(RFC, String.Empty).Replace("'", "''") _
                                    , FechaBusquedaField _
                                    , FechaInicialString _
                                    , FechaFinalString)

            Dim SQL As String = String.Format("SELECT * FROM {0} {1}", Vista, Filter)

            Dim oDT As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

            ' No rows, or no table from SqlHelper, gives Nothing.
            If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                Return oDT
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Dim strMsg As String = String.Format("GetEntityObjectsByFechasSQLSERVER.GetEntityObjectsByFechas: {0}", ex.Message)
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)

        End Try

    End Function

    ''' <summary>
    ''' Tests an Oracle server described by its separate parts instead of by ConnectionString, and
    ''' leaves ConnectionString unchanged. Every argument must be non-Nothing and non-blank: the
    ''' Trim calls run before any Try block, and a blank argument throws before a connection is
    ''' attempted.
    ''' </summary>
    Public Function TestConnection(ByVal PROTOCOL As String, ByVal HOST As String, ByVal PORT As String, ByVal SERVICE_NAME As String, ByVal User As String, ByVal Password As String) As Boolean
        Dim oCONNECTION As New Oracle.ManagedDataAccess.Client.OracleConnection

        If (PROTOCOL.Trim = String.Empty OrElse HOST.Trim = String.Empty OrElse PORT.Trim = String.Empty OrElse SERVICE_NAME.Trim = String.Empty OrElse User.Trim = String.Empty OrElse Password.Trim = String.Empty) Then
            Throw New Exception("Es necesarios que todos los parámetros de conexión estén completos.")
        End If

        Try
            Dim Conx As Boolean
            Try
                Conx = False
                ' Builds a full TNS descriptor inline, so no tnsnames entry is needed. "Connection
                ' Timeout=60" gives the open attempt 60 seconds.
                oCONNECTION.ConnectionString = String.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id = {4}; Password = {5}; Connection Timeout=60; ", _
                                        PROTOCOL, HOST, PORT, SERVICE_NAME, User, Password)
                oCONNECTION.Open()

                ' Conx becomes True only when Open left the connection open. A failed Open throws
                ' instead, so in practice the method returns True or throws.
                If oCONNECTION.State = ConnectionState.Open AndAlso Conx = False Then Conx = True

                oCONNECTION.Close()

            Catch ex As Exception
                ' A failed open is wrapped twice. The caller sees
                ' "CLS_ImportTHFromView_DAL.TestConnection: La conexión no pude realizarse: "
                ' followed by the driver's message.
                Throw New Exception("La conexión no pude realizarse: " & ex.Message)
            End Try

            Return Conx

        Catch ex As Exception
            Dim strMsg As String = String.Format("CLS_ImportTHFromView_DAL.TestConnection: {0}", ex.Message)
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        Finally
            If oCONNECTION.State = ConnectionState.Open Then oCONNECTION.Close()
        End Try
    End Function

    ''' <summary>
    ''' Copies one view row into a new entity object. Each named column must exist in the row's
    ''' table, otherwise Row(name) throws and the error is wrapped. A DBNull value leaves the
    ''' property at its default. CInt, CDbl and CDate throw when a value cannot be converted.
    ''' </summary>
    Function GetEntityObject(ByVal Row As DataRow) As CLS_ImportTHFromView_Info
        Try
            If Row Is Nothing Then
                Throw New Exception("No recibí los datos para llenar el objeto entidad.")
            End If

            Dim oEntityObjectInfo As New CLS_ImportTHFromView_Info
            If Row IsNot Nothing Then
                With oEntityObjectInfo
                    ' The view's Num_Doc column feeds the entity's Id.
                    If Not IsDBNull(Row("Num_Doc")) Then
                        .Id = CInt(Row("Num_Doc"))
                    End If
                    If Not IsDBNull(Row("VERSION")) Then
                        .VERSION = CStr(Row("VERSION"))
                    End If
                    If Not IsDBNull(Row("TIPO_COMPROBANTE")) Then
                        .TIPO_COMPROBANTE = CStr(Row("TIPO_COMPROBANTE"))
                    End If
                    If Not IsDBNull(Row("FACTURA")) Then
                        .FACTURA = CStr(Row("FACTURA"))
                    End If
                    If Not IsDBNull(Row("SERIE")) Then
                        .SERIE = CStr(Row("SERIE"))
                    End If
                    If Not IsDBNull(Row("UUID")) Then
                        .UUID = CStr(Row("UUID"))
                    End If
                    If Not IsDBNull(Row("ORIGEN")) Then
                        .ORIGEN = CStr(Row("ORIGEN"))
                    End If
                    If Not IsDBNull(Row("FECHA_TIMBRADO")) Then
                        .FECHA_TIMBRADO = CDate(Row("FECHA_TIMBRADO"))
                    End If
                    If Not IsDBNull(Row("NOMBRE_EMISOR")) Then
                        .NOMBRE_EMISOR = CStr(Row("NOMBRE_EMISOR"))
                    End If
                    If Not IsDBNull(Row("NOMBRE_RECEPTOR")) Then
                        .NOMBRE_RECEPTOR = CStr(Row("NOMBRE_RECEPTOR"))
                    End If
                    If Not IsDBNull(Row("RFC_EMISOR")) Then
                        .RFC_EMISOR = CStr(Row("RFC_EMISOR"))
                    End If
                    If Not IsDBNull(Row("RFC_RECEPTOR")) Then
                        .RFC_RECEPTOR = CStr(Row("RFC_RECEPTOR"))
                    End If

                    If Not IsDBNull(Row("FECHA_FACTURACION")) Then
                        .FECHA_FACTURACION = CDate(Row("FECHA_FACTURACION"))
                    End If
                    If Not IsDBNull(Row("FORMA_PAGO")) Then
                        .FORMA_PAGO = CStr(Row("FORMA_PAGO"))
                    End If
                    If Not IsDBNull(Row("METODO_PAGO")) Then
                        .METODO_PAGO = CStr(Row("METODO_PAGO"))
                    End If
                    If Not IsDBNull(Row("MONEDA")) Then
                        .MONEDA = CStr(Row("MONEDA"))
                    End If

                    If Not IsDBNull(Row("TIPO_CAMBIO")) Then
                        .TIPO_CAMBIO = CDbl(Row("TIPO_CAMBIO"))
                    End If
                    If Not IsDBNull(Row("SUBTOTAL")) Then
                        .SUBTOTAL = CDbl(Row("SUBTOTAL"))
                    End If
                    If Not IsDBNull(Row("IVA")) Then
                        .IVA = CDbl(Row("IVA"))
                    End If
                    If Not IsDBNull(Row("TOTAL")) Then
                        .TOTAL = CDbl(Row("TOTAL"))
                    End If
                    ' CANCELADO is read as a number. CInt rounds a fractional value to the nearest
                    ' integer, with halves going to the even integer.
                    If Not IsDBNull(Row("CANCELADO")) Then
                        .CANCELADO = CInt(Row("CANCELADO"))
                    End If

                    If Not IsDBNull(Row("CLAVE_NOMINA")) Then
                        .CLAVE_NOMINA = CStr(Row("CLAVE_NOMINA"))
                    End If
                    If Not IsDBNull(Row("TIPO_NOMINA")) Then
                        .TIPO_NOMINA = CStr(Row("TIPO_NOMINA"))
                    End If
                    If Not IsDBNull(Row("PERIODICIDAD_PAGO")) Then
                        .PERIODICIDAD_PAGO = CStr(Row("PERIODICIDAD_PAGO"))
                    End If
                    If Not IsDBNull(Row("PERIODICIDAD_NOMINA")) Then
                        .PERIODICIDAD_NOMINA = CStr(Row("PERIODICIDAD_NOMINA"))
                    End If

                    If Not IsDBNull(Row("USO_CFDI")) Then
                        .USO_CFDI = CStr(Row("USO_CFDI"))
                    End If

                    If Not IsDBNull(Row("XML_CADENA")) Then
                        .XML_CADENA = CStr(Row("XML_CADENA"))
                    End If
                    If Not IsDBNull(Row("XML_VALUE")) Then
                        .XML_VALUE = CStr(Row("XML_VALUE"))
                    End If
                    If Not IsDBNull(Row("APLICADO")) Then
                        .APLICADO = CDbl(Row("APLICADO"))
                    End If

                End With
            End If

            Return oEntityObjectInfo

        Catch ex As Exception
            Dim strMsg As String = String.Format("CLS_ImportTHFromView_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        End Try
    End Function

End Class
End Namespace
