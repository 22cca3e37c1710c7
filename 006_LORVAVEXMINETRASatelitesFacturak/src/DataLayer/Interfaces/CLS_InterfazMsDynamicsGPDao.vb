' Copies a stamped comprobante into a client or supplier staging table on a destination SQL
' Server, whose server, database, user and password come from the first header row of the
' "Conexion Servidor" book. Each save method reads that row through GetRegistroConfiguracion and
' saves the current CONFIG connection settings. It then points CONFIG at the destination, checks
' connectivity, inserts through EjecutarInsert and restores the saved settings.
' GetRegistroConfiguracion must run before CONFIG is repointed, because it queries through
' CONFIG.SystemConnectionString. GetDocumentId reads the first positive num_doc from the same
' header table, or 0 when there is none.
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
    Public Class CLS_InterfazMsDynamicsGPDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Book name passed to GetHeaderTableName by both lookups, and quoted in their error
        ''' messages when no header table is found.
        ''' </summary>
        Public Const BookName As String = "Conexion Servidor"

        ''' <summary>
        ''' Returns the row count reported by ExecuteNonQuery for the single insert. Any failure
        ''' surfaces as a new Exception whose message starts with the method name.
        ''' </summary>
        Public Function Guardar_MsDynamicsGP_CLT(GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            ' Rows(0) below throws when the header table has no row with num_Doc > 0. The column
            ' names must match that table exactly, including "Contrasea".
            Dim dtRegistroConfiguracion As DataTable = GetRegistroConfiguracion()
            ' These four values are captured so that both the success and failure paths can put
            ' CONFIG back as it was.
            Dim SysSrv As String = CONFIG.Server
            Dim SysUser As String = CONFIG.Username
            Dim SysPass As String = CONFIG.PassConnectionString
            Dim SysDBname As String = CONFIG.DbSystem
            Dim Servidorsql As String = dtRegistroConfiguracion.Rows(0)("Servidorsql").ToString.Trim()
            Dim BasedeDatos As String = dtRegistroConfiguracion.Rows(0)("BasedeDatos").ToString.Trim()
            Dim UsuarioSql As String = dtRegistroConfiguracion.Rows(0)("UsuarioSql").ToString.Trim()
            Dim Contraseña As String = dtRegistroConfiguracion.Rows(0)("Contrasea").ToString.Trim()
            Dim rows_affected As Integer
            ' From here until the Finally block (or the Else branch) restores it, CONFIG points at
            ' the destination database, so EjecutarInsert, which builds its connection from
            ' CONFIG.SystemConnectionString, writes there instead of the system database.
            CONFIG.Server = Servidorsql.Trim()
            CONFIG.Username = UsuarioSql.Trim()
            CONFIG.PassConnectionString = Contraseña.Trim()
            CONFIG.DbSystem = BasedeDatos.Trim()

            ' When the destination is unreachable, the Else branch restores CONFIG and throws. The
            ' insert is never attempted.
            If SqlHelper.VerifyDatabaseConnection(Servidorsql, UsuarioSql, Contraseña, BasedeDatos) Then
                Try
                    ' No column list is given, so the values must follow the table's column order:
                    ' two empty strings, then @p0..@p13 in argument order. @p2 joins trimmed
                    ' series and number, so series "A" and number "123" give "A123". Both dates
                    ' are sent as MM/dd/yyyy text, and @p13 is today's date.
                    rows_affected = EjecutarInsert("INSERT INTO IBC_CE_CLIENTES_TEMP VALUES ('','',@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13)",
                                    ComprobanteInfo.FolioNumber, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioSeries.Trim & ComprobanteInfo.FolioNumber.Trim, Format(ComprobanteInfo.FechaTimbrado.Date(), "MM/dd/yyyy"), ComprobanteInfo.UUID, ComprobanteInfo.EmisorRFC,
                                    ComprobanteInfo.EmisorName, ComprobanteInfo.ReceptorRfc, ComprobanteInfo.ReceptorName, ComprobanteInfo.Total.ToString(),
                                    ComprobanteInfo.Moneda, GenericSQLOperation.MetodoPago, GenericSQLOperation.FormaPago, Format(Now.Date(), "MM/dd/yyyy"))
                Catch ex As Exception
                    Dim message As String = String.Format("Guardar_MsDynamicsGP_CLT : {0}", ex.Message)
                    Console.WriteLine(message)
                    ' Only the inner message text is carried into the new exception.
                    Throw New Exception(message)
                Finally
                    ' Runs after success or failure, so later CONFIG users go back to the system
                    ' database.
                    CONFIG.Server = SysSrv.Trim()
                    CONFIG.Username = SysUser.Trim()
                    CONFIG.PassConnectionString = SysPass.Trim()
                    CONFIG.DbSystem = SysDBname.Trim()
                End Try
            Else
                CONFIG.Server = SysSrv.Trim()
                CONFIG.Username = SysUser.Trim()
                CONFIG.PassConnectionString = SysPass.Trim()
                CONFIG.DbSystem = SysDBname.Trim()
                Throw New Exception("Error al conectar en Servidor Destino.")
            End If
            Return rows_affected
        End Function
        ''' <summary>
        ''' Same flow as Guardar_MsDynamicsGP_CLT but targets the supplier staging table, and takes
        ''' its payment method and form from a CLS_OperacionInfo.
        ''' </summary>
        Public Function Guardar_MsDynamicsGP_PRO(GenericSQLOperation As CLS_OperacionInfo, ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Dim dtRegistroConfiguracion As DataTable = GetRegistroConfiguracion()
            Dim SysSrv As String = CONFIG.Server
            Dim SysUser As String = CONFIG.Username
            Dim SysPass As String = CONFIG.PassConnectionString
            Dim SysDBname As String = CONFIG.DbSystem
            Dim Servidorsql As String = dtRegistroConfiguracion.Rows(0)("Servidorsql").ToString.Trim()
            Dim BasedeDatos As String = dtRegistroConfiguracion.Rows(0)("BasedeDatos").ToString.Trim()
            Dim UsuarioSql As String = dtRegistroConfiguracion.Rows(0)("UsuarioSql").ToString.Trim()
            Dim Contraseña As String = dtRegistroConfiguracion.Rows(0)("Contrasea").ToString.Trim()
            Dim rows_affected As Integer
            CONFIG.Server = Servidorsql.Trim()
            CONFIG.Username = UsuarioSql.Trim()
            CONFIG.PassConnectionString = Contraseña.Trim()
            CONFIG.DbSystem = BasedeDatos.Trim()

            If SqlHelper.VerifyDatabaseConnection(Servidorsql, UsuarioSql, Contraseña, BasedeDatos) Then
                Try
                    ' Two extra empty strings sit between @p12 and @p13, matching two more
                    ' positional columns than the client table. @p13 is still the load date.
                    rows_affected = EjecutarInsert("INSERT INTO IBC_CE_PROVEEDORES_TEMP VALUES ('','',@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,'','',@p13)",
                                    ComprobanteInfo.FolioNumber, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioSeries.Trim & ComprobanteInfo.FolioNumber.Trim, Format(ComprobanteInfo.FechaTimbrado.Date(), "MM/dd/yyyy"), ComprobanteInfo.UUID, ComprobanteInfo.EmisorRFC,
                                    ComprobanteInfo.EmisorName, ComprobanteInfo.ReceptorRfc, ComprobanteInfo.ReceptorName, ComprobanteInfo.Total.ToString(),
                                    ComprobanteInfo.Moneda, GenericSQLOperation.MetodoPago, GenericSQLOperation.FormaPago, Format(Now.Date(), "MM/dd/yyyy"))
                Catch ex As Exception
                    Dim message As String = String.Format("Guardar_MsDynamicsGP_PRO : {0}", ex.Message)
                    Console.WriteLine(message)
                    Throw New Exception(message)
                Finally
                    CONFIG.Server = SysSrv.Trim()
                    CONFIG.Username = SysUser.Trim()
                    CONFIG.PassConnectionString = SysPass.Trim()
                    CONFIG.DbSystem = SysDBname.Trim()
                End Try
            Else
                CONFIG.Server = SysSrv.Trim()
                CONFIG.Username = SysUser.Trim()
                CONFIG.PassConnectionString = SysPass.Trim()
                CONFIG.DbSystem = SysDBname.Trim()
                Throw New Exception("Error al conectar en Servidor Destino.")
            End If
            Return rows_affected
        End Function

        Private Shared Function EjecutarInsert(sql As String, ParamArray valores As Object()) As Integer
            Using cn As New SqlConnection(CONFIG.SystemConnectionString)
                Using cmd As New SqlCommand(sql, cn)
                    For i As Integer = 0 To valores.Length - 1
                        ' Concatenating with "" turns every value into a string, and Nothing into
                        ' "" rather than DBNull. Each parameter is therefore sent as text, and SQL
                        ' Server converts it to the column type; for example, Total 150.5 arrives
                        ' as "150.5".
                        cmd.Parameters.AddWithValue("@p" & i, "" & valores(i))
                    Next
                    ' The connection opens only after all parameters are added. Both Using blocks
                    ' close it even when ExecuteNonQuery throws.
                    cn.Open()
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Public Function GetDocumentId() As Integer
            Try
                ' The header table name is looked up with this object's ConnectionString, not with
                ' CONFIG.
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sql As New StringBuilder

                    ' The batch returns the first num_doc greater than 0, or 0 when no row
                    ' qualifies. With no ORDER BY, "first" is whichever row the server returns.
                    sql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", tableName))
                    sql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", tableName))
                    sql.AppendLine("else")
                    sql.AppendLine("select 0;")

                    ' CInt converts the scalar. For example, rows with num_doc 0 and 7 give 7, and
                    ' an empty table gives 0.
                    Return CInt(SqlHelper.ExecuteScalar(sql.ToString, CONFIG.SystemConnectionString))
                Else
                    ' Raised inside the Try, so the Catch rewraps it with the method-name prefix.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Returns at most one row, the same one GetDocumentId checks. Callers index Rows(0)
        ''' without checking the row count.
        ''' </summary>
        Public Function GetRegistroConfiguracion() As DataTable
            Try
                Dim tableName As String = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sql As New StringBuilder

                    ' The table name is spliced into the text with String.Format because it is an
                    ' identifier, not a value.
                    sql.AppendLine(String.Format("select top 1 * from {0} where num_Doc > 0;", tableName))

                    Return SqlHelper.ExecuteDatatable(sql.ToString, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_InterfazMsDynamicsGPDAO.GetRegistroConfiguracion: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function
    End Class
End Namespace
