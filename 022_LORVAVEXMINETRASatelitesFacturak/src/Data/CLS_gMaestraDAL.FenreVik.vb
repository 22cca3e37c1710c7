Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' The FenreVik (Oracle ERP) import: its CFDI, read from a table function of an Oracle package
    ''' (PaquetesFenreVik/FuncionesFenreVik), are loaded into a working table (TablaActiva) of the
    ''' company's database and compared with the gMaestra records; a stored procedure of that
    ''' database carries the import on.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL

        Private Shared Function OracleConnectionString(Servidor As String, Protocolo As String, Puerto As String, ServiceName As String, Usuario As String, Password As String) As String
            Return String.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id = {4}; Password = {5}; Connection Timeout=60; ",
                                 Protocolo, Servidor, Puerto, ServiceName, Usuario, Password)
        End Function

        ' An Oracle or SQL name as given (letters, digits, _, $, # and dots only).
        Private Shared Function Nombre(Name As String) As String
            If String.IsNullOrWhiteSpace(Name) OrElse Not Text.RegularExpressions.Regex.IsMatch(Name, "^[A-Za-z0-9_$#.\[\]]+$") Then
                Throw New ArgumentException(String.Format("Nombre no válido: {0}", Name))
            End If
            Return Name
        End Function

        ''' <summary>
        ''' The CFDI of the ERP between FHAINI and FHAFIN (yyyyMMdd) of TipoComprobante (see
        ''' TipoComprobanteFenreVik), as the table function FuncionProveedores of package PaqueteOracle
        ''' returns them.
        ''' </summary>
        Public Function GetComprobantesOracle(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, PaqueteOracle As String, FuncionProveedores As String, TipoComprobante As String) As DataTable
            Dim dt As New DataTable
            Dim Connection As New OracleConnection()
            Try
                Connection.ConnectionString = OracleConnectionString(m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_usuario, m_password)
                Connection.Open()
                Dim cmd As New OracleCommand()
                cmd.Connection = Connection
                cmd.CommandTimeout = 600
                cmd.CommandType = CommandType.Text
                cmd.BindByName = True
                cmd.CommandText = String.Format("SELECT * FROM TABLE({0}{1}.{2}(:FHAINI, :FHAFIN, :TIPO))",
                                                If(String.IsNullOrWhiteSpace(m_database), "", Nombre(m_database) & "."), Nombre(PaqueteOracle), Nombre(FuncionProveedores))
                cmd.Parameters.Add(New OracleParameter("FHAINI", FHAINI))
                cmd.Parameters.Add(New OracleParameter("FHAFIN", FHAFIN))
                cmd.Parameters.Add(New OracleParameter("TIPO", If(TipoComprobante, String.Empty)))
                Dim da As New OracleDataAdapter(cmd)
                da.Fill(dt)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_gMaestraDAL.GetComprobantesOracle: {0}", ex.Message))
            Finally
                If Connection.State = ConnectionState.Open Then Connection.Close()
            End Try
            Return dt
        End Function

        ''' <summary>The empty table the import's results are shown in.</summary>
        Public Function LoadTableResult() As DataTable
            Dim dt As New DataTable("Resultados")
            For Each c In {"UUID", "Origen", "Serie", "Folio", "RFCEmisor", "RFCReceptor", "Estatus", "Mensaje"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("Fecha", GetType(Date))
            dt.Columns.Add("Total", GetType(Decimal))
            Return dt
        End Function

        ' The rows of TablaActiva of the company (its RFC as receiver of suppliers' CFDI, as issuer of
        ' the others) and whether MaestraTable already holds each UUID (Existe 1/0).
        Private Function Comparacion(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As DataTable
            Dim target As New CLS_gMaestraDAL With {.ConnectionString = If(String.IsNullOrEmpty(ConexionNueva), ConnectionString, ConexionNueva)}
            Dim sql = String.Format("select T.*, case when exists (select 1 from {0} M where M.NUM_DOC > 0 and M.UUID = T.UUID) then 1 else 0 end as Existe from {1} T " &
                                    "where (@Rfc = '' or (@Origen = 'Proveedores' and T.RFCReceptor = @Rfc) or (@Origen <> 'Proveedores' and T.RFCEmisor = @Rfc))",
                                    Nombre(MaestraTable), Nombre(TablaActiva))
            Return target.ExecuteDatatable(sql, {"@Rfc", "@Origen"}, {If(RFC_Empresa, ""), If(Origen, "")})
        End Function

        ''' <summary>The CFDI of TablaActiva (on ConexionNueva) against MaestraTable: each with its status.</summary>
        Public Function GetResultados(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As DataTable
            Dim result = LoadTableResult()
            For Each r As DataRow In Comparacion(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva).Rows
                Dim n = result.NewRow()
                For Each c As DataColumn In result.Columns
                    If r.Table.Columns.Contains(c.ColumnName) AndAlso Not IsDBNull(r(c.ColumnName)) Then
                        Try
                            n(c) = r(c.ColumnName)
                        Catch
                        End Try
                    End If
                Next
                n("Origen") = Origen
                n("Estatus") = If(CInt(r("Existe")) = 1, "Importado", "No importado")
                result.Rows.Add(n)
            Next
            Return result
        End Function

        ''' <summary>How many CFDI of TablaActiva (on ConexionNueva) MaestraTable already holds.</summary>
        Public Function GetResultadosDuplicados(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As Integer
            Return Comparacion(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva).Rows.Cast(Of DataRow).Count(Function(r) CInt(r("Existe")) = 1)
        End Function

        ''' <summary>The ERP's CFDI (see GetComprobantesOracle), not stored.</summary>
        Public Function ImportarFenreVikZalrevikTest(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, Origen As String, PaqueteOracle As String, FuncionProveedores As String, Procedimiento As String, MultiEmpresa As Integer, LicenciaM As String, Id_proyecto As Integer, ConexionStringNuevo As String, TablaActiva As String, RFC_Empresa As String) As DataTable
            Dim tipo = If(String.Equals(Origen, "Proveedores", StringComparison.OrdinalIgnoreCase), CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString(), CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString())
            Return GetComprobantesOracle(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, PaqueteOracle, FuncionProveedores, tipo)
        End Function

        ''' <summary>
        ''' Loads the ERP's CFDI into TablaActiva (emptied first) of the database of ConexionStringNuevo
        ''' and runs Procedimiento there (@ORIGEN, @RFC, @MULTIEMPRESA, @LICENCIA, @IDPROYECTO). Returns
        ''' the procedure's message (its SP_ERROR column when it fails), or an empty string.
        ''' </summary>
        Public Function ImportarFenreVikZalrevik(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, Origen As String, PaqueteOracle As String, FuncionProveedores As String, Procedimiento As String, MultiEmpresa As Integer, LicenciaM As String, Id_proyecto As Integer, ConexionStringNuevo As String, TablaActiva As String, RFC_Empresa As String) As String
            Try
                Dim dt = ImportarFenreVikZalrevikTest(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
                Dim conn = If(String.IsNullOrEmpty(ConexionStringNuevo), ConnectionString, ConexionStringNuevo)
                Using cn As New SqlClient.SqlConnection(conn)
                    cn.Open()
                    Using del As New SqlClient.SqlCommand(String.Format("delete from {0}", Nombre(TablaActiva)), cn)
                        del.ExecuteNonQuery()
                    End Using
                    Using bulk As New SqlClient.SqlBulkCopy(cn)
                        bulk.DestinationTableName = Nombre(TablaActiva)
                        bulk.BulkCopyTimeout = 9999
                        For Each c As DataColumn In dt.Columns
                            bulk.ColumnMappings.Add(c.ColumnName, c.ColumnName)
                        Next
                        bulk.WriteToServer(dt)
                    End Using
                    If String.IsNullOrWhiteSpace(Procedimiento) Then Return String.Empty
                    Using cmd As New SqlClient.SqlCommand(Nombre(Procedimiento), cn)
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.CommandTimeout = 36000
                        cmd.Parameters.AddWithValue("@ORIGEN", If(Origen, ""))
                        cmd.Parameters.AddWithValue("@RFC", If(RFC_Empresa, ""))
                        cmd.Parameters.AddWithValue("@MULTIEMPRESA", MultiEmpresa)
                        cmd.Parameters.AddWithValue("@LICENCIA", If(LicenciaM, ""))
                        cmd.Parameters.AddWithValue("@IDPROYECTO", Id_proyecto)
                        Dim result As New DataTable
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            da.Fill(result)
                        End Using
                        If result.Columns.Contains("SP_ERROR") AndAlso result.Rows.Count > 0 Then Return result.Rows(0)("SP_ERROR").ToString()
                    End Using
                End Using
                Return String.Empty
            Catch ex As Exception
                Return String.Format("ImportarFenreVikZalrevik: {0}", ex.Message)
            End Try
        End Function

        ''' <summary>The record of UUID in the gMaestra book of the FenreVik company's database.</summary>
        Public Function GetEntityObjectsByUUIDFenreVik(UUID As String, ConexionFenreVik As String) As CLS_gMaestraInfo
            Return Dal(ConexionFenreVik).GetEntityObjectsByUUID(UUID)
        End Function

        ''' <summary>Stores a payroll record sent by the web service in the FenreVik company's gMaestra (updating the one of its UUID). Returns an error message, or an empty string.</summary>
        Public Function InsertarNominaWsFenreVik(gMaestra As CLS_gMaestraInfo, ConexionFenreVik As String) As String
            Try
                Dim target = Dal(ConexionFenreVik)
                Dim existing = target.GetComprobanteId(gMaestra.uuid)
                If existing > 0 Then
                    gMaestra.ID = existing
                    target.Update(gMaestra)
                Else
                    gMaestra.ID = target.Insert(gMaestra)
                End If
                Return String.Empty
            Catch ex As Exception
                Return String.Format("InsertarNominaWsFenreVik: {0}", ex.Message)
            End Try
        End Function
    End Class
End Namespace
