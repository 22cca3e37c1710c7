' Builds and runs dynamic T-SQL over per-book header tables to list issued vouchers: receipts not
' yet sent, month listings with account balances and payment-type operations. It also negates
' NUM_DOC on payment rows and updates book settings. Books are found in dbCONF_BLOQ by names built
' from m_BookNamePrefix, and CLS_MAESTRA.GetHeaderTableName turns each book id or name into its
' header table. The two larger queries run a server-side cursor over the OperationBookId values
' those tables reference, gather the matching operations into #FE_Operation, and then join each
' book table to it. All of that text is collected in @sql and run by a single exec, because a
' temporary table created inside exec lives only until that exec ends.
Imports System.Data.SqlClient
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the unsent rows of every active prefixed book, limited to payroll types when such
    ''' types exist. The rows can also be limited to the user's branches and series. The first query
    ''' execution failure is caught below, so callers get Nothing instead of an exception.
    ''' </summary>
    Public Function GetRecibosPendientesEnvioTableSS() As DataTable
        Dim Sql As String, SqlUnion As String
        Dim dtResult As DataTable = Nothing
        Dim BookTableName As String
        Dim BookId As Integer
        Dim i As Integer, cp As Integer
        Dim dtBook As DataTable
        Dim facmgr As New CLS_MAESTRA
        Try
            facmgr.ConnectionString = ConnectionString
            Dim hasUserPerSucursal As Boolean = False
            Dim UserSucursalTableName As String = facmgr.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(UserSucursalTableName) Then
                ' The "0=0" filter reads every assignment row. Any row at all turns on branch
                ' filtering for every user.
                Dim coll = (New BusinessLayer.CLS_UserSucursalBAL).GetUserSucursal("0=0")
                If coll.Count > 0 Then
                    hasUserPerSucursal = True
                End If
            End If

            Dim hasRestriccionSeriesPerUser As Boolean = False
            Dim UserSerieTableName As String = facmgr.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(UserSerieTableName) Then
                ' As with branches, a single user-series row anywhere makes the series restriction
                ' apply.
                Dim coll2 = (New CLS_UserSerieBAL).GetUserSerie("0=0")
                If coll2.Count > 0 Then
                    hasRestriccionSeriesPerUser = True
                End If
            End If
            '//Obtener todos los libros de la app que no han sido reutilizados 
            '//o modificados a otro uso por el usuario
            Sql = <![CDATA[select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{eFact_Cfds}%') and estatus = 'A']]>.Value
            ' The LIKE pattern becomes prefix%, so it matches the prefix book and every month book
            ' named after it.
            Sql = Sql.Replace("{eFact_Cfds}", m_BookNamePrefix)
            dtBook = ExecuteDatatable(Sql, Nothing, Nothing)
            Sql = "" : SqlUnion = "UNION"
            ' cp and i decide where UNION is placed between the per-book selects further down.
            cp = dtBook.Rows.Count : i = 1

            Dim CfdWhereFilter As String = String.Empty

            Dim tipoNominaComp As New CLS_TipoComprobanteInfo() With {.Descripcion = "RECIBOS DE NOMINA"}
            ' The operation-type ids found for that description become a SQL IN list. If none are
            ' found, CfdWhereFilter stays empty and no type filter is applied.
            Dim tipoNomina As List(Of CLS_TipoComprobanteInfo) = New CLS_TipoComprobanteDAO().FindBy(tipoNominaComp)

            If Not tipoNomina Is Nothing AndAlso tipoNomina.Count > 0 Then
                Dim TiposIds As String = String.Empty

                For Each t In tipoNomina
                    If String.IsNullOrEmpty(TiposIds) Then
                        TiposIds = t.Id.ToString()
                    Else
                        TiposIds += "," & t.Id.ToString()
                    End If
                Next
                CfdWhereFilter = String.Format(" AND tbl.OperationType in ( {0} )", TiposIds)
            End If

            Dim dtBookUnion As String = ""
            For Each row As DataRow In dtBook.Rows
                BookId = row("cve_bloq")
                BookTableName = facmgr.GetHeaderTableName(BookId)
                If dtBookUnion = "" Then
                    ' GROUP BY gives each book's distinct positive OperationBookId values.
                    ' Chaining with UNION removes the duplicates across books, so the cursor
                    ' visits each operation book once.
                    dtBookUnion = String.Format(" select OperationBookId from {0} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", BookTableName)
                Else
                    dtBookUnion = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", dtBookUnion, BookTableName)
                End If
            Next
            ' This T-SQL loops over the operation books. For each one it reads the header table
            ' name from dbMAESTRA and adds a statement to @sql: SELECT INTO creates #FE_Operation
            ' the first time, and INSERT INTO appends after that.
            Sql = "declare @OperationBookId int "
            Sql += " declare @sql as nvarchar(max) "
            Sql += " Set @sql = '' "
            Sql += " declare @campos as varchar(max) "
            Sql += " declare @tabla as nvarchar(50) "
            ' ExpedidoEn is the column compared against the user's branches, and it is carried
            ' into #FE_Operation.
            Sql += " set @campos = ' ExpedidoEn ' "
            Sql += " declare #Cursor cursor local "
            Sql += " for " & dtBookUnion
            Sql += " open #Cursor "
            Sql += " fetch #Cursor "
            Sql += " into @OperationBookId "
            Sql += " while @@fetch_status=0 "
            Sql += " begin "
            Sql += " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            Sql += " 	if @sql = '' "
            Sql += "     begin "
            If (hasUserPerSucursal) Then
                ' The login is quoted twice because it sits inside the @sql literal. A login
                ' O'Neil becomes O''''Neil here, then O''Neil inside @sql, and O'Neil when exec
                ' runs.
                Sql += " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " &
                String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", UserSucursalTableName, Replace(gUsuario.Login, "'", "''''")) & "'"
            Else
                Sql += " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            Sql += "     End"
            Sql += "   Else begin "
            If (hasUserPerSucursal) Then
                Sql += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " &
                 String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", UserSucursalTableName, Replace(gUsuario.Login, "'", "''''")) & "'"
            Else
                Sql += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If

            Sql += " End"
            Sql += " fetch #Cursor "
            Sql += " into @OperationBookId "
            Sql += " End"
            Sql += " close #Cursor "
            Sql += " deallocate #Cursor "

            For Each row As DataRow In dtBook.Rows
                BookId = row("cve_bloq")
                BookTableName = facmgr.GetHeaderTableName(BookId)

                ' With branch filtering, INNER JOIN drops receipts whose operation is not in
                ' #FE_Operation. Otherwise, LEFT OUTER JOIN keeps every receipt and its
                ' FE_Operation columns are null.
                Dim ujoin As String = If(hasUserPerSucursal, " INNER JOIN ", " LEFT OUTER JOIN ") & "#FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                If (hasRestriccionSeriesPerUser) Then
                    ' Keeps only receipts whose series is assigned to the current login and whose
                    ' IsSent is null or 0.
                    Sql += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and isnull(tbl.IsSent,0)=0 and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') {4} ' ",
                                           BookTableName,
                                              ujoin,
                                              UserSerieTableName,
                                              Replace(gUsuario.Login, "'", "''''"),
                                              CfdWhereFilter)
                Else
                    ' Without series restriction, a receipt counts as pending when IsSent is null
                    ' or any value other than 1.
                    Sql += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and (isnull(tbl.IsSent,0)=0 or tbl.IsSent<>1) {2} ' ",
                                              BookTableName,
                                              ujoin,
                                              CfdWhereFilter)
                End If

                ' UNION goes between selects but not after the last one. With three books it
                ' follows the first and second only, and duplicate rows are merged.
                Sql &= IIf(cp > i, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, SqlUnion), "")
                i += 1
            Next
            ' The drop is placed after the selects inside @sql, so it runs in the same exec scope
            ' that created #FE_Operation.
            Sql &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            Sql += " exec(@sql)"
            Try
                ' Any error while running the batch is swallowed here, and dtResult stays Nothing.
                dtResult = ExecuteDatatable(Sql, Nothing, Nothing)
            Catch ex As Exception

            End Try
            Return dtResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For each active prefixed book, and for a book named exactly eFact_ReceivedCFD, sets BLQxMES
    ''' from 'Si' to 'No' and calls CheckFields with the book name. It returns True on every path
    ''' that completes.
    ''' </summary>
    Public Function VerifyExistingCFDBooks() As Boolean
        Dim Sql As String
        Dim dtBook As DataTable

        Sql = <![CDATA[select b.cve_bloq, b.des_bloq from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{eFact_Cfds}%' or rtrim(b.des_bloq) = '{eFact_ReceivedCFD}') and estatus = 'A';]]>.Value
        Sql = Sql.Replace("{eFact_Cfds}", m_BookNamePrefix)
        Sql = Sql.Replace("{eFact_ReceivedCFD}", "eFact_ReceivedCFD")
        ' This uses the system connection string rather than the instance's ConnectionString.
        dtBook = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)

        If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
            For Each rowBook As DataRow In dtBook.Rows
                ' Books whose des_bloq is null are skipped, because CheckFields needs the trimmed
                ' name.
                If Not IsDBNull(rowBook("des_bloq")) Then
                    Sql = String.Format("Update dbconf_bloq set BLQxMES = 'No' where cve_bloq = {0} and BLQxMES = 'Si'", rowBook("cve_bloq").ToString.Trim)
                    SqlHelper.ExecuteNonQuery(Sql, CONFIG.SystemConnectionString)
                    CheckFields(rowBook("des_bloq").ToString.Trim)
                End If
            Next rowBook
        End If
        Return True

    End Function


    ''' <summary>
    ''' Lists the month's issued vouchers from the Anio/Mes book. Each row carries policy fields and
    ''' a balance computed from policy entries in the BaseDatos database. It returns Nothing when no
    ''' book is found or its table has no OperationBookId.
    ''' </summary>
    Function GetComprobantesEmitidosTable33(Anio As Integer, Mes As Integer, BaseDatos As String) As DataTable
        Try
            Dim dtBook As DataTable
            Dim Sql As String
            Dim BookTableName As String
            Dim cancelamManager As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim ePolizaTableName = cancelamManager.GetHeaderTableName("ePoliza")
            Dim eClientTableName = cancelamManager.GetHeaderTableName("eClient")

            Dim SeriesNotasCreditoQueryPart = New BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
            ' The quotes are doubled because this text goes inside @sql. A policy entry matches
            ' when it has no reference series or when the reference equals the voucher series. The
            ' part from CLS_SerieBAL is then added to the same condition.
            Dim PolicyFiltrosSeriesRefParamQueryPart As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", SeriesNotasCreditoQueryPart)
            Dim UserSucursalTableName = cancelamManager.GetHeaderTableName("eFact_UserSucursal")
            Dim FiltroUserSeries As String = String.Empty
            Dim UserSerieTableName = cancelamManager.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(UserSerieTableName) Then
                Dim coll = (New CLS_UserSerieBAL).GetUserSerie("0=0")
                If coll.Count > 0 Then
                    ' The login is quoted twice, as in the pending query, because the filter sits
                    ' inside the @sql literal.
                    FiltroUserSeries = String.Format(" and isNull(tbl.FolioSeries, '''') in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", UserSerieTableName, Replace(gUsuario.Login, "'", "''''"))
                End If
            End If
            ' The "0#" format pads to at least two digits, so Anio 2024 and Mes 3 give
            ' prefix202403. The query then matches either that month book or the bare prefix book.
            Dim BookName As String = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            BookName = String.Format("where estatus = 'A' AND ((des_bloq='{0}')or(des_bloq='{1}'))", m_BookNamePrefix, BookName)
            Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", BookName)
            dtBook = ExecuteDatatable(Sql, Nothing, Nothing)
            Sql = ""
            Dim cp As Integer = dtBook.Rows.Count
            Dim i As Integer = 1

            Dim uuidsRepetidosTableName = cancelamManager.GetHeaderTableName(m_BookNamePrefix)
            Dim efactCancelTableName = cancelamManager.GetHeaderTableName("eFactCancelacion")

            Dim dtBookUnion As String = String.Empty
            Dim dtBookUnionTop As String = String.Empty
            For Each row As DataRow In dtBook.Rows
                BookTableName = cancelamManager.GetHeaderTableName(CInt(row("cve_bloq")))
                If String.IsNullOrEmpty(dtBookUnion) Then
                    dtBookUnion = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", BookTableName)
                    dtBookUnionTop = String.Format(" select top 1 OperationBookId from {0} where operationbookid is not null", BookTableName)
                Else
                    dtBookUnionTop = String.Format(" {0} union select top 1 OperationBookId from {1} where operationbookid is not null ", dtBookUnion, BookTableName)
                    dtBookUnion = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", dtBookUnion, BookTableName)
                End If
            Next
            If Not String.IsNullOrEmpty(dtBookUnionTop) Then
                ' This probe query must return a row before the heavier batch is built. An empty
                ' probe result, or no books at all, returns Nothing.
                Dim dte As DataTable = SqlHelper.ExecuteDatatable(dtBookUnionTop, ConnectionString)
                If dte Is Nothing OrElse dte.Rows.Count <= 0 Then
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            ' Mes and Anio are concatenated as plain integers, so #FE_Operation holds only
            ' generated operations whose InvoiceDate falls in that month. The cursor loop works
            ' like the pending query, with the policy folio fields and FolioNumber as the copied
            ' columns.
            Sql = "declare @OperationBookId int " _
                & " declare @sql as nvarchar(max) " _
                & " Set @sql = '' " _
                & " declare @campos as varchar(max) " _
                & " declare @camposS as varchar(max) " _
                & " declare @tabla as nvarchar(50) " _
                & " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, IsNull(cxcFolioPolizaCanc, 0) as cxcFolioPolizaCanc'" _
                & " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc'" _
                & " declare #Cursor cursor local " _
                & " for " & dtBookUnion _
                & " open #Cursor " _
                & " fetch #Cursor " _
                & " into @OperationBookId " _
                & " while @@fetch_status=0 " _
                & " begin " _
                & " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " _
                & " 	if @sql = '' " _
                & "     begin " _
                & " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & "'" _
                & "     End" _
                & "   Else begin " _
                & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & "'" _
                & " End" _
                & " fetch #Cursor " _
                & " into @OperationBookId " _
                & " End" _
                & " close #Cursor " _
                & " deallocate #Cursor "

            ' For the selects built in this loop, this join keeps every book row and leaves the
            ' FE_Operation columns null when there is no match.
            Dim ElJoin As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each row As DataRow In dtBook.Rows
                BookTableName = cancelamManager.GetHeaderTableName(CInt(row("cve_bloq")))
                ' String.Compare with True ignores case, so the prefix book is skipped whatever
                ' the casing of its table name.
                If String.Compare(BookTableName, uuidsRepetidosTableName, True) <> 0 Then
                    If BookTableName = uuidsRepetidosTableName Then
                        Sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado, efact.MotiSAT, efact.FolioSustitucion from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", BookTableName, ElJoin, FiltroUserSeries)
                    Else
                        ' Saldo is the summed cargo minus the summed credito of the matching
                        ' policy entries, and Liquidado is 1 when that result is 0. The client row
                        ' is the first by cvectacontable descending for the receptor RFC, and it
                        ' must also equal IDCliente when IDCliente is set. INNER JOIN to
                        ' #FE_Operation keeps only operations from the month.
                        Sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as Liquidado, efact.MotivoSAT, efact.FolioSustitucion from {0} tbl  left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             
                                            LEFT OUTER JOIN [{5}].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  convert(nvarchar(50),tbl.FolioNumber)=convert(nvarchar(50),ep.numreferencia) and  ep.num_doc > 0 {4}INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId) LEFT OUTER JOIN {3} efact  On efact.UUID = tbl.UUID where (tbl.num_doc>0)                                                                                      
                                           {6} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ' ,FE_Operation.FolioNumber , eFact.MotivoSAT, eFact.FolioSustitucion'",
                                    BookTableName,
                                    eClientTableName,
                                    ePolizaTableName,
                                    efactCancelTableName,
                                    PolicyFiltrosSeriesRefParamQueryPart,
                                    Replace(Replace(BaseDatos, "]", "]]"), "'", "''"),
                                    FiltroUserSeries)
                    End If
                    i += 1
                End If
            Next
            ' The drop runs in the same exec as the selects, because #FE_Operation would not exist
            ' outside it.
            Sql &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            Sql += " exec(@sql)"
            Return ExecuteDatatable(Sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of the Anio/Mes book whose OperationType is the eFact_OperType id described
    ''' as 'PAGOS'. Only rows with positive NUM_DOC and OperationID are included.
    ''' </summary>
    Public Function GetComprobantesEmitidosTableOperationType(Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim facmgr As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookName As String = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            Dim HeaderTableName As String = facmgr.GetHeaderTableName(BookName)
            Dim SqlOpType As String = "declare @OperationType nvarchar(max) "
            Dim eFactOperTypeTableName = facmgr.GetHeaderTableName("eFact_OperType")

            ' If no type has that description, @OperationType stays null. Under default null
            ' handling, the equality below then matches no rows.
            SqlOpType &= String.Format("Select @OperationType = NUM_DOC  from {0} WHERE TypeDescription = 'PAGOS';", eFactOperTypeTableName)
            SqlOpType &= String.Format("select * from {0} where OperationType = @OperationType and NUM_DOC > 0 and OperationID > 0", HeaderTableName)

            Return ExecuteDatatable(SqlOpType, Nothing, Nothing)
        Catch ex As Exception

            ' After the message is shown, the function ends without a Return, so the caller
            ' receives Nothing.
            MessageBox.Show($"GetComprobantesEmitidosTableOperationType: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' For the given payment OperacionID values, negates NUM_DOC on the payment rows and on their
    ''' related-document rows. Other queries filter on NUM_DOC &gt; 0, so negated rows drop out of
    ''' them.
    ''' </summary>
    Public Function DeleteComprobantes(Anio As Integer, Mes As Integer, ListIds As String) As Boolean
        Try
            Dim facmgr As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookName As String = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            Dim HeaderTableName As String = facmgr.GetHeaderTableName(BookName)
            Dim RecepcionPagosPagoTableName = facmgr.GetHeaderTableName("RecepcionPagosPago")
            Dim RecepcionPagosDoctoTableName = facmgr.GetHeaderTableName("RecepcionPagosDoctoRelacionado")
            Dim SqlOpType As String = ""
            ' ToIdList throws on any non-numeric entry before any SQL runs, so a bad list changes
            ' no rows.
            Dim IdList As String = ToIdList(ListIds)

            ' Related documents are updated first, because they are matched through
            ' pagospagos.NUM_DOC. Negating the payments first would leave this join with nothing
            ' that passes the > 0 filter.
            SqlOpType = "Update doctoRelacion set doctoRelacion.NUM_DOC = (doctoRelacion.NUM_DOC * -1)  "
            SqlOpType &= String.Format("from {0} mes ", HeaderTableName)
            SqlOpType &= String.Format("LEFT OUTER JOIN {0} pagospagos on pagospagos.OperacionID in ({1}) AND mes.OperationID > 0 ", RecepcionPagosPagoTableName, IdList)
            SqlOpType &= String.Format("LEFT OUTER JOIN {0} doctoRelacion on pagospagos.NUM_DOC = doctoRelacion.OperacionID ", RecepcionPagosDoctoTableName)
            ' Only positive NUM_DOC values are flipped, so running the method twice does not turn
            ' rows back to positive.
            SqlOpType &= "WHERE ISNULL(pagospagos.NUM_DOC, 0) > 0; "
            SqlOpType &= "Update pagospagos set pagospagos.NUM_DOC = (pagospagos.NUM_DOC * -1)  "
            SqlOpType &= String.Format("from {0} mes ", HeaderTableName)
            SqlOpType &= String.Format("LEFT OUTER JOIN {0} pagospagos on pagospagos.OperacionID in ({1}) ", RecepcionPagosPagoTableName, IdList)
            SqlOpType &= "AND mes.OperationID > 0 WHERE ISNULL(pagospagos.NUM_DOC, 0) > 0 "

            Return SqlHelper.ExecuteNonQuery(SqlOpType, ConnectionString)
        Catch ex As Exception

            ' After the message is shown, the function returns False, the default value of
            ' Boolean.
            MessageBox.Show($"DeleteComprobantes: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Normalizes a comma list of ids, possibly quoted, to bare invariant integers. For example,
    ''' "'12', 7" becomes "12,7". Nothing or an empty string splits into one empty part, which fails
    ''' parsing and throws.
    ''' </summary>
    Private Shared Function ToIdList(ListIds As String) As String
        Dim ids As New List(Of String)
        For Each part As String In If(ListIds, String.Empty).Split(","c)
            Dim value As Long
            ' Trimming spaces, then quotes, then spaces again allows entries such as ' '5' '.
            If Not Long.TryParse(part.Trim().Trim("'"c).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, value) Then
                Throw New ArgumentException("ListIds contiene un valor no numérico.", NameOf(ListIds))
            End If
            ids.Add(value.ToString(CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", ids)
    End Function

    ''' <summary>
    ''' Reads the month's rows from the Anio/Mes book without the cursor or #FE_Operation. Book ids
    ''' with no header table name are skipped.
    ''' </summary>
    Public Overloads Function GetComprobantesEmitidosTable(Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim dtBook As DataTable
            Dim Sql As String
            Dim BookTableName As String
            Dim facmgr As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim FiltroUserSeries As String = String.Empty
            Dim RestSucName As String = facmgr.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(RestSucName) Then
                Dim coll = (New CLS_UserSerieBAL).GetUserSerie("0=0")
                If coll.Count > 0 Then
                    ' There is a single level of quoting here because this filter goes straight
                    ' into the query and not into an @sql literal.
                    FiltroUserSeries = String.Format(" and FolioSeries in (select us.serie from {0} us where us.asignadoausuario='{1}') ", RestSucName, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim BookName As String = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            BookName = String.Format("where estatus = 'A' AND ((des_bloq='{0}')or(des_bloq='{1}'))", m_BookNamePrefix, BookName)
            Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", BookName)
            dtBook = ExecuteDatatable(Sql, Nothing, Nothing)
            Sql = ""
            Dim uuidsRepetidosTableName = facmgr.GetHeaderTableName(m_BookNamePrefix)
            For Each row As DataRow In dtBook.Rows
                BookTableName = facmgr.GetHeaderTableName(CInt(row("cve_bloq")))
                If Not String.IsNullOrEmpty(BookTableName) Then
                    ' UNION ALL keeps duplicate rows. It goes before every select but the first.
                    If Not String.IsNullOrEmpty(Sql) Then Sql &= String.Format("{0} UNION ALL {0}", vbCrLf)
                    ' The year and month filters use InvoiceDate, so rows in the bare prefix book
                    ' are returned only when their date falls in that month.
                    Sql &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, isnull (UUID,'') as UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,NoDeOrden,NoRemision,isCancelled,CancelledOn,isCancelledSAT,CancelledOnSAT,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento,IsInZalrevik,IsCancelledInZalrevik from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2}) {3}",
                                         BookTableName, Anio.ToString, Mes.ToString, FiltroUserSeries)
                End If
            Next
            Return ExecuteDatatable(Sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
