' Lists issued invoices from every active invoice book whose dbCONF_BLOQ description starts with
' m_BookNamePrefix. Each method first reads those books. It then builds one SELECT per book header
' table, joins them with UNION and runs the whole batch through ExecuteDatatable.
' GetComprobantesEmitidosWithOperationTablePE also runs a cursor that gathers the matching rows of
' each invoice's operation table into a temporary table, which is created and dropped inside a
' single exec(@sql). The two GetComprobantesEmitidos33Table overloads add a balance drawn from
' ledger entries in another database. Filters on client RFC, client key, day, operation type and
' the login's assigned branches or series narrow the rows.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the unsent invoices of every active book, each joined to the operation row it came
    ''' from. The caller's FieldOperation chooses which operation columns are copied. The SQL is
    ''' built in four stages: branch and series flags, a cursor source of operation keys, a cursor
    ''' loop that fills #FE_Operation, and a per-book UNION. All of it runs in one batch, so a
    ''' change to one stage must keep the temp-table name and the key columns the other stages
    ''' expect.
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTablePE(ByVal FieldOperation As String) As DataTable
        Dim sql As New StringBuilder
        Dim result As DataTable : Dim filtroOperationType As String

        Try

            Dim MaestraDAO As New CLS_MAESTRA
            MaestraDAO.ConnectionString = Me.ConnectionString
            Dim MgrBloqTableName As String
            Dim MgrSerieTableName As String
            Dim FilterMgrSucursales As Boolean = False

            ' Branch filtering turns on only when at least one branch assignment exists. "0=0"
            ' fetches every assignment, not just the current login's, so a login with no branch of
            ' its own still gets filtered once anyone has one.
            MgrBloqTableName = MaestraDAO.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(MgrBloqTableName) Then
                Dim oUserSucursalBAL As New CLS_UserSucursalBAL
                Dim oUserSucursalList As List(Of CLS_UserSucursalInfo) = oUserSucursalBAL.GetUserSucursal("0=0")
                If oUserSucursalList.Count > 0 Then FilterMgrSucursales = True
            End If

            Dim FilterMgrSeries As Boolean = False
            MgrSerieTableName = MaestraDAO.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(MgrSerieTableName) Then
                Dim oUserSerieBAL As New CLS_UserSerieBAL
                Dim oUserSerieList As List(Of CLS_UserSerieInfo) = oUserSerieBAL.GetUserSerie("0=0")
                If oUserSerieList.Count > 0 Then FilterMgrSeries = True
            End If

            ' The pattern is '{prefix}%', so only descriptions that start with the prefix match,
            ' and only books with estatus 'A' are read.
            sql.Append(String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ  where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix))
            Dim dtBlq As DataTable = ExecuteDatatable(sql.ToString, Nothing, Nothing)
            sql.Clear()

            Dim filtro As String = "UNION"
            Dim currentRow As Integer = 1 : Dim totalRow As Integer = dtBlq.Rows.Count

            Dim MgrOpDocTypesTableName, FilterMgrOpDocTypes As String
            Dim bookPagos As CLS_BookInfo = (New CLS_Book()).GetBook("eFact_SPAG09")
            Dim IsOperationBookId As String = String.Empty
            ' When the book named "eFact_SPAG09" exists, rows whose OperationBookId equals its Id
            ' are left out. ISNULL maps a missing OperationBookId to 0, so such rows stay in
            ' unless that Id is 0.
            If Not bookPagos Is Nothing Then IsOperationBookId = String.Format(" AND ISNULL(tbl.OperationBookId,0) <> {0} ", bookPagos.Id)
            MgrOpDocTypesTableName = MaestraDAO.GetHeaderTableName("eFact_OperType")
            ' Restricts rows to operation types whose cfdtype is not 5. The same fragment is
            ' reused in every branch of the cursor source below.
            FilterMgrOpDocTypes = String.Format("and operationtype in (select num_doc from {0} where cfdtype not in (5) and num_doc > 0)", MgrOpDocTypesTableName)

            Dim sqlCta As String = "" : Dim BookNumDoc As Integer : Dim tableName As String

            For Each row As DataRow In dtBlq.Rows
                BookNumDoc = row.Item("cve_bloq")
                tableName = MaestraDAO.GetHeaderTableName(BookNumDoc)
                ' sqlCta becomes the cursor's source: the distinct (OperationBookId, OperationId)
                ' pairs of unsent rows across all books, with one SELECT per book joined by UNION.
                ' The login's quote is doubled only once here because this text sits directly in
                ' the outer batch, not inside the @sql literal.
                If sqlCta = "" Then
                    If FilterMgrSucursales Then
                        sqlCta = String.Format(" select OperationBookId, OperationId from {0} where isnull(isSent,0) = 0 and EmisorName in (select sucursal from {1} where AsignadoAUsuario='{2}') {3} group by OperationBookId, OperationId ", tableName, MgrBloqTableName, Replace(gUsuario.Login, "'", "''"), FilterMgrOpDocTypes)
                    Else
                        sqlCta = String.Format(" select OperationBookId, OperationId from {0} where isnull(isSent,0) = 0 {1} group by OperationBookId, OperationId ", tableName, FilterMgrOpDocTypes)
                    End If
                Else
                    If FilterMgrSucursales Then
                        sqlCta = String.Format(" {0} union {2}select OperationBookId, OperationId from {1} where isnull(isSent,0) = 0 and EmisorName in (select sucursal from {3} where AsignadoAUsuario='{4}') {5} group by OperationBookId, OperationId ", sqlCta, tableName, vbCrLf, MgrBloqTableName, Replace(gUsuario.Login, "'", "''"), FilterMgrOpDocTypes)
                    Else
                        sqlCta = String.Format(" {0} union {2}select OperationBookId, OperationId from {1} where isnull(isSent,0) = 0 {3} group by OperationBookId, OperationId ", sqlCta, tableName, vbCrLf, FilterMgrOpDocTypes)
                    End If
                End If
            Next

            sql.Append(" declare @OperationBookId int " & vbCrLf)
            sql.Append(" declare @OperationId int " & vbCrLf)
            sql.Append(" declare @sql as nvarchar(max) " & vbCrLf)
            sql.Append(" Set @sql = '' " + vbCrLf)
            sql.Append(" declare @campos as varchar(max) " & vbCrLf)
            sql.Append(" declare @tabla as nvarchar(50) " & vbCrLf)

            ' The caller's column list goes into every SELECT the cursor builds, so it must name
            ' columns that exist in every operation header table. It lands inside a T-SQL string
            ' literal, so quotes in it must already be doubled.
            sql.Append(String.Format(" set @campos = '{0}' " & vbCrLf, FieldOperation))
            sql.Append(" declare #Cursor cursor local " & vbCrLf)
            sql.Append(" for " & vbCrLf)
            ' The cursor is LOCAL, so its name cannot collide with a cursor of another connection
            ' or batch.
            sql.Append(String.Format("{0}{1}", sqlCta, vbCrLf))
            sql.Append(" open #Cursor " & vbCrLf)
            sql.Append(" fetch #Cursor " & vbCrLf)
            sql.Append(" into @OperationBookId, @OperationId " & vbCrLf)
            sql.Append(" while @@fetch_status=0 " & vbCrLf)
            sql.Append(" begin " & vbCrLf)
            ' Each OperationBookId is used as a cve_bloq key into dbMAESTRA to find that operation
            ' book's header table. The value of @tabla is then concatenated into the dynamic text.
            sql.Append(" " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " & vbCrLf)
            sql.Append(" " & vbTab & "if @sql = '' " + vbCrLf)
            sql.Append("     begin " + vbCrLf)
            ' The first fetched pair creates #FE_Operation with SELECT INTO, and every later pair
            ' appends an INSERT. Each statement takes the single operation row whose NUM_DOC
            ' equals the fetched OperationId. For example, three pairs yield one SELECT INTO
            ' followed by two INSERTs. If the cursor yields no pair, @sql stays empty,
            ' #FE_Operation is never created, the exec below fails and the Catch supplies the
            ' result.
            sql.Append(" " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC = ' + cast(@OperationId as nvarchar(50)) + ') AND (IsGenerated = 1) '" + vbCrLf)
            sql.Append("     End" + vbCrLf)
            sql.Append("   Else begin " & vbCrLf)
            sql.Append("     set @sql = @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC = ' + cast(@OperationId as nvarchar(50)) + ') AND (IsGenerated = 1) '" + vbCrLf)
            sql.Append(" End" + vbCrLf)
            sql.Append(" fetch #Cursor " & vbCrLf)
            sql.Append(" into @OperationBookId, @OperationId " & vbCrLf)
            sql.Append(" End" + vbCrLf)
            sql.Append(" close #Cursor " & vbCrLf)
            sql.Append(" deallocate #Cursor " & vbCrLf)

            ' Second pass over the same books, this time appending to @sql one query per book.
            ' Each query left-joins the header rows to #FE_Operation on both key columns. Rows
            ' without an operation row are kept, with nulls in the FE_Operation.* columns.
            For Each row As DataRow In dtBlq.Rows
                BookNumDoc = row.Item("cve_bloq")
                tableName = MaestraDAO.GetHeaderTableName(BookNumDoc)
                If FilterMgrSeries Then
                    ' currentRow is 1 only for the first book, so only that query is written
                    ' without a leading union. Because UNION removes duplicate rows, identical
                    ' rows from two books appear once.
                    If currentRow = 1 Then
                        filtroOperationType = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                        ' The login is escaped to four quotes because it passes through two levels
                        ' of literal: the outer batch turns '''' into '' inside @sql, and exec
                        ' then reads that as one quote. For example, a'b is written a''''b here
                        ' and compared as a'b.
                        sql.Append(String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null) and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'')" & IsOperationBookId & "' ", tableName, filtroOperationType, MgrSerieTableName, Replace(gUsuario.Login, "'", "''''")))
                    Else
                        filtroOperationType = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                        sql.Append(String.Format("{2} set @sql = @sql + '  union  select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null) and tbl.FolioSeries in (select us.serie from {3} us where us.asignadoausuario=''{4}'')" & IsOperationBookId & "  '{2}", tableName, filtroOperationType, vbCrLf, MgrSerieTableName, Replace(gUsuario.Login, "'", "''''")))
                    End If
                Else
                    If currentRow = 1 Then
                        filtroOperationType = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                        sql.Append(String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null)" & IsOperationBookId & "' ", tableName, filtroOperationType))
                    Else
                        filtroOperationType = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                        sql.Append(String.Format("{2} set @sql = @sql + '  union  select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null)" & IsOperationBookId & "  '{2}", tableName, filtroOperationType, vbCrLf))
                    End If
                End If
                ' currentRow counts every book, so when series filtering is off too, only the
                ' first book gets no union.
                currentRow = currentRow + 1
            Next

            ' After the union, @sql also selects the raw contents of #FE_Operation. The temp table
            ' is then dropped in the same exec, since it does not exist outside it.
            sql.Append(" set @sql = @sql + ' select * from #FE_Operation ' " & vbCrLf)
            sql.Append(" set @sql = @sql + ' Drop Table #FE_Operation '" + vbCrLf)
            sql.Append(" exec(@sql)" + vbCrLf)

            result = Me.ExecuteDatatable(sql.ToString, Nothing, Nothing)
        Catch ex As Exception
            ' Any failure, in building or in running the batch, is swallowed here. The method then
            ' returns the result of GetComprobantesPendientesEnvioTableSS instead of throwing.
            result = GetComprobantesPendientesEnvioTableSS()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lists every invoice addressed to ClientRFC in the active books, newest first. The RFC's
    ''' quotes are doubled once because this SQL runs directly, without a nested exec.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable(ByVal ClientRFC As String) As DataTable
        Dim sql As String
        Dim tabla As DataTable
        Dim tabelaEnc As String
        Try

            sql = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)
            sql = ""
            Dim filtro As String = "UNION"
            Dim currentRow As Integer = 1
            Dim totalrow As Integer = tabla.Rows.Count

            Dim bloq As Integer
            For Each row As DataRow In tabla.Rows
                bloq = row.Item("cve_bloq")
                tabelaEnc = row.Item("tab_enc").ToString.Trim
                sql &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento, OperationType from {0} where (num_doc>0)and(ReceptorRFC='{1}')", tabelaEnc, Replace(ClientRFC, "'", "''"))
                ' A UNION follows every book except the last. For example, with three books,
                ' currentRow 1 and 2 add one while currentRow 3 adds none.
                sql &= IIf(totalrow > currentRow, String.Format("{0} {1} {0}", vbCrLf, filtro), "")
                currentRow = currentRow + 1
            Next
            ' This ORDER BY applies to the whole union, not to the last SELECT alone.
            sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        Return tabla
    End Function

    ''' <summary>
    ''' Like GetComprobantesEmitidosTable, but each invoice also carries SALDO and LIQUIDADO,
    ''' computed from the ledger entries that match it.
    ''' </summary>
    Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataTable
        Dim sql As String : Dim SaeDataBase As String : Dim tabla As DataTable : Dim tabelaEnc As String

        Try
            SaeDataBase = String.Empty
            ' The ledger database is the caller's EbookDataBase when IdSINFProject is non-zero,
            ' and otherwise CONFIG.DbSystem.
            If gGeneralConfig.IdSINFProject <> 0 Then
                SaeDataBase = EbookDataBase
            Else
                SaeDataBase = CONFIG.DbSystem
            End If

            sql = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)
            sql = ""
            Dim filtro As String = "UNION"
            Dim currentRow As Integer = 1
            Dim totalrow As Integer = tabla.Rows.Count

            Dim sqlClientJoin, sqlPolizasJoin, sqlPolizas, sqlGroupBy As String
            Dim bloq As Integer
            sqlClientJoin = "" : sqlPolizasJoin = "" : sqlPolizas = "" : sqlGroupBy = ""


            For Each row As DataRow In tabla.Rows
                bloq = row.Item("cve_bloq")
                tabelaEnc = row.Item("tab_enc").ToString.Trim

                ' The client join links the invoice's RFC to the client catalogue. The client's
                ' cvectacontable then finds ledger rows in that database's EPOLIZA whose
                ' numreferencia equals the invoice's folio.
                sqlClientJoin = String.Format(" LEFT OUTER JOIN {0} C ON F.ReceptorRFC=C.RFC AND C.NUM_DOC>0 ", (New CLS_MAESTRA()).GetHeaderTableName("eClient"))
                sqlPolizasJoin = String.Format(" LEFT OUTER JOIN [{0}].[DBO].EPOLIZA P ON C.CVECTACONTABLE=P.CVECTACONTABLE AND F.FOLIONUMBER=P.NUMREFERENCIA AND P.NUM_DOC > 0 ", SaeDataBase)
                ' SALDO is the sum of charges minus the sum of credits, with nulls counted as 0.
                ' For example, charges of 1000 and credits of 400 give 600 and LIQUIDADO 0. An
                ' invoice with no matching entries gets SALDO 0 and LIQUIDADO 1.
                sqlPolizas = String.Format(" , ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) AS SALDO, CASE WHEN (ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO ")
                ' The GROUP BY lists every selected invoice column, so the sums are computed once
                ' per invoice row. A column added to the SELECT must also be added here.
                sqlGroupBy = String.Format(" GROUP BY f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, f.UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType ")
                sql &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ as BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType {4} from {0} f {2} {3} where (f.num_doc>0)and(f.ReceptorRFC='{1}') {5} ", tabelaEnc, Replace(ClientRFC, "'", "''"), sqlClientJoin, sqlPolizasJoin, sqlPolizas, sqlGroupBy)
                sql &= IIf(totalrow > currentRow, String.Format("{0} {1} {0}", vbCrLf, filtro), "")
                currentRow = currentRow + 1
            Next
            sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        Return tabla
    End Function

    ''' <summary>
    ''' Adds two filters to the two-argument overload: an operation-type filter and a raw condition.
    ''' It also returns EstatusRelacion and sorts by InvoiceDate in ascending order.
    ''' </summary>
    Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDataBase As String, ByVal TipoOperacion As TipoOperacion, Optional ByVal Filtro As String = "") As DataTable
        Dim sql As String : Dim SaeDataBase As String : Dim tabla As DataTable : Dim tabelaEnc As String

        Try
            SaeDataBase = String.Empty
            If gGeneralConfig.IdSINFProject <> 0 Then
                SaeDataBase = EbookDataBase
            Else
                SaeDataBase = CONFIG.DbSystem
            End If
            sql = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)
            sql = ""
            Dim filtroUnion As String = "UNION"
            Dim currentRow As Integer = 1
            Dim totalrow As Integer = tabla.Rows.Count

            Dim sqlClientJoin, sqlPolizasJoin, sqlPolizas, sqlGroupBy, TipoOperacionFiltro As String
            Dim bloq As Integer
            sqlClientJoin = "" : sqlPolizasJoin = "" : sqlPolizas = "" : sqlGroupBy = "" : TipoOperacionFiltro = ""

            ' Keeps rows whose OperationType belongs to an eFact_OperType entry whose
            ' TipoOperacion equals the enum's integer value.
            If Not IsNothing(TipoOperacion) Then TipoOperacionFiltro = String.Format(" and OperationType in (select num_doc from {0} where TipoOperacion = {1})", (New CLS_MAESTRA()).GetHeaderTableName("eFact_OperType"), CInt(TipoOperacion))
            ' Filtro is appended after the type filter with a leading "and". For example, "x=1"
            ' becomes " and OperationType in (...) and x=1". It is inserted unchanged into every
            ' book's WHERE clause, so it may only use columns visible in each one.
            If Not String.IsNullOrEmpty(Filtro) Then TipoOperacionFiltro = String.Format("{1} and {0}", Filtro, TipoOperacionFiltro)

            For Each row As DataRow In tabla.Rows
                bloq = row.Item("cve_bloq")
                tabelaEnc = row.Item("tab_enc").ToString.Trim

                sqlClientJoin = String.Format(" LEFT OUTER JOIN {0} C ON F.ReceptorRFC=C.RFC AND C.NUM_DOC>0 ", (New CLS_MAESTRA()).GetHeaderTableName("eClient"))
                sqlPolizasJoin = String.Format(" LEFT OUTER JOIN [{0}].[DBO].EPOLIZA P ON C.CVECTACONTABLE=P.CVECTACONTABLE AND F.FOLIONUMBER=P.NUMREFERENCIA AND P.NUM_DOC > 0 ", SaeDataBase)
                sqlPolizas = String.Format(" , ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) AS SALDO, CASE WHEN (ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO ")
                sqlGroupBy = String.Format(" GROUP BY f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, f.UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusRelacion ")
                sql &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ as BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusRelacion  {4} from {0} f {2} {3} where (f.num_doc>0)and(f.ReceptorRFC='{1}') {6} {5} ", tabelaEnc, Replace(ClientRFC, "'", "''"), sqlClientJoin, sqlPolizasJoin, sqlPolizas, sqlGroupBy, TipoOperacionFiltro)
                sql &= IIf(totalrow > currentRow, String.Format("{0} {1} {0}", vbCrLf, filtroUnion), "")
                currentRow = currentRow + 1
            Next
            sql &= String.Format("{0}{1}ORDER BY InvoiceDate", vbCrLf, Space(1))
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        Return tabla
    End Function


    ''' <summary>
    ''' Lists the invoices of every active book whose InvoiceDate falls on the calendar day of
    ''' Fecha, newest first.
    ''' </summary>
    Public Function GetComprobantesEmitidosByFecha(ByVal Fecha As Date) As DataTable
        Dim sql As String
        Dim tabla As DataTable
        Dim tabelaEnc As String
        Try

            sql = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)
            sql = ""
            Dim filtro As String = "UNION"
            Dim currentRow As Integer = 1
            Dim totalrow As Integer = tabla.Rows.Count

            Dim fechaActual As Date = Fecha
            ' Subtracts each time component in turn to reach midnight. For example, 14:35:20.500
            ' becomes 00:00:00.000.
            fechaActual = fechaActual.AddHours(-1 * Fecha.Hour)
            fechaActual = fechaActual.AddMinutes(-1 * fechaActual.Minute)
            fechaActual = fechaActual.AddSeconds(-1 * fechaActual.Second)
            fechaActual = fechaActual.AddMilliseconds(-1 * fechaActual.Millisecond)

            ' The upper bound is 23:59:59.997 of the same day. If InvoiceDate is a SQL Server
            ' datetime, whose ticks fall on .000, .003 and .007, then .997 is its last value
            ' before midnight, whereas .999 would round up into the next day.
            Dim fechaFinal As Date = fechaActual.AddHours(23)
            fechaFinal = fechaFinal.AddMinutes(59)
            fechaFinal = fechaFinal.AddSeconds(59)
            fechaFinal = fechaFinal.AddMilliseconds(997)

            ' The parts are written without zero padding, for example 0:0:0.0 for midnight. SQL
            ' Server reads the result as text, so the meaning of the date parts depends on the
            ' session's date settings.
            Dim ffDesde As String = fechaActual.Year.ToString & "-" & fechaActual.Month.ToString & "-" & fechaActual.Day.ToString _
            & " " & fechaActual.Hour.ToString & ":" & fechaActual.Minute.ToString & ":" & fechaActual.Second.ToString & "." & fechaActual.Millisecond.ToString

            Dim ffHasta As String = fechaFinal.Year.ToString & "-" & fechaFinal.Month.ToString & "-" & fechaFinal.Day.ToString _
            & " " & fechaFinal.Hour.ToString & ":" & fechaFinal.Minute.ToString & ":" & fechaFinal.Second.ToString & "." & fechaFinal.Millisecond.ToString


            Dim bloq As Integer
            For Each row As DataRow In tabla.Rows
                bloq = row.Item("cve_bloq")
                tabelaEnc = row.Item("tab_enc").ToString.Trim
                sql &= String.Format("select NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,isPaid, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0) and (InvoiceDate between '{1}' and '{2}')", tabelaEnc, ffDesde, ffHasta)
                sql &= IIf(totalrow > currentRow, String.Format("{0} {1} {0}", vbCrLf, filtro), "")
                currentRow = currentRow + 1
            Next
            sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        Return tabla
    End Function


    ''' <summary>
    ''' Lists every invoice whose ClaveCliente equals the given key in the active books, newest
    ''' first. It uses the same UNION pattern as GetComprobantesEmitidosTable, with the key's quotes
    ''' doubled once.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String) As DataTable
        Dim sql As String
        Dim tabla As DataTable
        Dim tabelaEnc As String
        Try

            sql = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)
            sql = ""
            Dim filtro As String = "UNION"
            Dim currentRow As Integer = 1
            Dim totalrow As Integer = tabla.Rows.Count

            Dim bloq As Integer
            For Each row As DataRow In tabla.Rows
                bloq = row.Item("cve_bloq")
                tabelaEnc = row.Item("tab_enc").ToString.Trim
                sql &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (ClaveCliente='{1}')", tabelaEnc, Replace(ClaveCliente, "'", "''"))
                sql &= IIf(totalrow > currentRow, String.Format("{0} {1} {0}", vbCrLf, filtro), "")
                currentRow = currentRow + 1
            Next
            sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            tabla = Me.ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        Return tabla
    End Function


End Class
