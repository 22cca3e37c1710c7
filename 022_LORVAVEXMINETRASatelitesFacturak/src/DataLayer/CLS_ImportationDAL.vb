' Imports a batch of data into the database and clears out earlier imports of the same UUIDs
' first. The caller's UUIDs go into the session temp table #UUIDExistentes through
' CreateTemporalTableExistingUUIDs and then InsertExistingUUIDsToTemporalTable.
' DeleteExistingUUIDsOnOriginalTables then removes every matching master row and its dependent
' rows, and DropTemporalTableExistingUUIDs removes the temp table. All four calls must share one
' transaction, because a # table exists only on the connection that created it. The other methods
' bulk copy rows into a destination book, read or advance folio counters in dbconf_bloq, predict
' identity values, link detail ids, and hand off to SP_BulkInsertToTables.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer
''' <summary>
''' Each catch block throws a new Exception that keeps only the original message, with the method's
''' label in front, so callers see a plain Exception whatever failed.
''' </summary>
Public Class CLS_ImportationDAL

    ''' <summary>
    ''' Used only to build the CLS_MAESTRA that resolves table names in
    ''' DeleteExistingUUIDsOnOriginalTables; every SQL statement runs on the transaction or
    ''' connection passed in.
    ''' </summary>
    Private ReadOnly _connectionString As String

    Public Sub New(ByVal connectionString As String)
        _connectionString = connectionString
    End Sub

    ''' <summary>
    ''' Must run before InsertExistingUUIDsToTemporalTable and DeleteExistingUUIDsOnOriginalTables,
    ''' on the same transaction's connection, since both refer to #UUIDExistentes by name.
    ''' </summary>
    Public Sub CreateTemporalTableExistingUUIDs(ByRef transacConnection As SqlClient.SqlTransaction)
        Dim sQuery As String
        Try
            ' Column order matters: the bulk copy into this table sets no column mappings, so the
            ' source DataTable's first column feeds NUM_DOC and its second feeds UUID.
            sQuery = $"CREATE TABLE #UUIDExistentes(NUM_DOC numeric (9, 0), UUID NVARCHAR(50))"
            SqlHelper.ExecuteDatatable(sQuery, transacConnection)
        Catch ex As Exception
            Throw New Exception($"CreateTemporalTableExistingUUIDs: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a single T-SQL batch that deletes, table by table, every row tied to a master record
    ''' whose UUID matches one in #UUIDExistentes, and runs it once inside the caller's transaction.
    ''' </summary>
    Public Sub DeleteExistingUUIDsOnOriginalTables(ByRef transacConnection As SqlClient.SqlTransaction)
        Try
            Dim bom As New CLS_MAESTRA With {
                .ConnectionString = _connectionString
            }
            ' Physical table names are looked up from logical keys through CLS_MAESTRA, so the
            ' same script works whatever each book is called in this database.
            Dim gMaestraTableName = bom.GetHeaderTableName("gMaestra")
            Dim gComprobanteENCTableName = bom.GetHeaderTableName("gComprobanteENC")
            ' The detail table is resolved from the same key as the header ("gComprobanteENC"),
            ' but through GetDetailTableName.
            Dim gComprobanteDETTableName = bom.GetDetailTableName("gComprobanteENC")

            Dim ACuentaTercerosTableName = bom.GetHeaderTableName("ACuentaTerceros")
            Dim gTrasladosTableName = bom.GetHeaderTableName("gTraslados")
            Dim gRetencionesTableName = bom.GetHeaderTableName("gRetenciones")
            Dim ComplementosPagosPagoTableName = bom.GetHeaderTableName("ComplementosPagosPago")
            Dim ComplementosPagosDoctoRelacionadoTableName = bom.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
            Dim ComplementosPagosImpuestosTableName = bom.GetHeaderTableName("ComplementosPagosImpuestos")
            Dim ComplementosPagosTrasladoTableName = bom.GetHeaderTableName("ComplementosPagosTraslado")
            Dim ComplementosPagosRetencionTableName = bom.GetHeaderTableName("ComplementosPagosRetencion")
            Dim ComplementosPagosTotalesTableName = bom.GetHeaderTableName("ComplementosPagosTotales")
            Dim gRecibosTableName = bom.GetHeaderTableName("gRecibos")
            Dim gComercioExteriorTableName = bom.GetHeaderTableName("gComercioExterior")
            Dim ComercioExteriorMercanciasTableName = bom.GetHeaderTableName("gComercioExteriorMercancia")
            Dim gMercanciaDescripcionEspecificaTableName = bom.GetHeaderTableName("gMercanciaDescripcionEspecifica")
            Dim gImpuestoProductoTableName = bom.GetHeaderTableName("gImpuestoProducto")
            Dim AddendaNumOrdenTableName = bom.GetHeaderTableName("AddendaNumOrden")
            Dim EstadoDeCuentaCombustibleTableName = bom.GetHeaderTableName("EstadoDeCuentaCombustible")
            Dim ValesDeDespensaTableName = bom.GetHeaderTableName("ValesDeDespensa")
            Dim ValesDeDespensaDetailTableName = bom.GetDetailTableName("ValesDeDespensa")
            Dim TipoRelacionCFDITable = bom.GetHeaderTableName("TipoRelacionCFDI")
            Dim UUIDRelacionadoCFDITable = bom.GetHeaderTableName("UUIDRelacionadoCFDI")

            Dim stbUUIDs As New Text.StringBuilder()

            ' Each work table stores the ids of one level before that level is deleted. The next
            ' level joins on those stored ids, and a join against the real table after its delete
            ' would find nothing.
            stbUUIDs.AppendLine($"CREATE TABLE #UUIDSELIMINAR(NUM_DOC INT, UUID NVARCHAR(50))")
            stbUUIDs.AppendLine($"CREATE TABLE #GCOMPENC (NUM_DOC INT , IDMAESTRA INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #GCOMPDET (NUM_DOC INT , IDDET INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #IDSPAGOS(NUM_DOC INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #IDCOMERCIO (NUM_DOC INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #IDCOMERCIOM (NUM_DOC INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #IDVALES(NUM_DOC INT)")
            stbUUIDs.AppendLine($"CREATE TABLE #IDIMPUESTOS(NUM_DOC INT)")
            stbUUIDs.AppendLine($"")

            '=====================================================================
            '1)	GMAESTRA 
            '=====================================================================

            stbUUIDs.AppendLine($"--GMAESTRA")
            stbUUIDs.AppendLine($"INSERT INTO #UUIDSELIMINAR")
            ' A prefix match: a stored UUID such as 'ABC-1-X' is caught by an incoming 'ABC-1'.
            ' COLLATE DATABASE_DEFAULT is needed because # tables take tempdb's collation, and
            ' comparing them with database columns could raise a collation conflict. The stored
            ' G.UUID, not the incoming value, is what is saved for the later exact UUID joins.
            stbUUIDs.AppendLine($"SELECT G.NUM_DOC, G.UUID FROM #UUIDEXISTENTES U INNER JOIN {gMaestraTableName} G ON G.UUID COLLATE DATABASE_DEFAULT LIKE U.UUID +'%' COLLATE DATABASE_DEFAULT WHERE G.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")

            ' The master rows are deleted only after #UUIDSELIMINAR is filled. From here on, every
            ' later step reaches the master ids through that table.
            stbUUIDs.AppendLine($"DELETE G FROM {gMaestraTableName} G INNER JOIN #UUIDSELIMINAR U ON G.NUM_DOC = U.NUM_DOC ")
            stbUUIDs.AppendLine($"")

            '=====================================================================
            '2)	GCOMPROBANTEENC, GCOMPROBANTEDET 
            '=====================================================================
            stbUUIDs.AppendLine($"--GCOMPROBANTEENC")
            stbUUIDs.AppendLine($"INSERT INTO #GCOMPENC")
            ' Comprobante headers point at the master through IDGMAESTRA. Their own NUM_DOC is
            ' kept because the detail and receipt tables join on it.
            stbUUIDs.AppendLine($"SELECT C.NUM_DOC, C.IDGMAESTRA FROM #UUIDSELIMINAR U INNER JOIN {gComprobanteENCTableName} C ON C.IDGMAESTRA = U.NUM_DOC ")
            stbUUIDs.AppendLine($"")

            stbUUIDs.AppendLine($"DELETE C FROM {gComprobanteENCTableName} C INNER JOIN #GCOMPENC GC ON GC.NUM_DOC = C.NUM_DOC ")
            stbUUIDs.AppendLine($"")

            stbUUIDs.AppendLine($"--GCOMPROBANTEDET")
            stbUUIDs.AppendLine($"INSERT INTO #GCOMPDET")
            ' IDDET is kept alongside the header id because gImpuestoProducto links to detail rows
            ' by IDDETALLE, not by NUM_DOC.
            stbUUIDs.AppendLine($"SELECT D.NUM_DOC, D.IDDET FROM #GCOMPENC GC INNER JOIN {gComprobanteDETTableName} D ON GC.NUM_DOC = D.NUM_DOC")
            stbUUIDs.AppendLine($"")

            stbUUIDs.AppendLine($"DELETE D FROM {gComprobanteDETTableName} D INNER JOIN #GCOMPDET GC ON GC.NUM_DOC = D.NUM_DOC ")
            stbUUIDs.AppendLine($"")

            stbUUIDs.AppendLine($"--gIMPUESTOPRODUCTO")
            ' This runs after the detail delete but still works, because the detail ids were
            ' copied into #GCOMPDET first.
            stbUUIDs.AppendLine($"DELETE P FROM {gImpuestoProductoTableName} P INNER JOIN #GCOMPDET D ON D.IDDET = P.IDDETALLE WHERE P.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")

            '=====================================================================
            stbUUIDs.AppendLine($"--gTRASLADOS")
            ' Transfer and withholding rows join on IDCOMPROBANTE against the master NUM_DOC from
            ' #UUIDSELIMINAR, not against the comprobante header ids in #GCOMPENC.
            stbUUIDs.AppendLine($"DELETE C FROM {gTrasladosTableName} C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--gRETENCIONES")
            stbUUIDs.AppendLine($"DELETE C FROM {gRetencionesTableName} C INNER JOIN #UUIDSELIMINAR U ON C.IDCOMPROBANTE = U.NUM_DOC ")
            stbUUIDs.AppendLine($"")
            '=====================================================================
            '3)	COMPLEMENTOSPAGOSPAGO, COMPLEMENTOSPAGOSDOCTORELACIONADO, 
            '       COMPLEMENTOSPAGOSIMPUESTOS, COMPLEMENTOSPAGOSTRASLADO, 
            '       COMPLEMENTOSPAGOSRETENCION, COMPLEMENTOSPAGOSTOTALES
            '=====================================================================
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSPAGO")
            stbUUIDs.AppendLine($"INSERT INTO #IDSPAGOS")
            ' Payments hang off the master through OPERACIONID. Their own NUM_DOC values go into
            ' #IDSPAGOS so the related-document and tax tables below can reach them.
            stbUUIDs.AppendLine($"SELECT P.NUM_DOC FROM {ComplementosPagosPagoTableName} P INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = P.OPERACIONID WHERE P.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"DELETE P FROM {ComplementosPagosPagoTableName} P INNER JOIN #IDSPAGOS U ON U.NUM_DOC = P.NUM_DOC WHERE P.NUM_DOC >0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSDOCTORELACIONADO")
            ' Related documents are one level down: their OPERACIONID is the payment's NUM_DOC,
            ' not the master's.
            stbUUIDs.AppendLine($"DELETE D FROM {ComplementosPagosDoctoRelacionadoTableName} D INNER JOIN #IDSPAGOS U ON U.NUM_DOC = D.OPERACIONID WHERE D.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSIMPUESTOS")
            stbUUIDs.AppendLine($"INSERT INTO #IDIMPUESTOS")
            ' Payment taxes are collected before deletion because the traslado and retención rows
            ' at the next level point at the tax row's NUM_DOC.
            stbUUIDs.AppendLine($"SELECT I.NUM_DOC FROM {ComplementosPagosImpuestosTableName} I INNER JOIN #IDSPAGOS P ON P.NUM_DOC = I.OPERACIONID WHERE I.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"DELETE I FROM {ComplementosPagosImpuestosTableName} I INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = I.NUM_DOC")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSTRASLADO")
            stbUUIDs.AppendLine($"DELETE T FROM {ComplementosPagosTrasladoTableName} T INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = T.OPERACIONID")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSRETENCION")
            stbUUIDs.AppendLine($"DELETE R FROM {ComplementosPagosRetencionTableName} R INNER JOIN #IDIMPUESTOS IMP ON IMP.NUM_DOC = R.OPERACIONID")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMPLEMENTOSPAGOSTOTALES")
            ' Payment totals skip the payment level and join straight to the master id.
            stbUUIDs.AppendLine($"DELETE D FROM {ComplementosPagosTotalesTableName} D INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = D.OperacionId WHERE D.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            '=====================================================================
            '4)	GRECIBOS 
            '=====================================================================


            stbUUIDs.AppendLine($"--GRECIBOS")
            ' Receipts join on COMPROBANTEID against the comprobante header ids captured in
            ' #GCOMPENC.
            stbUUIDs.AppendLine($"DELETE R FROM {gRecibosTableName} R INNER JOIN #GCOMPENC C ON C.NUM_DOC = R.COMPROBANTEID WHERE R.NUM_DOC >0")
            stbUUIDs.AppendLine($"")
            '=====================================================================
            '5) COMERCIOEXTERIORS, COMERCIOEXTERIORMERCANCIA, MERCANCIADESCRIPCIONESPECIFICA 
            '=====================================================================
            stbUUIDs.AppendLine($"--COMERCIOEXTERIORS")
            stbUUIDs.AppendLine($"INSERT INTO #IDCOMERCIO")
            ' Foreign trade is a three-level chain: the header is tied to the master, goods are
            ' tied to the header, and specific descriptions are tied to the goods. Each level's
            ' ids are captured before its delete.
            stbUUIDs.AppendLine($"SELECT C.NUM_DOC FROM {gComercioExteriorTableName} C INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = C.OPERACIONID WHERE C.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"DELETE C FROM {gComercioExteriorTableName} C INNER JOIN #IDCOMERCIO U ON U.NUM_DOC = C.NUM_DOC")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--COMERCIOEXTERIORMERCANCIA")
            stbUUIDs.AppendLine($"INSERT INTO #IDCOMERCIOM")
            stbUUIDs.AppendLine($"SELECT CM.NUM_DOC FROM {ComercioExteriorMercanciasTableName} CM INNER JOIN #IDCOMERCIO IC ON IC.NUM_DOC = CM.OPERACIONID")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"DELETE CM FROM {ComercioExteriorMercanciasTableName} CM INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = CM.NUM_DOC ")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--MERCANCIADESCRIPCIONESPECIFICA")
            stbUUIDs.AppendLine($"DELETE MD FROM {gMercanciaDescripcionEspecificaTableName} MD INNER JOIN #IDCOMERCIOM IC ON IC.NUM_DOC = MD.OPERACIONID")
            stbUUIDs.AppendLine($"")
            '=====================================================================
            '6) ADDENDANUMORDEN 
            '=====================================================================
            stbUUIDs.AppendLine($"--ADDENDANUMORDEN")
            ' An exact UUID match here, not a prefix match. Because #UUIDSELIMINAR holds the
            ' stored master UUID, an addenda row matches only when it carries that same full
            ' value.
            stbUUIDs.AppendLine($"DELETE AN FROM {AddendaNumOrdenTableName} AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUID COLLATE DATABASE_DEFAULT")
            stbUUIDs.AppendLine($"")
            '=====================================================================
            '7) ESTADODECUENTACOMBUSTIBLE, VALESDEDESPENSA, VALESDEDESPENSADET 
            '=====================================================================
            stbUUIDs.AppendLine($"--ESTADODECUENTACOMBUSTIBLE")
            stbUUIDs.AppendLine($"DELETE AN FROM {EstadoDeCuentaCombustibleTableName} AN INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = AN.UUID COLLATE DATABASE_DEFAULT")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--VALESDEDESPENSA")
            stbUUIDs.AppendLine($"INSERT INTO #IDVALES")
            ' Voucher headers are matched by UUID. Their ids are saved first so that the detail
            ' rows can still be found after the headers are gone.
            stbUUIDs.AppendLine($"SELECT V.NUM_DOC FROM {ValesDeDespensaTableName} V INNER JOIN #UUIDSELIMINAR U ON U.UUID COLLATE DATABASE_DEFAULT = V.UUID COLLATE DATABASE_DEFAULT WHERE V.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")

            stbUUIDs.AppendLine($"DELETE V FROM {ValesDeDespensaTableName} V INNER JOIN #IDVALES IV ON IV.NUM_DOC = V.NUM_DOC")
            ' Deleting the detail after the header is safe only because the join uses #IDVALES,
            ' which still holds the header ids.
            stbUUIDs.AppendLine($"DELETE DV FROM {ValesDeDespensaDetailTableName} DV INNER JOIN #IDVALES IV ON IV.NUM_DOC = DV.NUM_DOC WHERE DV.NUM_DOC > 0")

            stbUUIDs.AppendLine($"")
            '=====================================================================
            '11) ACUENTATERCEROS 
            '=====================================================================
            stbUUIDs.AppendLine($"--ACUENTATERCEROS")
            ' Third-party rows are linked by MAESTRAID to the master NUM_DOC.
            stbUUIDs.AppendLine($"DELETE CT FROM {ACuentaTercerosTableName} CT INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = CT.MAESTRAID")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--TipoRelacionCFDI")
            ' Both CFDI relation tables require the master id and the master UUID to match
            ' together, so a row that shares the id but has a different UUIDMaestra is kept.
            stbUUIDs.AppendLine($"DELETE TRC FROM {TipoRelacionCFDITable} TRC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = TRC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = TRC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE TRC.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")
            stbUUIDs.AppendLine($"--UUIDRelacionadoCFDI")
            stbUUIDs.AppendLine($"DELETE URC FROM {UUIDRelacionadoCFDITable} URC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = URC.IdOperacion AND U.UUID COLLATE DATABASE_DEFAULT = URC.UUIDMaestra COLLATE DATABASE_DEFAULT WHERE URC.NUM_DOC > 0")
            stbUUIDs.AppendLine($"")

            ' Only the work tables created in this batch are dropped. #UUIDExistentes stays until
            ' DropTemporalTableExistingUUIDs is called.
            stbUUIDs.AppendLine($"DROP TABLE #GCOMPENC")
            stbUUIDs.AppendLine($"DROP TABLE #GCOMPDET")
            stbUUIDs.AppendLine($"DROP TABLE #IDSPAGOS")
            stbUUIDs.AppendLine($"DROP TABLE #IDIMPUESTOS")
            stbUUIDs.AppendLine($"DROP TABLE #IDCOMERCIO")
            stbUUIDs.AppendLine($"DROP TABLE #IDCOMERCIOM")
            stbUUIDs.AppendLine($"DROP TABLE #IDVALES")
            stbUUIDs.AppendLine($"DROP TABLE #UUIDSELIMINAR")
            ' The whole script is sent in one round trip inside the caller's transaction, so
            ' rolling back that transaction restores every deleted row.
            SqlHelper.ExecuteDatatable(stbUUIDs.ToString, transacConnection)

        Catch ex As Exception
            Throw New Exception($"DeleteExistingUUIDsOnOriginalTables: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the DataTable into the book named by BookDestinoInterno, on the transaction's own
    ''' connection. Each Detalle entry maps CampoOrigen to CampoDestino. When Detalle is Nothing, no
    ''' mappings are added and columns are matched by position.
    ''' </summary>
    Public Sub BulkInsertTable(ByVal table As DataTable, ByVal importationSettings As CLS_FieldsImport_Info, ByVal sqlTransaction As SqlClient.SqlTransaction)
        Try
            Using sqlBulk As New SqlClient.SqlBulkCopy(sqlTransaction.Connection, SqlClient.SqlBulkCopyOptions.Default, sqlTransaction)
                sqlBulk.DestinationTableName = importationSettings.BookDestinoInterno
                importationSettings.Detalle?.ForEach(Sub(config) sqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino))
                ' The timeout is in seconds, so large imports can run for close to three hours
                ' before the copy is aborted.
                sqlBulk.BulkCopyTimeout = 9999
                sqlBulk.WriteToServer(table)
            End Using
        Catch ex As Exception
            Throw New Exception($"SQLBulkInsert: {ex.Message}")
        End Try
    End Sub

    Public Function GetFolioOnly(ByVal BookName As String, ByVal transaction As SqlClient.SqlTransaction) As Integer
        Dim sQuery As String
        Dim folio As Integer = 0
        Dim nextFoio As Object
        Try
            ' The inner BEGIN/COMMIT nests inside the caller's transaction. In SQL Server a nested
            ' COMMIT only lowers @@TRANCOUNT, so nothing is made permanent until the outer
            ' transaction commits.
            sQuery = "begin tran 
                   declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq where des_bloq = '" & Replace(BookName, "'", "''") & "' and estatus = 'A' 
                   select @fol 
                   commit tran"
            nextFoio = SqlHelper.ExecuteScalar(sQuery, transaction.Connection, transaction)
            If Not IsNothing(nextFoio) AndAlso Not IsDBNull(nextFoio) Then
                folio = CType(nextFoio, Integer)
            Else
                folio = 0
            End If
        Catch ex As Exception
            Throw New Exception($"GetFolioOnly: {ex.Message}")
        End Try
        Return folio
    End Function

    ''' <summary>
    ''' Predicts the next identity value for BookName by adding 1 to IDENT_CURRENT. For example, a
    ''' last generated value of 41 returns 42.
    ''' </summary>
    Public Function GetNextBookId(ByVal BookName As String, ByVal transacConnection As SqlClient.SqlTransaction) As Integer
        Try
            Dim query = $"SELECT IDENT_CURRENT ('{Replace(BookName, "'", "''")}') AS Current_Identity;"
            Dim nextId = SqlHelper.ExecuteScalar(query, transacConnection.Connection, transacConnection)

            ' IDENT_CURRENT yields NULL when the name is not a table with an identity column, and
            ' in that case the method returns 1.
            If nextId Is Nothing OrElse IsDBNull(nextId) Then
                Return 1
            Else
                Return Convert.ToInt32(nextId) + 1
            End If
        Catch ex As Exception
            Throw New Exception($"GetNextId: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Fills #UUIDExistentes, so it must follow CreateTemporalTableExistingUUIDs on the same
    ''' transaction. Columns are copied by position, with NUM_DOC first and UUID second.
    ''' </summary>
    Public Sub InsertExistingUUIDsToTemporalTable(ByVal dtUUIDsExistentes As DataTable, ByVal transacConnection As SqlClient.SqlTransaction)
        Try
            Using sqlBulk As New SqlClient.SqlBulkCopy(transacConnection.Connection, SqlClient.SqlBulkCopyOptions.Default, transacConnection)
                sqlBulk.DestinationTableName = "#UUIDExistentes"
                sqlBulk.BulkCopyTimeout = 9999
                sqlBulk.WriteToServer(dtUUIDsExistentes)
            End Using
        Catch ex As Exception
            Throw New Exception($"InsertExistingUUIDsToSqlTable: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Fills IDDETALLE in the table passed as headerTableName from the IDDET of the detail row
    ''' sharing its CLAVEGUIDDET. Only rows still at 0 are touched, so running it again leaves rows
    ''' that are already linked unchanged.
    ''' </summary>
    Public Sub UpdateIdDetail(ByVal comprobanteDetTableName As String, ByVal headerTableName As String, ByVal transacConnection As SqlClient.SqlTransaction)
        Try
            Dim DT As DataTable
            Dim sSQL As New Text.StringBuilder
            sSQL.AppendLine($"UPDATE P SET P.IDDETALLE = C.IDDET FROM {headerTableName} P")
            sSQL.AppendLine($"INNER JOIN {comprobanteDetTableName} C ON P.CLAVEGUIDDET =  C.CLAVEGUIDDET")
            sSQL.AppendLine($"WHERE P.IDDETALLE = 0;")
            DT = SqlHelper.ExecuteDatatable(sSQL.ToString(), transacConnection)

        Catch ex As Exception
            Throw New Exception($"UpdateIdDetail: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Reserves numdoc folios in one step and returns fol_act as it was before the increment. For
    ''' example, with fol_act 100 and numdoc 5, the call returns 100 and leaves 105 stored.
    ''' </summary>
    Public Function UpdateFolioNumber(ByVal BookName As String, ByVal numdoc As Integer, ByVal transaction As SqlClient.SqlTransaction) As Integer
        Dim sQuery As String
        Dim folio As Integer
        Dim nextFoio As Object
        Try
            ' UPDLOCK with HOLDLOCK keeps the counter row locked from the read until the update.
            ' Two concurrent imports therefore cannot read the same starting folio.
            sQuery = "begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq WITH (UPDLOCK, HOLDLOCK) where des_bloq = '" & Replace(BookName, "'", "''") & "' and estatus = 'A' 
                   update dbconf_bloq set fol_act = (fol_act + " & numdoc.ToString & ") where des_bloq = '" & Replace(BookName, "'", "''") & "' and estatus = 'A' select @fol commit tran"
            nextFoio = SqlHelper.ExecuteScalar(sQuery, transaction.Connection, transaction)
            ' When no active row exists, @fol is NULL. The cast from DBNull then throws, and the
            ' caller sees it as an UpdateFolioNumber error.
            folio = CType(nextFoio, Integer)
        Catch ex As Exception
            Throw New Exception($"UpdateFolioNumber: {ex.Message}")
        End Try
        Return folio
    End Function

    ''' <summary>
    ''' Ends the life of #UUIDExistentes. It belongs after DeleteExistingUUIDsOnOriginalTables on
    ''' the same connection.
    ''' </summary>
    Public Sub DropTemporalTableExistingUUIDs(ByRef transacConnection As SqlClient.SqlTransaction)
        Dim sQuery As String
        Try
            sQuery = $"DROP TABLE #UUIDExistentes"
            SqlHelper.ExecuteDatatable(sQuery, transacConnection)
        Catch ex As Exception
            Throw New Exception($"DropTemporalTableExistingUUIDs: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a permanent table in the dbo schema, not a # temp table, so it outlives the
    ''' connection. Each FieldsList entry must be a complete column definition such as "Name
    ''' NVARCHAR(50)", because the entries are joined with commas exactly as given.
    ''' </summary>
    Public Sub CreateTemporalTable(ByVal FieldsList As List(Of String), ByVal TableNameTemp As String, ByVal connection As SqlClient.SqlConnection)
        Dim sQuery As String
        Dim Columnas As String = String.Join(",", FieldsList)
        Try
            ' The name is wrapped in brackets, so TableNameTemp may contain spaces but must not
            ' contain a closing bracket.
            sQuery = $"CREATE TABLE [dbo].[{TableNameTemp}] ({Columnas});"
            SqlHelper.ExecuteNonQuery(sQuery, connection, Nothing, 0)
        Catch ex As Exception
            Throw New Exception($"CreateTemporalTable: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Runs SP_BulkInsertToTables with the current user's initials, the staging table name, and the
    ''' Book, Fields, FieldsKey and Overwrite columns of configurationRow. It returns whatever
    ''' result set the procedure produces.
    ''' </summary>
    Public Function ExecuteStoreProcedureBulkInsertToTables(ByVal temporalTableName As String, ByVal configurationRow As DataRow, ByVal connection As SqlClient.SqlConnection) As DataTable
        Dim Result As DataTable
        Dim sQuery As String
        Try
            ' Single quotes in the text arguments are doubled so they stay inside their literals.
            ' Overwrite is written without quotes, so its text form must itself be a valid SQL
            ' value.
            sQuery = $"EXEC [dbo].[SP_BulkInsertToTables] '{Replace(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, "'", "''")}', '{Replace(temporalTableName, "'", "''")}', '{Replace(configurationRow("Book").ToString, "'", "''")}', '{Replace(configurationRow("Fields").ToString, "'", "''")}', '{Replace(configurationRow("FieldsKey").ToString, "'", "''")}', {configurationRow("Overwrite")}"
            Result = SqlHelper.ExecuteDatatable(sQuery, connection)
        Catch ex As Exception
            Throw New Exception($"ExecuteStoreProcedureBulkInsertToTables: {ex.Message}")
        End Try
        Return Result
    End Function

End Class
End Namespace
