' Copies an issued voucher's data into a client or supplier staging table on a destination SQL
' Server whose connection settings are stored in a configuration book. GetRegistroConfiguracion
' reads one record of that book's header table. Each Guardar method takes server, database, user
' and password from that record, swaps them into the shared CONFIG object, checks the connection,
' runs one INSERT and then puts the earlier CONFIG values back. Because CONFIG is shared state,
' the swap and the restore must stay paired on every path.
Imports System.Text
Imports System.Data
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

Namespace DataLayer.Interfaces
Public Class CLS_InterfazMsDynamicsGPDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Name of the book whose header table holds the destination connection record; GetDocumentId
    ''' and GetRegistroConfiguracion both look up that table through it.
    ''' </summary>
    Public Const BookName As String = "Conexion Servidor"

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling quotes, so O'Neil becomes
    ''' O''Neil; Nothing becomes an empty literal.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString.Replace("'", "''")
    End Function

    Public Function Guardar_MsDynamicsGP_CLT(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim pCommand As String
        ' Needs at least one record with num_Doc > 0; an empty table makes Rows(0) throw here,
        ' before CONFIG has been changed.
        Dim DtConfig As DataTable = GetRegistroConfiguracion()
        ' Keep the current CONFIG values so they can be put back after the insert.
        Dim TemporalServer As String = CONFIG.Server
        Dim TemporalUser As String = CONFIG.Username
        Dim TemporalPass As String = CONFIG.PassConnectionString
        Dim TemporalDB As String = CONFIG.DbSystem

        Dim ServerGP As String = DtConfig.Rows(0)("Servidorsql").ToString.Trim
        Dim DbGP As String = DtConfig.Rows(0)("BasedeDatos").ToString.Trim
        Dim UserGP As String = DtConfig.Rows(0)("UsuarioSql").ToString.Trim
        Dim PassGP As String = DtConfig.Rows(0)("Contrasea").ToString.Trim
        ' From here on CONFIG holds the destination settings, so CONFIG.SystemConnectionString
        ' below is read while these values are in place.
        CONFIG.Server = ServerGP.Trim
        CONFIG.Username = UserGP.Trim
        CONFIG.PassConnectionString = PassGP.Trim
        CONFIG.DbSystem = DbGP.Trim


        If SqlHelper.VerifyDatabaseConnection(ServerGP, UserGP, PassGP, DbGP) Then
            Try
                ' Sixteen values in the table's column order: two blanks, number, series, series
                ' plus number trimmed ("A " and " 12" give "A12"), stamp date month-first, UUID,
                ' issuer and receiver data, total, currency, payment method and form, and today's
                ' date. Text goes through SqlText, but Trim on a Nothing series or number throws
                ' even though SqlText would accept Nothing.
                pCommand = $"INSERT INTO IBC_CE_CLIENTES_TEMP VALUES ('','','{SqlText(ComprobanteInfo.FolioNumber)}','{SqlText(ComprobanteInfo.FolioSeries)}','{SqlText(ComprobanteInfo.FolioSeries.Trim & ComprobanteInfo.FolioNumber.Trim)}','{Format(ComprobanteInfo.FechaTimbrado.Date, "MM/dd/yyyy")}','{SqlText(ComprobanteInfo.UUID)}','" & SqlText(ComprobanteInfo.EmisorRFC) & "'," & "'" & SqlText(ComprobanteInfo.EmisorName) & "'," & "'" & SqlText(ComprobanteInfo.ReceptorRfc) & "'," & "'" & SqlText(ComprobanteInfo.ReceptorName) & "'," & "'" & ComprobanteInfo.Total.ToString & "'," & "'" & SqlText(ComprobanteInfo.Moneda) & "'," & "'" & SqlText(GenericSQLOperation.MetodoPago) & "'," & "'" & SqlText(GenericSQLOperation.FormaPago) & "'," & "'" & Format(Now.Date, "MM/dd/yyyy") & "')"
                Return SqlHelper.ExecuteNonQuery(pCommand.ToString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Prefixes the method name, logs the message to the console and raises a new
                ' exception, so callers see only the message text.
                Dim ErrMsg = $"Guardar_MsDynamicsGP_CLT : {ex.Message}"
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            Finally
                ' Runs after both success and failure, restoring the saved values in trimmed form.
                CONFIG.Server = TemporalServer.Trim
                CONFIG.Username = TemporalUser.Trim
                CONFIG.PassConnectionString = TemporalPass.Trim
                CONFIG.DbSystem = TemporalDB.Trim
            End Try
        Else
            ' The Finally block above is not reached on this path, so the restore is repeated here
            ' before failing.
            CONFIG.Server = TemporalServer.Trim
            CONFIG.Username = TemporalUser.Trim
            CONFIG.PassConnectionString = TemporalPass.Trim
            CONFIG.DbSystem = TemporalDB.Trim
            Throw New Exception($"Error al conectar en Servidor Destino.")
        End If

    End Function

    ''' <summary>
    ''' Same flow as the client version, but it takes CLS_OperacionInfo and writes to the supplier
    ''' staging table.
    ''' </summary>
    Public Function Guardar_MsDynamicsGP_PRO(ByVal GenericSQLOperation As CLS_OperacionInfo, ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim pCommand As String
        Dim DtConfig As DataTable = GetRegistroConfiguracion()
        Dim TemporalServer As String = CONFIG.Server
        Dim TemporalUser As String = CONFIG.Username
        Dim TemporalPass As String = CONFIG.PassConnectionString
        Dim TemporalDB As String = CONFIG.DbSystem

        Dim ServerGP As String = DtConfig.Rows(0)("Servidorsql").ToString.Trim
        Dim DbGP As String = DtConfig.Rows(0)("BasedeDatos").ToString.Trim
        Dim UserGP As String = DtConfig.Rows(0)("UsuarioSql").ToString.Trim
        Dim PassGP As String = DtConfig.Rows(0)("Contrasea").ToString.Trim
        CONFIG.Server = ServerGP.Trim
        CONFIG.Username = UserGP.Trim
        CONFIG.PassConnectionString = PassGP.Trim
        CONFIG.DbSystem = DbGP.Trim


        If SqlHelper.VerifyDatabaseConnection(ServerGP, UserGP, PassGP, DbGP) Then
            Try
                ' Same values as the client insert plus two empty literals before today's date,
                ' matching the supplier table's longer column list.
                pCommand = $"INSERT INTO IBC_CE_PROVEEDORES_TEMP VALUES ('','','{SqlText(ComprobanteInfo.FolioNumber)}','{SqlText(ComprobanteInfo.FolioSeries)}','{SqlText(ComprobanteInfo.FolioSeries.Trim & ComprobanteInfo.FolioNumber.Trim)}','{Format(ComprobanteInfo.FechaTimbrado.Date, "MM/dd/yyyy")}','{SqlText(ComprobanteInfo.UUID)}','" & SqlText(ComprobanteInfo.EmisorRFC) & "'," & "'" & SqlText(ComprobanteInfo.EmisorName) & "'," & "'" & SqlText(ComprobanteInfo.ReceptorRfc) & "'," & "'" & SqlText(ComprobanteInfo.ReceptorName) & "'," & "'" & ComprobanteInfo.Total.ToString & "'," & "'" & SqlText(ComprobanteInfo.Moneda) & "'," & "'" & SqlText(GenericSQLOperation.MetodoPago) & "'," & "'" & SqlText(GenericSQLOperation.FormaPago) & "'," & "''," & "''," & "'" & Format(Now.Date, "MM/dd/yyyy") & "')"
                Return SqlHelper.ExecuteNonQuery(pCommand.ToString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim ErrMsg = $"Guardar_MsDynamicsGP_PRO : {ex.Message}"
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            Finally
                CONFIG.Server = TemporalServer.Trim
                CONFIG.Username = TemporalUser.Trim
                CONFIG.PassConnectionString = TemporalPass.Trim
                CONFIG.DbSystem = TemporalDB.Trim
            End Try
        Else
            CONFIG.Server = TemporalServer.Trim
            CONFIG.Username = TemporalUser.Trim
            CONFIG.PassConnectionString = TemporalPass.Trim
            CONFIG.DbSystem = TemporalDB.Trim
            Throw New Exception($"Error al conectar en Servidor Destino.")
        End If

    End Function

    ''' <summary>
    ''' Returns the num_doc of one header row with num_doc &gt; 0, or 0 when no such row exists. The
    ''' scalar result is converted to Integer on return.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The book lookup uses this object's ConnectionString, while the query itself runs on
            ' CONFIG.SystemConnectionString.
            pBook.ConnectionString = ConnectionString

            Dim pTableHead = pBook.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(pTableHead) Then
                Dim scriptBuilder As New StringBuilder()
                scriptBuilder.AppendLine($"if exists(select top 1 num_doc from {pTableHead} where num_Doc > 0)")
                scriptBuilder.AppendLine($"select top 1 num_doc from {pTableHead} where num_Doc > 0;")
                scriptBuilder.AppendLine("else")
                scriptBuilder.AppendLine("select 0;")
                Return SqlHelper.ExecuteScalar(scriptBuilder.ToString, CONFIG.SystemConnectionString)
            Else
                ' An empty table name means the book has no header table to read, so no query is
                ' attempted.
                Throw New Exception($"No pude encontrar la tabla de encabezado del book {BookName}")
            End If
        Catch ex As Exception
            Dim pmsg = $"CLS_InterfazMsDynamicsGPDAO.GetDocumentId: {ex.Message}"
            Console.WriteLine(pmsg)
            Throw New Exception(pmsg)
        End Try

    End Function

    ''' <summary>
    ''' Returns at most one header row with num_Doc &gt; 0. There is no ORDER BY, so when several
    ''' rows qualify the server picks which one comes back. The table may be empty, and
    ''' GetDocumentId does not use this method.
    ''' </summary>
    Public Function GetRegistroConfiguracion() As DataTable
        Try
            Dim pBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            pBook.ConnectionString = ConnectionString

            Dim pTableHead = pBook.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(pTableHead) Then
                Dim scriptBuilder As New StringBuilder()
                scriptBuilder.AppendLine($"select top 1 * from {pTableHead} where num_Doc > 0;")
                Return SqlHelper.ExecuteDatatable(scriptBuilder.ToString, CONFIG.SystemConnectionString)
            Else
                Throw New Exception($"No pude encontrar la tabla de encabezado del book {BookName}")
            End If
        Catch ex As Exception
            Dim pmsg = $"CLS_InterfazMsDynamicsGPDAO.GetRegistroConfiguracion: {ex.Message}"
            Console.WriteLine(pmsg)
            Throw New Exception(pmsg)
        End Try

    End Function


End Class
End Namespace
