' Builds and runs raw SQL over the eFact_FacturasFijas book. GetFacturasFijas lists its records
' joined with clients, sales executives, notes and, for specific license and project settings,
' survey responses, optionally narrowed by a caller-supplied SQL condition. GeneratePedido runs
' one T-SQL batch inside a transaction. The batch reserves the next folio of block 465, copies one
' record's header and detail lines into the Pedido tables, advances the folio and returns the
' folio used. All table names are resolved per call through CLS_MAESTRA with the passed connection
' string.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_FacturasFijasDAL
    ''' <summary>
    ''' Filtro is appended verbatim after "And", so it must be a complete SQL condition written
    ''' against the resolved table names. An empty or Nothing value adds no condition.
    ''' </summary>
    Public Function GetFacturasFijas(Filtro As String, ConnectionString As String) As DataTable
        Dim dtFacturasFijas As DataTable = Nothing

        Try
            Dim MODFACTURAS As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim strFacturasFijas As String = MODFACTURAS.GetHeaderTableName("eFact_FacturasFijas")
            Dim strClientes As String = MODFACTURAS.GetHeaderTableName("eClient")
            Dim strVendedores As String = MODFACTURAS.GetHeaderTableName("Ejecutivo Ventas")
            Dim strSelect As String = ""
            Dim strJoin As String = ""

            'Validamos Que sea LORVAVEX TECNOLOGIA
            If (PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LORVAVEX-1111-1111-1111" AndAlso PROCNASA.[GLOBAL].CONFIG.ProjectName = "LORVAVEX TECNOLOGIA [AZURE]") Or PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "CICL-ODEP-RUEB-ASQA" Then
                strSelect = $", CASE WHEN ENCUESTA.Respuesta IS NULL AND ENCUESTA.NUM_DOC IS NOT NULL THEN 'Sin Respuesta' ELSE ENCUESTA.Respuesta END AS Respuesta"
                strJoin = $"LEFT OUTER JOIN DBENC852 ENCUESTA ON dbENC469.NUM_DOC = ENCUESTA.Folioticket AND ENCUESTA.NUM_DOC > 0"
            End If

            Dim strSQL As New StringBuilder
            ' The executive table is joined twice. The unaliased join follows the client's
            ' cveEjecutivo and yields EjecutivoCliente. Alias db2 follows the record's quienvende
            ' and yields Ejecutivo.
            strSQL.AppendFormat("SELECT {0}.*,{1}.cveEjecutivo,db2.EjecutivoVentas as Ejecutivo, {2}.EjecutivoVentas as EjecutivoCliente, dbNotas.NOTA{3} FROM {0} ", strFacturasFijas, strClientes, strVendedores, strSelect)
            strSQL.AppendFormat("left outer join {0} on {0}.num_doc = {1}.idEmpresa and {0}.num_doc > 0 ", strClientes, strFacturasFijas)
            strSQL.AppendFormat("left outer join {0} on {0}.cveEjecutivo = {1}.cveEjecutivo and {0}.num_doc > 0 and ISNULL({0}.cveEjecutivo, '') <> ''", strVendedores, strClientes)
            strSQL.AppendFormat("left outer join {0} as db2 on db2.cveEjecutivo = {1}.quienvende and db2.num_doc > 0 ", strVendedores, strFacturasFijas)
            ' A note matches only when it has the same num_doc and its tabname equals the resolved
            ' header table name.
            strSQL.AppendFormat("left outer join {0} on {0}.num_doc = {1}.num_doc and {0}.tabname = '{1}' ", "dbNotas", strFacturasFijas)
            strSQL.AppendLine(strJoin)
            strSQL.AppendFormat("where {0}.NUM_DOC > 0 ", strFacturasFijas)

            If Not String.IsNullOrEmpty(Filtro) AndAlso Filtro IsNot Nothing Then
                strSQL.AppendLine("And ")
                strSQL.AppendFormat("{0}", Filtro)
            End If

            dtFacturasFijas = SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)
        Catch ex As Exception
            Throw New Exception($"GetFacturasFijas: {ex.Message}")
        End Try

        Return dtFacturasFijas
    End Function

    ''' <summary>
    ''' Returns the new order's folio, or 0 if the scalar result cannot be parsed. IDFacturaFija is
    ''' an Integer written directly into the SQL text.
    ''' </summary>
    Public Function GeneratePedido(IDFacturaFija As Integer, ConnectionString As String) As Integer
        Dim intFolio As Integer = 0

        Try
            Dim MODFACTURAS As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim strFacturasFijas As String = MODFACTURAS.GetHeaderTableName("eFact_FacturasFijas")
            Dim strDetFacturasFijas As String = MODFACTURAS.GetDetailTableName("eFact_FacturasFijas")
            Dim strPedidos As String = MODFACTURAS.GetHeaderTableName("Pedido")
            Dim strDetPedidos As String = MODFACTURAS.GetDetailTableName("Pedido")
            ' Single quotes are doubled because the initials are embedded inside SQL string
            ' literals below.
            Dim strUsuario As String = Replace(PROCNASA.[GLOBAL].gUsuario.Iniciales, "'", "''")

            Dim strSQL As New StringBuilder
            strSQL.AppendLine("BEGIN TRY ")
            strSQL.AppendLine("  BEGIN TRAN GPEDIDO ")
            strSQL.AppendLine("      DECLARE @FOL_ACT AS INT;")
            ' UPDLOCK with HOLDLOCK keeps the block-465 config row locked until commit. Concurrent
            ' calls therefore wait here instead of reading the same FOL_ACT.
            strSQL.AppendLine("      SELECT @FOL_ACT = FOL_ACT FROM dbCONF_BLOQ WITH (UPDLOCK, HOLDLOCK) WHERE CVE_BLOQ = 465;")
            strSQL.AppendFormat("      INSERT INTO {0}", strPedidos)
            strSQL.AppendLine("      (CVE_BLOQ,NUM_DOC,FHA_ALTA, USUARIO, CONT_ENC,")
            strSQL.AppendLine("      RazonSocial, ResponsableVent, IdCliente, Equipo, FechaInicio, ")
            strSQL.AppendLine("      Notas, ValordeOperacio, FormasdePago, TOT_Precio, RFC, Sucursal,")
            strSQL.AppendLine("      Estatus, ValorPedido, NombreComercial,eMailaCobrar,TelefonoaCobrar,TipoPedido, IDFacturaFija)")
            ' TOP 1 limits the header insert to one row even when the RFC join matches several
            ' clients.
            strSQL.AppendLine("      Select TOP 1 ")
            strSQL.AppendFormat("    465,@FOL_ACT,GETDATE(),'{0}',1,", strUsuario)
            strSQL.AppendLine("      ISNULL(f.RazonSocial,e.RazonSocial), f.quienvende, e.NUM_DOC, f.equipo, f.fechainstala,")
            strSQL.AppendLine("      f.Observaciones9, CONCAT(f.TOT_Importe,' MAS IVA'),FormadePago ,TOT_Importe,f.RFC, f.ExpedidoEn,")
            strSQL.AppendLine("      'ABIERTO', f.TOT_Importe, ISNULL(f.RazonSocial,e.RazonSocial),")
            strSQL.AppendLine("      Case WHEN CHARINDEX(';',ISNULL(f.Email,e.Email)) = 0 THEN ISNULL(f.Email,e.Email) ")
            strSQL.AppendLine("      Else SUBSTRING(ISNULL(f.Email,e.Email),0,CHARINDEX(';',ISNULL(f.Email,e.Email))) END,")
            strSQL.AppendFormat("      ISNULL(e.Telefono,e.Telefono2),'RENOVACION', {0}", IDFacturaFija)
            strSQL.AppendFormat("      FROM {0} As f ", strFacturasFijas)
            strSQL.AppendLine("      LEFT JOIN eclient As e On f.RFC=e.RFC AND e.NUM_DOC > 0")
            strSQL.AppendFormat("    WHERE f.NUM_DOC={0};", IDFacturaFija)
            strSQL.AppendLine("      Declare @INS_CVEENC AS FLOAT")
            ' @@IDENTITY captures the identity of the header row just inserted. Each detail row
            ' stores it as CVE_ENC, which links the lines to that header.
            strSQL.AppendLine("      Select @INS_CVEENC = @@IDENTITY")
            strSQL.AppendFormat("      INSERT INTO {0}", strDetPedidos)
            strSQL.AppendLine("      (CVE_BLOQ, CVE_ENC, NUM_DOC, FHA_ALTA, USUARIO, CONT_DET,")
            strSQL.AppendLine("      Clave, DefinicionDetal, Precio, Medida, Cantidad, preciounitario)")
            strSQL.AppendLine("      Select ")
            strSQL.AppendFormat("    465,@INS_CVEENC,@FOL_ACT, GETDATE(),'{0}', 1,", strUsuario)
            strSQL.AppendLine("      ClaveProducto, Descripcion, Importe, Medida, Cantidad, ValorUnitario")
            strSQL.AppendFormat("    FROM {0} As f WHERE NUM_DOC={1};", strDetFacturasFijas, IDFacturaFija)
            ' The folio advances only after both inserts succeed. On any error the CATCH block
            ' rolls back, so the folio is not consumed, and THROW passes the error to the caller.
            strSQL.AppendLine("      UPDATE dbCONF_BLOQ Set FOL_ACT = @FOL_ACT + 1 WHERE CVE_BLOQ =465;")
            ' This is the batch's first result set, because the INSERT...SELECT statements and
            ' variable assignments return none. ExecuteScalar therefore receives @FOL_ACT.
            strSQL.AppendLine("      Select @FOL_ACT;")
            strSQL.AppendLine("      COMMIT TRAN GPEDIDO;")
            strSQL.AppendLine("  END TRY")
            strSQL.AppendLine("BEGIN CATCH")
            strSQL.AppendLine("  ROLLBACK TRAN GPEDIDO;")
            strSQL.AppendLine("  THROW;  ")
            strSQL.AppendLine("END CATCH")

            Dim obj As Object = SqlHelper.ExecuteScalar(strSQL.ToString(), ConnectionString)
            ' If the scalar cannot be parsed as an integer, intFolio stays 0. A returned folio of
            ' 1203 yields 1203.
            Integer.TryParse(obj, intFolio)
        Catch ex As Exception
            Throw New Exception($"GeneratePedido: {ex.Message}")
        End Try

        Return intFolio
    End Function
End Class
