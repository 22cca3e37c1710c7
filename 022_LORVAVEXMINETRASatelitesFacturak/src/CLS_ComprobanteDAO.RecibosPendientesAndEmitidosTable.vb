' Lists electronic vouchers from the header tables of the active books whose description starts
' with m_BookNamePrefix. It finds the books in dbCONF_BLOQ and maps each book id to its table with
' CLS_MAESTRA.GetHeaderTableName. Series or branch filters on the current login apply only when
' the user-series or user-branch tables exist and hold rows. The two heavier queries build one
' T-SQL batch: a cursor fills #FE_Operation through dynamic SQL, the per-book selects are appended
' to the same @sql so the temp table is still alive when they run, and the table is then dropped.
' VerifyExistingCFDBooks adjusts book settings instead.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Runtime.InteropServices

Partial Public Class CLS_ComprobanteDAO

    Inherits CLS_BaseDataObject
#Region "Methods"

    ''' <summary>
    ''' Returns the unsent vouchers of the types described as RECIBOS DE NOMINA from every active
    ''' book, joined to their generated operation rows. The filter flags, the type ids and the list
    ''' of operation books are all settled in VB first, then written into one T-SQL batch. If
    ''' running that batch throws, the inner handler catches it and the method returns Nothing.
    ''' </summary>
    Public Function GetRecibosPendientesEnvioTableSS() As DataTable
        Dim Query As String = ""
        ' This goes between the per-book selects. It is a plain UNION, so identical rows from two
        ' books collapse into one.
        Dim UnionString As String = "UNION"

        Dim dt As DataTable = Nothing
        Try
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            ' Branch filtering turns on only when the user-branch header table is configured and
            ' GetUserSucursal with the condition 0=0 returns at least one row.
            Dim bFilterBySucursal As Boolean = False
            Dim TableNameS As String = oMaestra.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(TableNameS) Then
                Dim oBAL As BusinessLayer.CLS_UserSucursalBAL = New CLS_UserSucursalBAL()
                Dim list As List(Of EntityObjects.CLS_UserSucursalInfo) = oBAL.GetUserSucursal("0=0")
                If list.Count > 0 Then bFilterBySucursal = True
            End If

            ' Series filtering follows the same rule: the user-series table must exist and hold at
            ' least one row.
            Dim bFilterBySeries As Boolean = False
            Dim TableNameSeries As String = oMaestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TableNameSeries) Then
                Dim oSerieBAL As BusinessLayer.CLS_UserSerieBAL = New CLS_UserSerieBAL()
                Dim list As List(Of EntityObjects.CLS_UserSerieInfo) = oSerieBAL.GetUserSerie("0=0")
                If list.Count > 0 Then
                    bFilterBySeries = True
                End If
            End If

            ' Every active book whose description starts with the prefix is a source. Their count
            ' decides where the UNION separators go in the second loop.
            Query = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            Dim dtBases As DataTable = ExecuteDatatable(Query, Nothing, Nothing)

            Query = ""
            Dim TableName As String
            Dim BookId As Integer
            Dim TotalBooksNo As Integer = dtBases.Rows.Count
            Dim i As Integer = 1
            Dim ExtraWhere As String = String.Empty
            ' Voucher types are looked up by description. With no match, ExtraWhere stays empty
            ' and rows of every operation type are returned.
            Dim oTipoComprobanteParam As New CLS_TipoComprobanteInfo With {
                .Descripcion = "RECIBOS DE NOMINA"
            }
            Dim oDAO As New DataLayer.CLS_TipoComprobanteDAO
            Dim oListTipoComprobante As List(Of CLS_TipoComprobanteInfo) = oDAO.FindBy(oTipoComprobanteParam)
            If (Not oListTipoComprobante Is Nothing) AndAlso oListTipoComprobante.Count > 0 Then
                Dim TipoComprobanteString As String = String.Empty
                ' The ids are joined with commas. For example, ids 3 and 7 give '3,7' and the
                ' clause ' AND tbl.OperationType in ( 3,7 )'.
                For Each oTipoComprobante As CLS_TipoComprobanteInfo In oListTipoComprobante
                    If String.IsNullOrEmpty(TipoComprobanteString) Then
                        TipoComprobanteString = oTipoComprobante.Id.ToString()
                    Else
                        TipoComprobanteString += "," + oTipoComprobante.Id.ToString()
                    End If
                Next
                ExtraWhere = String.Format(" AND tbl.OperationType in ( {0} )", TipoComprobanteString)
            End If

            ' Builds a UNION of the distinct positive OperationBookId values in each book's header
            ' table. This text becomes the cursor's source set, so each operation book is visited
            ' once even when several books point to it.
            Dim OperationBookIdFilter = ""
            For Each dr As DataRow In dtBases.Rows
                BookId = dr("cve_bloq")
                TableName = oMaestra.GetHeaderTableName(BookId)
                If OperationBookIdFilter = "" Then
                    OperationBookIdFilter = String.Format(" select OperationBookId from {0} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", TableName)
                Else
                    OperationBookIdFilter = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", OperationBookIdFilter, TableName)
                End If
            Next

            ' The T-SQL below loops over those operation books and reads each one's header table
            ' name from dbMAESTRA through tab_enc. It accumulates dynamic SQL: the first book uses
            ' SELECT ... INTO to create #FE_Operation, and later books INSERT into it. Only
            ' ExpedidoEn is carried besides the two keys.
            Query = "declare @OperationBookId int "
            Query += " declare @sql as nvarchar(max) "
            Query += " Set @sql = '' "
            Query += " declare @campos as varchar(max) "
            Query += " declare @tabla as nvarchar(50) "
            Query += " set @campos = ' ExpedidoEn ' "
            Query += " declare #Cursor cursor local "
            Query += " for "
            Query += OperationBookIdFilter
            Query += " open #Cursor "
            Query += " fetch #Cursor "
            Query += " into @OperationBookId "
            Query += " while @@fetch_status=0 "
            Query += " begin "
            Query += " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            Query += " 	if @sql = '' "
            Query += "     begin "

            ' The login is quoted at two levels, once for the T-SQL literal that builds @sql and
            ' once for the literal inside @sql, so each ' becomes ''''. For login a'b the text
            ' here reads a''''b, @sql holds a''b, and the executed query compares against a'b.
            If bFilterBySucursal Then
                Query += " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " + String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TableNameS, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''")) + "'"
            Else
                Query += " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If

            Query += "     End"
            Query += "   Else begin "
            ' This must mirror the branch filter in the first-book statement above, or later
            ' operation books would add rows from other branches.
            If bFilterBySucursal Then
                Query += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " + String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TableNameS, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''")) + "'"
            Else
                Query += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            Query += " End"
            Query += " fetch #Cursor "
            Query += " into @OperationBookId "
            Query += " End"
            Query += " close #Cursor "
            Query += " deallocate #Cursor "

            ' The second pass over the same books appends one select per book to @sql. A temp
            ' table created inside exec(@sql) exists only for that call, so these selects have to
            ' run in the same exec to see #FE_Operation.
            For Each dr As DataRow In dtBases.Rows
                BookId = dr("cve_bloq")
                TableName = oMaestra.GetHeaderTableName(BookId)
                ' Without the branch filter the LEFT join keeps invoices that have no matching
                ' operation row, with the FE_Operation columns null. With it, the INNER join
                ' keeps only those of the user's branches.
                Dim joinString As String = If(bFilterBySucursal, " INNER JOIN ", " LEFT OUTER JOIN ") & "#FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                ' With series assigned, the query keeps only rows whose IsSent is null or 0 and
                ' whose series belongs to the login. Without series, the condition
                ' (isnull(IsSent,0)=0 or IsSent<>1) keeps any row whose IsSent is not 1.
                If bFilterBySeries Then
                    Query += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and isnull(tbl.IsSent,0)=0 and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') {4} ' ", TableName, joinString, TableNameSeries, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"), ExtraWhere)
                Else
                    Query += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and (isnull(tbl.IsSent,0)=0 or tbl.IsSent<>1) {2} ' ", TableName, joinString, ExtraWhere)
                End If
                ' A UNION is written after every book except the last. With 3 books, TotalBooksNo
                ' > i holds for i = 1 and 2, giving two separators; a single book gets none.
                Query += IIf(TotalBooksNo > i, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, UnionString), "")

                i += 1
            Next
            ' The drop runs at the end of the dynamic batch, after the selects, because that batch
            ' is the only scope where #FE_Operation exists.
            Query += " set @sql = @sql + ' Drop Table #FE_Operation' "
            Query += " exec(@sql)"
            ' Errors while running the batch are caught here and the method returns Nothing.
            ' Errors while building it reach the outer handler and are rethrown.
            Try
                dt = ExecuteDatatable(Query, Nothing, Nothing)
            Catch ex As Exception
            End Try
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For each active book named with the prefix, plus the eFact_ReceivedCFD book, sets BLQxMES
    ''' from 'Si' to 'No' and then runs CheckFields with the trimmed description. Both the lookup
    ''' and the update use the system connection string. The result is True whenever the method
    ''' returns.
    ''' </summary>
    Public Function VerifyExistingCFDBooks() As Boolean
        Dim Query As String = String.Format("select b.cve_bloq, b.des_bloq from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%' or rtrim(b.des_bloq) = '{1}') and estatus = 'A';", m_BookNamePrefix, "eFact_ReceivedCFD")
        Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                ' Books whose description is NULL are skipped entirely: they are neither updated
                ' nor checked.
                If Not IsDBNull(dr("des_bloq")) Then
                    ' The update only touches a row whose BLQxMES is currently 'Si', so repeated
                    ' calls change nothing after the first.
                    Query = String.Format("Update dbconf_bloq set BLQxMES = 'No' where cve_bloq = {0} and BLQxMES = 'Si'", dr("cve_bloq").ToString.Trim())
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Query, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    Me.CheckFields(dr("des_bloq").ToString.Trim())
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns one month's issued vouchers with their accounting balance. Each invoice is matched
    ''' to a client by RFC and to that client's entries in the ePoliza table of database BaseDatos.
    ''' Saldo is the charges minus the credits. Returns Nothing when no book matches or no header
    ''' table has an OperationBookId.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable33(Anio As Integer, Mes As Integer, BaseDatos As String) As DataTable
        Dim Query As String
        Dim TableName As String
        Dim TotalBooksNo As Integer
        Dim i As Integer
        Dim dt As DataTable

        Try
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim PolizasTableName As String = oMaestra.GetHeaderTableName("ePoliza")
            Dim ClientsTableName As String = oMaestra.GetHeaderTableName("eClient")

            Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
            Dim SerieNotaCredito = SerieBAL.GetSeriesNotasCreditoQueryPart()
            ' A ledger entry counts toward the balance when it has no reference series or has the
            ' invoice's own series, plus whatever the notes-credit part adds. Quotes are doubled
            ' because this text lands inside the @sql literal, and an empty folio series compares
            ' against ''.
            Dim NotasCreditoFilter As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", SerieNotaCredito)

            Dim sUserSucursalTable As String = oMaestra.GetHeaderTableName("eFact_UserSucursal")

            Dim ExtraWhere As String = String.Empty
            Dim TableNameSeries As String = oMaestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TableNameSeries) Then
                Dim oSerieBAL As BusinessLayer.CLS_UserSerieBAL = New CLS_UserSerieBAL()
                Dim list As List(Of EntityObjects.CLS_UserSerieInfo) = oSerieBAL.GetUserSerie("0=0")
                If list.Count > 0 Then
                    ' The login is doubled twice for the same two literal levels as in the
                    ' pending-receipts query. The clause is added only when series assignments
                    ' exist.
                    ExtraWhere = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", TableNameSeries, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
                End If
            End If

            ' The format '0#' pads to at least two digits. For year 2024 and month 3, the monthly
            ' book name is the prefix followed by 202403, and the query takes both that book and
            ' the book named exactly by the prefix.
            TableName = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            TableName = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, TableName)
            Query = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", TableName)
            dt = ExecuteDatatable(Query, Nothing, Nothing)

            Query = String.Empty
            TotalBooksNo = dt.Rows.Count
            i = 1

            Dim MasterId As Integer
            ' This is the header table of the book named exactly by the prefix, which the per-book
            ' loop below leaves out.
            Dim PaymentsTable As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim FactCancelacionTableName As String = oMaestra.GetHeaderTableName("eFactCancelacion")

            Dim OperationBookIdFilter As String = String.Empty
            Dim OperationBookIdTopFilter As String = String.Empty
            ' OperationBookIdFilter collects the distinct non-null OperationBookId values of each
            ' header table; unlike the pending query, zero is included. OperationBookIdTopFilter
            ' serves only as a probe to check that at least one value exists.
            For Each dr As DataRow In dt.Rows
                MasterId = dr("cve_bloq")
                TableName = oMaestra.GetHeaderTableName(MasterId)

                If String.IsNullOrEmpty(OperationBookIdFilter) Then
                    OperationBookIdFilter = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", TableName)
                    OperationBookIdTopFilter = String.Format(" select top 1 OperationBookId from {0} where operationbookid is not null", TableName)
                Else
                    OperationBookIdTopFilter = String.Format(" {0} union select top 1 OperationBookId from {1} where operationbookid is not null ", OperationBookIdFilter, TableName)
                    OperationBookIdFilter = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", OperationBookIdFilter, TableName)
                End If
            Next
            ' The method stops early with Nothing when no book matched or the probe finds no
            ' operation book, so the batch below is never built without a cursor source.
            If Not String.IsNullOrEmpty(OperationBookIdTopFilter) Then
                Dim dtTest As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(OperationBookIdTopFilter, Me.ConnectionString)
                If dtTest Is Nothing OrElse Not dtTest.Rows.Count > 0 Then
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
            ' As in the pending query, the cursor fills #FE_Operation from each operation book's
            ' header table. Here it carries cxcFolioPoliza, cxcFolioPolizaCanc (0 when null) and
            ' FolioNumber, and only generated rows whose InvoiceDate falls in Anio and Mes.
            ' @camposS names the same two columns for the GROUP BY appended later.
            Query = "declare @OperationBookId int " +
                    " declare @sql as nvarchar(max) " +
                    " Set @sql = '' " +
                    " declare @campos as varchar(max) " +
                    " declare @camposS as varchar(max) " +
                    " declare @tabla as nvarchar(50) " +
                    " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, IsNull(cxcFolioPolizaCanc, 0) as cxcFolioPolizaCanc'" +
                    " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc' " +
                    " declare #Cursor cursor local " +
                    " for " + OperationBookIdFilter +
                    " open #Cursor " +
                    " fetch #Cursor " +
                    " into @OperationBookId " +
                    " while @@fetch_status=0 " +
                    " begin " +
                    " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " +
                    " 	if @sql = '' " +
                    "     begin " +
                    " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " + CStr(Mes) + " and year(InvoiceDate) = " + CStr(Anio) + "'" +
                    "     End" +
                    "   Else begin " +
                    "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " + CStr(Mes) + " and year(InvoiceDate) = " + CStr(Anio) + "'" +
                    " End" +
                    " fetch #Cursor " +
                    " into @OperationBookId " +
                    " End" +
                    " close #Cursor " +
                    " deallocate #Cursor "

            Dim joinString As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            ' The per-book selects are appended to @sql so they run in the exec that created
            ' #FE_Operation. Each invoice's client is the one with its RFC: the row matching
            ' IDCliente when that is set, otherwise the one with the highest cvectacontable.
            For Each dr As DataRow In dt.Rows
                MasterId = dr("cve_bloq")
                TableName = oMaestra.GetHeaderTableName(MasterId)

                ' The comparison ignores case, so the book named exactly by the prefix never adds
                ' a select and only monthly books are queried.
                If 0 = String.Compare(TableName, PaymentsTable, True) Then Continue For

                If TableName = PaymentsTable Then
                    Query += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado, efact.MotiSAT, efact.FolioSustitucion from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", TableName, joinString, ExtraWhere)
                Else
                    ' Saldo is total cargo minus total credito over the matched ledger entries, or
                    ' 0 when none match; Liquidado is 1 only when that balance is 0. For example,
                    ' charges of 1000 and credits of 400 give Saldo 600 and Liquidado 0. The INNER
                    ' join with #FE_Operation keeps only invoices whose operation was generated in
                    ' the month. BaseDatos has ] doubled for the bracketed name and ' doubled for
                    ' the @sql literal.
                    Query += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as Liquidado, efact.MotivoSAT, efact.FolioSustitucion from {0} tbl  left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             
                                            LEFT OUTER JOIN [" + Replace(Replace(BaseDatos, "]", "]]"), "'", "''") + "].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  convert(nvarchar(50),tbl.FolioNumber)=convert(nvarchar(50),ep.numreferencia) and  ep.num_doc > 0 " + NotasCreditoFilter + "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId) LEFT OUTER JOIN {4} efact  On efact.UUID = tbl.UUID where (tbl.num_doc>0)                                                                                      
                                           {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + " + _
                                        "' ,FE_Operation.FolioNumber , eFact.MotivoSAT, eFact.FolioSustitucion'", TableName, ClientsTableName, PolizasTableName, ExtraWhere, FactCancelacionTableName)
                End If
                i += 1
            Next

            ' As in the pending query, the drop and exec close the batch, and the returned rows
            ' come from the selects appended above.
            Query += " set @sql = @sql + ' Drop Table #FE_Operation' "
            Query += " exec(@sql)"

            Return ExecuteDatatable(Query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists a month's vouchers without balances or operation data. Each matching book gets one
    ''' plain select filtered directly on InvoiceDate's year and month, and the selects are joined
    ''' with UNION ALL, so rows are not deduplicated.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable(Anio As Integer, Mes As Integer) As DataTable
        Dim Query As String
        Dim TableName As String
        Dim dt As DataTable

        Try
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim ExtraWhere As String = String.Empty
            Dim TableNameSeries As String = oMaestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TableNameSeries) Then
                Dim oSerieBAL As BusinessLayer.CLS_UserSerieBAL = New CLS_UserSerieBAL()
                Dim list As List(Of EntityObjects.CLS_UserSerieInfo) = oSerieBAL.GetUserSerie("0=0")
                If list.Count > 0 Then
                    ' Here the login is quoted only once, because the text goes straight into the
                    ' executed query instead of into a dynamic @sql literal.
                    ExtraWhere = String.Format(" and FolioSeries in (select us.serie from {0} us where us.asignadoausuario='{1}') ", TableNameSeries, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''"))
                End If
            End If

            ' Book selection is the same as in the balance query: the prefix book plus the monthly
            ' book, for example the prefix followed by 202403 for March 2024.
            TableName = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            TableName = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, TableName)
            Query = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", TableName)
            dt = ExecuteDatatable(Query, Nothing, Nothing)

            Query = ""

            Dim MasterId As Integer
            Dim PaymentsTable As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)

            For Each dr As DataRow In dt.Rows
                MasterId = dr("cve_bloq")
                TableName = oMaestra.GetHeaderTableName(MasterId)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' The separator is written before every select except the first. A book with
                    ' no header table name therefore adds no select and leaves no dangling UNION
                    ' ALL.
                    If Not String.IsNullOrEmpty(Query) Then Query += String.Format("{0} UNION ALL {0}", vbCrLf)
                    Query += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, isnull (UUID,'') as UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,NoDeOrden,NoRemision,isCancelled,CancelledOn,isCancelledSAT,CancelledOnSAT,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento,IsInZalrevik,IsCancelledInZalrevik from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2}) {3}", TableName, Anio.ToString, Mes.ToString, ExtraWhere)
                End If
            Next

            Return ExecuteDatatable(Query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region 'Methods

End Class
