' Lists fixed invoices and turns one of them into a new sales order, resolving every eBOOK table
' name from its book name through CLS_MAESTRA on the caller's connection string. GetFacturasFijas
' builds a reporting SELECT that adds client, executive, note and, under some licence settings,
' survey columns to each invoice. GeneratePedido sends one T-SQL batch that copies an invoice
' header and its detail lines into the order tables within a single transaction. Both methods wrap
' any failure in an exception whose message starts with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_FacturasFijasDAL

#Region "Methods"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the invoices with NUM_DOC above zero. A non-empty Filtro is appended verbatim after
    ''' "And", so it must be valid SQL predicate text that may use the resolved table names.
    ''' </summary>
    Public Function GetFacturasFijas(Filtro As String, ConnectionString As String) As DataTable
        Dim DT As DataTable = Nothing

        Try
            Dim CadenaNota, JoinEncuesta As String
            CadenaNota = ""
            JoinEncuesta = ""
            Dim dalMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim dbFacturasFijas = dalMaestra.GetHeaderTableName("eFact_FacturasFijas")
            Dim dbEclient = dalMaestra.GetHeaderTableName("eClient")
            Dim dbEjecutivosVenta = dalMaestra.GetHeaderTableName("Ejecutivo Ventas")
            ' The survey column and join are added only under these licence and project settings;
            ' in every other case both strings stay empty.
            If (PROCNASA.GLOBAL.CONFIG.LicenseSerial = "LORVAVEX-1111-1111-1111" AndAlso PROCNASA.GLOBAL.CONFIG.ProjectName = "LORVAVEX TECNOLOGIA [AZURE]") Or PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                ' When a survey row exists but has no answer, the column shows 'Sin Respuesta';
                ' when no survey row matches, Respuesta is NULL.
                CadenaNota = ", CASE WHEN ENCUESTA.Respuesta IS NULL AND ENCUESTA.NUM_DOC IS NOT NULL THEN 'Sin Respuesta' ELSE ENCUESTA.Respuesta END AS Respuesta"
                JoinEncuesta = "LEFT OUTER JOIN DBENC852 ENCUESTA ON dbENC469.NUM_DOC = ENCUESTA.Folioticket AND ENCUESTA.NUM_DOC > 0"
            End If
            Dim SQL As New Text.StringBuilder
            ' The executive table is joined twice: through the client's cveEjecutivo for
            ' EjecutivoCliente, and as db2 through the invoice's quienvende for Ejecutivo.
            SQL.AppendFormat("SELECT {0}.*,{1}.cveEjecutivo,db2.EjecutivoVentas as Ejecutivo, {2}.EjecutivoVentas as EjecutivoCliente, dbNotas.NOTA{3} FROM {0} ",
                           dbFacturasFijas, dbEclient, dbEjecutivosVenta, CadenaNota)
            SQL.AppendFormat("left outer join {0} on {0}.num_doc = {1}.idEmpresa and {0}.num_doc > 0 ", dbEclient, dbFacturasFijas)
            SQL.AppendFormat("left outer join {0} on {0}.cveEjecutivo = {1}.cveEjecutivo and {0}.num_doc > 0 and ISNULL({0}.cveEjecutivo, '') <> ''", dbEjecutivosVenta, dbEclient)
            SQL.AppendFormat("left outer join {0} as db2 on db2.cveEjecutivo = {1}.quienvende and db2.num_doc > 0 ", dbEjecutivosVenta, dbFacturasFijas)
            ' Notes match on document number and on tabname equal to the invoice header table's
            ' name, so notes from other books with the same number are left out.
            SQL.AppendFormat("left outer join {0} on {0}.num_doc = {1}.num_doc and {0}.tabname = '{1}' ", "dbNotas", dbFacturasFijas)
            SQL.AppendLine(JoinEncuesta)
            SQL.AppendFormat("where {0}.NUM_DOC > 0 ", dbFacturasFijas)
            If Not String.IsNullOrEmpty(Filtro) AndAlso Filtro IsNot Nothing Then
                SQL.AppendLine("And ")
                SQL.AppendFormat("{0}", Filtro)
            End If
            DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL.ToString, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetFacturasFijas: {0}", ex.Message))
        End Try

        Return DT
    End Function

    ''' <summary>
    ''' Returns the folio assigned to the new order, or 0 when the scalar result does not parse as
    ''' an integer.
    ''' </summary>
    Public Function GeneratePedido(IDFacturaFija As Integer, ConnectionString As String) As Integer
        Dim Resp As Integer = 0
        Try
            Dim dalMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim dbFact_FacturasFijas As String = dalMaestra.GetHeaderTableName("eFact_FacturasFijas")
            Dim dbFact_FacturasFijas_det As String = dalMaestra.GetDetailTableName("eFact_FacturasFijas")
            Dim LbPedidos As String = dalMaestra.GetHeaderTableName("Pedido")
            Dim LbPedidos_det As String = dalMaestra.GetDetailTableName("Pedido")
            Dim usuario As String = PROCNASA.GLOBAL.gUsuario.Iniciales
            ' Doubles single quotes so the initials fit inside a SQL string literal, e.g. O'N
            ' becomes O''N; Nothing becomes an empty string.
            usuario = If(usuario, String.Empty).Replace("'", "''")

            Dim sSQL As New Text.StringBuilder
            sSQL.AppendLine("BEGIN TRY ")
            sSQL.AppendLine("  BEGIN TRAN GPEDIDO ")
            sSQL.AppendLine("      DECLARE @FOL_ACT AS INT;")
            ' UPDLOCK with HOLDLOCK keeps the dbCONF_BLOQ row for block 465 locked until the
            ' transaction ends, so concurrent calls cannot read the same folio before it is
            ' advanced.
            sSQL.AppendLine("      SELECT @FOL_ACT = FOL_ACT FROM dbCONF_BLOQ WITH (UPDLOCK, HOLDLOCK) WHERE CVE_BLOQ = 465;")
            sSQL.AppendFormat("      INSERT INTO {0}", LbPedidos)
            sSQL.AppendLine("      (CVE_BLOQ,NUM_DOC,FHA_ALTA, USUARIO, CONT_ENC,")
            sSQL.AppendLine("      RazonSocial, ResponsableVent, IdCliente, Equipo, FechaInicio, ")
            sSQL.AppendLine("      Notas, ValordeOperacio, FormasdePago, TOT_Precio, RFC, Sucursal,")
            sSQL.AppendLine("      Estatus, ValorPedido, NombreComercial,eMailaCobrar,TelefonoaCobrar,TipoPedido, IDFacturaFija)")
            ' TOP 1 keeps the header insert to one row even when several client rows share the
            ' invoice's RFC; where ISNULL is used, invoice values come first and client values
            ' fill NULLs.
            sSQL.AppendLine("      Select TOP 1 ")
            sSQL.AppendFormat("    465,@FOL_ACT,GETDATE(),'{0}',1,", usuario)
            sSQL.AppendLine("      ISNULL(f.RazonSocial,e.RazonSocial), f.quienvende, e.NUM_DOC, f.equipo, f.fechainstala,")
            sSQL.AppendLine("      f.Observaciones9, CONCAT(f.TOT_Importe,' MAS IVA'),FormadePago ,TOT_Importe,f.RFC, f.ExpedidoEn,")
            sSQL.AppendLine("      'ABIERTO', f.TOT_Importe, ISNULL(f.RazonSocial,e.RazonSocial),")
            sSQL.AppendLine("      Case WHEN CHARINDEX(';',ISNULL(f.Email,e.Email)) = 0 THEN ISNULL(f.Email,e.Email) ")
            sSQL.AppendLine("      Else SUBSTRING(ISNULL(f.Email,e.Email),0,CHARINDEX(';',ISNULL(f.Email,e.Email))) END,")
            sSQL.AppendFormat("      ISNULL(e.Telefono,e.Telefono2),'RENOVACION', {0}", IDFacturaFija)
            sSQL.AppendFormat("      FROM {0} As f ", dbFact_FacturasFijas)
            sSQL.AppendLine("      LEFT JOIN eclient As e On f.RFC=e.RFC AND e.NUM_DOC > 0")
            sSQL.AppendFormat("    WHERE f.NUM_DOC={0};", IDFacturaFija)
            sSQL.AppendLine("      Declare @INS_CVEENC AS FLOAT")
            ' The identity produced by the header insert becomes CVE_ENC on each detail row,
            ' linking the lines to the new header, while NUM_DOC repeats the folio.
            sSQL.AppendLine("      Select @INS_CVEENC = @@IDENTITY")
            sSQL.AppendFormat("      INSERT INTO {0}", LbPedidos_det)
            sSQL.AppendLine("      (CVE_BLOQ, CVE_ENC, NUM_DOC, FHA_ALTA, USUARIO, CONT_DET,")
            sSQL.AppendLine("      Clave, DefinicionDetal, Precio, Medida, Cantidad, preciounitario)")
            sSQL.AppendLine("      Select ")
            sSQL.AppendFormat("    465,@INS_CVEENC,@FOL_ACT, GETDATE(),'{0}', 1,", usuario)
            sSQL.AppendLine("      ClaveProducto, Descripcion, Importe, Medida, Cantidad, ValorUnitario")
            sSQL.AppendFormat("    FROM {0} As f WHERE NUM_DOC={1};", dbFact_FacturasFijas_det, IDFacturaFija)
            ' The folio is advanced only after both inserts. SELECT @FOL_ACT returns the value
            ' just used, and it is the batch's only result set.
            sSQL.AppendLine("      UPDATE dbCONF_BLOQ Set FOL_ACT = @FOL_ACT + 1 WHERE CVE_BLOQ =465;")
            sSQL.AppendLine("      Select @FOL_ACT;")
            sSQL.AppendLine("      COMMIT TRAN GPEDIDO;")
            sSQL.AppendLine("  END TRY")
            ' Any error rolls back both inserts and the folio update, and THROW passes the error
            ' on to the caller's Catch.
            sSQL.AppendLine("BEGIN CATCH")
            sSQL.AppendLine("  ROLLBACK TRAN GPEDIDO;")
            sSQL.AppendLine("  THROW;  ")
            sSQL.AppendLine("END CATCH")
            Dim ResultSet = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sSQL.ToString, ConnectionString)
            Dim Pedido As Integer = 0
            Integer.TryParse(ResultSet, Pedido)
            Resp = Pedido

        Catch ex As Exception
            Throw New Exception(String.Format("GeneratePedido: {0}", ex.Message))
        End Try
        Return Resp
    End Function
#End Region
End Class
