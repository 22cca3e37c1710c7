' Runs the database side of an import into book tables, using SqlHelper and SqlBulkCopy, mostly
' inside a transaction supplied by the caller. Replacing existing documents needs a fixed order on
' one connection: CreateTemporalTableExistingUUIDs, then InsertExistingUUIDsToTemporalTable, then
' DeleteExistingUUIDsOnOriginalTables, then DropTemporalTableExistingUUIDs, all sharing the
' session table #UUIDExistentes. The folio methods read or advance the fol_act counter in
' dbconf_bloq for a book, GetNextBookId predicts the next identity value, and BulkInsertTable
' copies a DataTable into its configured destination. The last two methods work on a plain
' connection: one creates a staging table and the other hands a table to SP_BulkInsertToTables.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer
    ''' <summary>
    ''' Keeps only a connection string; every statement runs on the transaction or connection passed
    ''' into each call, so callers decide the scope and lifetime.
    ''' </summary>
    Public Class CLS_ImportationDAL
        ''' <summary>
        ''' Read only by DeleteExistingUUIDsOnOriginalTables, to configure the CLS_MAESTRA
        ''' table-name lookup.
        ''' </summary>
        Private ReadOnly _connectionString As String

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' Doubles each single quote so the value can sit inside a T-SQL '...' literal, and turns
        ''' Nothing into an empty string; for example A'B becomes A''B.
        ''' </summary>
        Private Shared Function EscapeSql(value As String) As String
            Return If(value, String.Empty).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Creates #UUIDExistentes on the transaction's connection;
        ''' InsertExistingUUIDsToTemporalTable and DeleteExistingUUIDsOnOriginalTables read it
        ''' later, so it must run first on the same connection.
        ''' </summary>
        Public Sub CreateTemporalTableExistingUUIDs(ByRef transacConnection As SqlClient.SqlTransaction)
            Try
                SqlHelper.ExecuteDatatable($"CREATE TABLE #UUIDExistentes(NUM_DOC numeric (9, 0), UUID NVARCHAR(50))", transacConnection)
            Catch ex As Exception
                ' Every method in this class rethrows this way, keeping only the message behind a
                ' label; the original exception type and stack trace do not travel with the new
                ' exception.
                Throw New Exception($"CreateTemporalTableExistingUUIDs: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Expects #UUIDExistentes to be loaded already; deletes every row tied to a gMaestra
        ''' document whose UUID matches, walking from parent tables down to child tables in one SQL
        ''' batch.
        ''' </summary>
        Public Sub DeleteExistingUUIDsOnOriginalTables(ByRef transacConnection As SqlClient.SqlTransaction)
            Try
                ' Physical table names come from logical names; gComprobanteENC and
                ' ValesDeDespensa are each resolved twice, once as a header table and once as a
                ' detail table.
                Dim clsBookMaster = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = _connectionString}
                Dim TABLA_GMAESTRA = clsBookMaster.GetHeaderTableName("gMaestra")
                Dim TABLA_gComprobanteENC = clsBookMaster.GetHeaderTableName("gComprobanteENC")
                Dim TABLA_gComprobanteDET = clsBookMaster.GetDetailTableName("gComprobanteENC")
                Dim TABLA_ACUENTATERCEROS = clsBookMaster.GetHeaderTableName("ACuentaTerceros")
                Dim TABLA_GTRASLADOS = clsBookMaster.GetHeaderTableName("gTraslados")
                Dim TABLA_GRETENCIONES = clsBookMaster.GetHeaderTableName("gRetenciones")
                Dim TABLA_ComplementosPagosPago = clsBookMaster.GetHeaderTableName("ComplementosPagosPago")
                Dim TABLA_ComplementosPagosDoctoRelacionado = clsBookMaster.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                Dim TABLA_ComplementosPagosImpuestos = clsBookMaster.GetHeaderTableName("ComplementosPagosImpuestos")
                Dim TABLA_ComplementosPagosTraslado = clsBookMaster.GetHeaderTableName("ComplementosPagosTraslado")
                Dim TABLA_ComplementosPagosRetencion = clsBookMaster.GetHeaderTableName("ComplementosPagosRetencion")
                Dim TABLA_ComplementosPagosTotales = clsBookMaster.GetHeaderTableName("ComplementosPagosTotales")
                Dim TABLA_gRecibos = clsBookMaster.GetHeaderTableName("gRecibos")
                Dim TABLA_gComercioExterior = clsBookMaster.GetHeaderTableName("gComercioExterior")
                Dim TABLA_gComercioExteriorMercancia = clsBookMaster.GetHeaderTableName("gComercioExteriorMercancia")
                Dim TABLA_gMercanciaDescripcionEspecifica = clsBookMaster.GetHeaderTableName("gMercanciaDescripcionEspecifica")
                Dim TABLA_gImpuestoProducto = clsBookMaster.GetHeaderTableName("gImpuestoProducto")
                Dim TABLA_AddendaNumOrden = clsBookMaster.GetHeaderTableName("AddendaNumOrden")
                Dim TABLA_EstadoDeCuentaCombustible = clsBookMaster.GetHeaderTableName("EstadoDeCuentaCombustible")
                Dim TABLA_ValesDeDespensa = clsBookMaster.GetHeaderTableName("ValesDeDespensa")
                Dim TABLA_ValesDeDespensaDet = clsBookMaster.GetDetailTableName("ValesDeDespensa")
                Dim TABLA_TIPORELACIONDOCUMENTO = clsBookMaster.GetHeaderTableName("TipoRelacionCFDI")
                Dim TABLA_UUIDDOCUMENTORELACIONADO = clsBookMaster.GetHeaderTableName("UUIDRelacionadoCFDI")

                ' The whole script goes to the server as one batch so the temp tables created at
                ' its top are visible to every later statement; each #ID table captures parent
                ' keys before those parent rows are deleted, so child rows can still be found
                ' afterwards.
                Dim queryDelete As New System.Text.StringBuilder
                queryDelete.AppendLine("CREATE TABLE #UUIDSELIMINAR(NUM_DOC INT, UUID NVARCHAR(50))")
                queryDelete.AppendLine("CREATE TABLE #GCOMPENC (NUM_DOC INT , IDMAESTRA INT)")
                queryDelete.AppendLine("CREATE TABLE #GCOMPDET (NUM_DOC INT , IDDET INT)")
                queryDelete.AppendLine("CREATE TABLE #IDSPAGOS(NUM_DOC INT)")
                queryDelete.AppendLine("CREATE TABLE #IDCOMERCIO (NUM_DOC INT)")
                queryDelete.AppendLine("CREATE TABLE #IDCOMERCIOM (NUM_DOC INT)")
                queryDelete.AppendLine("CREATE TABLE #IDVALES(NUM_DOC INT)")
                queryDelete.AppendLine("CREATE TABLE #IDIMPUESTOS(NUM_DOC INT)")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--GMAESTRA")
                queryDelete.AppendLine("INSERT INTO #UUIDSELIMINAR")
                ' A prefix match: a gMaestra UUID qualifies when it begins with an existing UUID,
                ' so 'ABC' matches both 'ABC' and 'ABC-1'. COLLATE DATABASE_DEFAULT on both sides
                ' lets tempdb columns compare with database columns, and NUM_DOC > 0 leaves out
                ' zero or negative keys.
                queryDelete.AppendLine($"SELECT G.NUM_DOC, G.UUID FROM #UUIDEXISTENTES U INNER JOIN {TABLA_GMAESTRA} G ON G.UUID COLLATE DATABASE_DEFAULT LIKE U.UUID +'%' COLLATE DATABASE_DEFAULT WHERE G.NUM_DOC > 0")
                queryDelete.AppendLine("")
                ' Deleting gMaestra this early is possible because #UUIDSELIMINAR already holds
                ' the NUM_DOC values that every later step joins on.
                queryDelete.AppendLine($"DELETE G FROM {TABLA_GMAESTRA} G INNER JOIN #UUIDSELIMINAR U ON G.NUM_DOC = U.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--GCOMPROBANTEENC")
                queryDelete.AppendLine("INSERT INTO #GCOMPENC")
                ' Comprobante headers point at gMaestra through IDGMAESTRA; their own NUM_DOC is
                ' saved because detail rows and gRecibos link to it, not to gMaestra.
                queryDelete.AppendLine($"SELECT C.NUM_DOC, C.IDGMAESTRA FROM #UUIDSELIMINAR U INNER JOIN {TABLA_gComprobanteENC} C ON C.IDGMAESTRA = U.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE C FROM {TABLA_gComprobanteENC} C INNER JOIN #GCOMPENC GC ON GC.NUM_DOC = C.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--GCOMPROBANTEDET")
                queryDelete.AppendLine("INSERT INTO #GCOMPDET")
                ' Detail keys are captured before the delete below, because gImpuestoProducto
                ' links by IDDETALLE to IDDET and could not be found once the details are gone.
                queryDelete.AppendLine($"SELECT D.NUM_DOC, D.IDDET FROM #GCOMPENC GC INNER JOIN {TABLA_gComprobanteDET} D ON GC.NUM_DOC = D.NUM_DOC")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE D FROM {TABLA_gComprobanteDET} D INNER JOIN #GCOMPDET GC ON GC.NUM_DOC = D.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--gIMPUESTOPRODUCTO")
                queryDelete.AppendLine($"DELETE P FROM {TABLA_gImpuestoProducto} P INNER JOIN #GCOMPDET D ON D.IDDET = P.IDDETALLE WHERE P.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--gTRASLADOS")
                ' gTraslados and gRetenciones hang directly off gMaestra through IDCOMPROBANTE,
                ' not off the comprobante header.
                queryDelete.AppendLine($"DELETE C FROM {TABLA_GTRASLADOS} C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--gRETENCIONES")
                queryDelete.AppendLine($"DELETE C FROM {TABLA_GRETENCIONES} C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSPAGO")
                queryDelete.AppendLine("INSERT INTO #IDSPAGOS")
                ' Payment chain, three levels deep: pagos link to gMaestra by OPERACIONID; their
                ' NUM_DOC in #IDSPAGOS finds DoctoRelacionado and Impuestos rows; Impuestos
                ' NUM_DOC in #IDIMPUESTOS then finds Traslado and Retencion rows.
                queryDelete.AppendLine($"SELECT P.NUM_DOC FROM {TABLA_ComplementosPagosPago} P INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = P.OPERACIONID WHERE P.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE P FROM {TABLA_ComplementosPagosPago} P INNER JOIN #IDSPAGOS U ON U.NUM_DOC = P.NUM_DOC WHERE P.NUM_DOC >0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSDOCTORELACIONADO")
                queryDelete.AppendLine($"DELETE D FROM {TABLA_ComplementosPagosDoctoRelacionado} D INNER JOIN #IDSPAGOS U ON U.NUM_DOC = D.OPERACIONID WHERE D.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSIMPUESTOS")
                queryDelete.AppendLine("INSERT INTO #IDIMPUESTOS")
                queryDelete.AppendLine($"SELECT I.NUM_DOC FROM {TABLA_ComplementosPagosImpuestos} I INNER JOIN #IDSPAGOS P ON P.NUM_DOC = I.OPERACIONID WHERE I.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE I FROM {TABLA_ComplementosPagosImpuestos} I INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = I.NUM_DOC")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSTRASLADO")
                queryDelete.AppendLine($"DELETE T FROM {TABLA_ComplementosPagosTraslado} T INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = T.OPERACIONID")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSRETENCION")
                queryDelete.AppendLine($"DELETE R FROM {TABLA_ComplementosPagosRetencion} R INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = R.OPERACIONID")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMPLEMENTOSPAGOSTOTALES")
                ' Totales link to gMaestra directly, like pagos, rather than through a pago row.
                queryDelete.AppendLine($"DELETE D FROM {TABLA_ComplementosPagosTotales} D INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = D.OperacionId WHERE D.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--GRECIBOS")
                ' gRecibos link to the comprobante header NUM_DOC held in #GCOMPENC.
                queryDelete.AppendLine($"DELETE R FROM {TABLA_gRecibos} R INNER JOIN #GCOMPENC C ON C.NUM_DOC = R.COMPROBANTEID WHERE R.NUM_DOC >0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMERCIOEXTERIORS")
                queryDelete.AppendLine("INSERT INTO #IDCOMERCIO")
                ' Foreign-trade chain: gComercioExterior, then Mercancia, then
                ' DescripcionEspecifica, each level's keys saved before that level is deleted.
                queryDelete.AppendLine($"SELECT C.NUM_DOC FROM {TABLA_gComercioExterior} C INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = C.OPERACIONID WHERE C.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE C FROM {TABLA_gComercioExterior} C INNER JOIN #IDCOMERCIO U ON U.NUM_DOC = C.NUM_DOC")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--COMERCIOEXTERIORMERCANCIA")
                queryDelete.AppendLine("INSERT INTO #IDCOMERCIOM")
                queryDelete.AppendLine($"SELECT CM.NUM_DOC FROM {TABLA_gComercioExteriorMercancia} CM INNER JOIN #IDCOMERCIO IC ON IC.NUM_DOC = CM.OPERACIONID")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE CM FROM {TABLA_gComercioExteriorMercancia} CM INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = CM.NUM_DOC ")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--MERCANCIADESCRIPCIONESPECIFICA")
                queryDelete.AppendLine($"DELETE MD FROM {TABLA_gMercanciaDescripcionEspecifica} MD INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = MD.OPERACIONID")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--ADDENDANUMORDEN")
                ' These two tables have no numeric link, so they match on full UUID equality
                ' against the gMaestra UUID stored in #UUIDSELIMINAR, not against the shorter
                ' prefix in #UUIDExistentes.
                queryDelete.AppendLine($"DELETE AN FROM {TABLA_AddendaNumOrden} AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUID COLLATE DATABASE_DEFAULT")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--ESTADODECUENTACOMBUSTIBLE")
                queryDelete.AppendLine($"DELETE AN FROM {TABLA_EstadoDeCuentaCombustible} AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUID COLLATE DATABASE_DEFAULT")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--VALESDEDESPENSA")
                queryDelete.AppendLine("INSERT INTO #IDVALES")
                ' Vales headers match by UUID; their NUM_DOC is kept in #IDVALES so the detail
                ' rows can still be found after the headers are deleted on the next line.
                queryDelete.AppendLine($"SELECT V.NUM_DOC FROM {TABLA_ValesDeDespensa} V INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = V.UUID COLLATE DATABASE_DEFAULT WHERE V.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine($"DELETE V FROM {TABLA_ValesDeDespensa} V INNER JOIN #IDVALES IV ON IV.NUM_DOC = V.NUM_DOC")
                queryDelete.AppendLine($"DELETE DV FROM {TABLA_ValesDeDespensaDet} DV INNER JOIN #IDVALES IV ON IV.NUM_DOC = DV.NUM_DOC WHERE DV.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--ACUENTATERCEROS")
                ' Third-party rows link to gMaestra through MAESTRAID.
                queryDelete.AppendLine($"DELETE CT FROM {TABLA_ACUENTATERCEROS} CT INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = CT.MAESTRAID")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--TipoRelacionCFDI")
                ' Both related-document tables require the operation id and the master UUID to
                ' match together.
                queryDelete.AppendLine($"DELETE TRC FROM {TABLA_TIPORELACIONDOCUMENTO} TRC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = TRC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = TRC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE TRC.NUM_DOC > 0")
                queryDelete.AppendLine("")
                queryDelete.AppendLine("--UUIDRelacionadoCFDI")
                queryDelete.AppendLine($"DELETE URC FROM {TABLA_UUIDDOCUMENTORELACIONADO} URC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = URC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = URC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE URC.NUM_DOC > 0")
                queryDelete.AppendLine("")
                ' Drops only the temp tables this batch created; #UUIDExistentes stays for
                ' DropTemporalTableExistingUUIDs.
                queryDelete.AppendLine("DROP TABLE #GCOMPENC")
                queryDelete.AppendLine("DROP TABLE #GCOMPDET")
                queryDelete.AppendLine("DROP TABLE #IDSPAGOS")
                queryDelete.AppendLine("DROP TABLE #IDIMPUESTOS")
                queryDelete.AppendLine("DROP TABLE #IDCOMERCIO")
                queryDelete.AppendLine("DROP TABLE #IDCOMERCIOM")
                queryDelete.AppendLine("DROP TABLE #IDVALES")
                queryDelete.AppendLine("DROP TABLE #UUIDSELIMINAR")
                ' Runs under the caller's transaction, so all these deletes belong to whatever the
                ' caller commits or rolls back.
                SqlHelper.ExecuteDatatable(queryDelete.ToString, transacConnection)
            Catch ex As Exception
                Throw New Exception($"DeleteExistingUUIDsOnOriginalTables: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Copies every row of table into BookDestinoInterno under the caller's transaction. When
        ''' Detalle is Nothing, no mappings are added and SqlBulkCopy maps columns by ordinal
        ''' position; with Default options, triggers do not fire and constraints are not checked.
        ''' </summary>
        Public Sub BulkInsertTable(table As DataTable, importationSettings As CLS_FieldsImport_Info, sqlTransaction As SqlClient.SqlTransaction)
            Try
                ' Declaring bulkCopy As Object makes the member calls below late-bound, resolved
                ' at run time.
                Using bulkCopy As Object = New SqlClient.SqlBulkCopy(sqlTransaction.Connection, SqlClient.SqlBulkCopyOptions.Default, sqlTransaction)
                    bulkCopy.DestinationTableName = importationSettings.BookDestinoInterno
                    ' Each mapping pairs a source column name with a destination column name; the
                    ' null-conditional skips the loop when Detalle is Nothing.
                    importationSettings.Detalle?.ForEach(Function(config) bulkCopy.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino))
                    ' SqlBulkCopy timeouts are in seconds, so 9999 allows about two and
                    ' three-quarter hours.
                    bulkCopy.BulkCopyTimeout = 9999
                    bulkCopy.WriteToServer(table)
                End Using
            Catch ex As Exception
                Throw New Exception($"SQLBulkInsert: {ex.Message}")
            End Try
        End Sub


        Public Function GetFolioOnly(BookName As String, transaction As SqlClient.SqlTransaction) As Integer
            Dim NewFolio As Integer = 0
            Try
                ' The inner BEGIN/COMMIT TRAN nests inside the caller's transaction; in SQL Server
                ' a nested COMMIT only lowers @@TRANCOUNT, so the outer transaction still decides
                ' the outcome.
                Dim value As Object = SqlHelper.ExecuteScalar("begin tran 
                   declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq where des_bloq = '" + EscapeSql(BookName) + "' and estatus = 'A' 
                   select @fol 
                   commit tran", transaction.Connection, transaction)
                If Not IsNothing(value) AndAlso Not IsDBNull(value) Then
                    NewFolio = CInt(value)
                Else
                    NewFolio = 0
                End If
            Catch ex As Exception
                Throw New Exception($"GetFolioOnly: {ex.Message}")
            End Try
            Return NewFolio
        End Function


        ''' <summary>
        ''' IDENT_CURRENT gives the last identity value generated for the table in any session, and
        ''' adding 1 predicts the next one; for example, 41 yields 42. A NULL result, such as for an
        ''' unknown table, yields 1.
        ''' </summary>
        Public Function GetNextBookId(BookName As String, transacConnection As SqlClient.SqlTransaction) As Integer
            Try
                Dim result As Object = SqlHelper.ExecuteScalar($"SELECT IDENT_CURRENT ('{EscapeSql(BookName)}') AS Current_Identity;", transacConnection.Connection, transacConnection)
                If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                    Return Convert.ToInt32(result) + 1
                End If
                Return 1
            Catch ex As Exception
                Throw New Exception($"GetNextId: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Loads rows into #UUIDExistentes, which CreateTemporalTableExistingUUIDs must already
        ''' have created on this connection. No mappings are set, so columns go by position: the
        ''' first to NUM_DOC and the second to UUID.
        ''' </summary>
        Public Sub InsertExistingUUIDsToTemporalTable(dtUUIDsExistentes As DataTable, transacConnection As SqlClient.SqlTransaction)
            Try
                Using bulkCopy As Object = New SqlClient.SqlBulkCopy(transacConnection.Connection, SqlClient.SqlBulkCopyOptions.Default, transacConnection)
                    bulkCopy.DestinationTableName = "#UUIDExistentes"
                    bulkCopy.BulkCopyTimeout = 9999
                    bulkCopy.WriteToServer(dtUUIDsExistentes)
                End Using
            Catch ex As Exception
                Throw New Exception($"InsertExistingUUIDsToSqlTable: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Fills IDDETALLE on headerTableName rows that are still 0 from the detail row with the
        ''' same CLAVEGUIDDET; for example, a row with key g and IDDETALLE 0 takes IDDET 57 from
        ''' detail g. Rows already set are left alone, so the details must be inserted before this
        ''' runs.
        ''' </summary>
        Public Sub UpdateIdDetail(comprobanteDetTableName As String, headerTableName As String, transacConnection As SqlClient.SqlTransaction)
            Try
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine($"UPDATE P SET P.IDDETALLE = C.IDDET FROM {headerTableName} P")
                sb.AppendLine($"INNER JOIN {comprobanteDetTableName} C ON P.CLAVEGUIDDET =  C.CLAVEGUIDDET")
                sb.AppendLine($"WHERE P.IDDETALLE = 0;")
                SqlHelper.ExecuteDatatable(sb.ToString, transacConnection)
            Catch ex As Exception
                Throw New Exception($"UpdateIdDetail: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Reserves a block of numdoc folios: it reads fol_act under UPDLOCK, HOLDLOCK, adds numdoc
        ''' and returns the old value. With fol_act 100 and numdoc 5, it returns 100 and leaves 105.
        ''' If no active row exists, CInt of the NULL result throws and is rethrown below.
        ''' </summary>
        Public Function UpdateFolioNumber(BookName As String, numdoc As Integer, transaction As SqlClient.SqlTransaction) As Integer
            Try
                ' The locks are held until the caller's transaction ends, so a concurrent caller
                ' cannot read the same fol_act before this update lands.
                Return CInt(SqlHelper.ExecuteScalar("begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq WITH (UPDLOCK, HOLDLOCK) where des_bloq = '" + EscapeSql(BookName) + "' and estatus = 'A' 
                   update dbconf_bloq set fol_act = (fol_act + " + numdoc.ToString + ") where des_bloq = '" + EscapeSql(BookName) + "' and estatus = 'A' select @fol commit tran", transaction.Connection, transaction))
            Catch ex As Exception
                Throw New Exception($"UpdateFolioNumber: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Must run on the connection that created #UUIDExistentes, after
        ''' DeleteExistingUUIDsOnOriginalTables has used it.
        ''' </summary>
        Public Sub DropTemporalTableExistingUUIDs(ByRef transacConnection As SqlClient.SqlTransaction)
            Try
                SqlHelper.ExecuteDatatable($"DROP TABLE #UUIDExistentes", transacConnection)
            Catch ex As Exception
                Throw New Exception($"DropTemporalTableExistingUUIDs: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Creates a table in the dbo schema, not a # session table, on the given connection
        ''' outside any transaction. Each FieldsList entry must be a full column definition, such as
        ''' "A INT", because the entries are joined with commas; an empty list gives "()" and the
        ''' statement fails.
        ''' </summary>
        Public Sub CreateTemporalTable(FieldsList As List(Of String), TableNameTemp As String, connection As SqlClient.SqlConnection)
            Try
                ' Doubling ']' keeps the table name inside its brackets.
                Dim query = $"CREATE TABLE [dbo].[{If(TableNameTemp, String.Empty).Replace("]", "]]")}] ({String.Join(",", FieldsList)});"
                SqlHelper.ExecuteNonQuery(query, connection, Nothing, 0)
            Catch ex As Exception
                Throw New Exception($"CreateTemporalTable: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Calls SP_BulkInsertToTables with the current user's initials, the staging table name and
        ''' the Book, Fields, FieldsKey and Overwrite values from configurationRow, and returns its
        ''' result set. The string arguments are escaped and quoted; Overwrite is written unquoted,
        ''' so its text form must already be a valid T-SQL value such as 0 or 1.
        ''' </summary>
        Public Function ExecuteStoreProcedureBulkInsertToTables(temporalTableName As String, configurationRow As DataRow, connection As SqlClient.SqlConnection) As DataTable
            Try
                Return SqlHelper.ExecuteDatatable($"EXEC [dbo].[SP_BulkInsertToTables] '{EscapeSql([GLOBAL].gUsuario.Iniciales)}', '{EscapeSql(temporalTableName)}', '{EscapeSql(configurationRow("Book").ToString)}', '{EscapeSql(configurationRow("Fields").ToString)}', '{EscapeSql(configurationRow("FieldsKey").ToString)}', {configurationRow("Overwrite")}", connection)
            Catch ex As Exception
                Throw New Exception($"ExecuteStoreProcedureBulkInsertToTables: {ex.Message}")
            End Try
        End Function

    End Class
End Namespace
