' Builds dynamic T-SQL batches that list the invoices issued in a given year and month, read from
' the main book table and the monthly book table registered in dbCONF_BLOQ. Both methods first
' collect the distinct OperationBookId values found in those book tables. They then emit a cursor
' that copies matching operation rows (generated, positive document number, invoice date in the
' period) into a #FE_Operation temp table, and append per-book selects joined to that temp table.
' All of that text is accumulated in @sql and run by a single exec, so the temp table lives only
' inside that one dynamic batch. The current user's branch and series assignments narrow the rows,
' and one method adds a per-invoice balance from a policy table in another database.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.DATA
Imports System.Xml.Serialization
Imports LORVAVEX.XMLSerialize
Imports System.ServiceModel
Imports CPFDI = LORVAVEX.MINETRA.CFDLib.v4.CPFDI
Imports CPFDIType = LORVAVEX.MINETRA.CFDLib.v4.CPFDITypes
Imports CPFDICloudServices = LORVAVEX.MINETRA.CFDLib.v4.CloudServices
Imports Oracle.ManagedDataAccess.Client
Imports Oracle.ManagedDataAccess.Types
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the period's invoices with their operation fields, plus a Saldo (charges minus
    ''' credits) and a Liquidado flag taken from the policy table in database BaseDatos.
    ''' FieldOperation is inlined into a T-SQL literal as extra select items for the temp table, and
    ''' CamposSimples is appended to the group-by list. Because the select uses FE_Operation.*,
    ''' CamposSimples must name those same columns qualified as FE_Operation and start with a comma.
    ''' Returns Nothing when the last book table read has no rows.
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTable33NC(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Try
            Dim oSQUERY As String
            Dim oNameBook As String
            Dim oSumaryTable As DataTable

            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            ' P_TableHed is the ePoliza header table, joined below as Ep to compute the balance;
            ' oTabla_eClient maps the receptor RFC to an accounting account.
            Dim P_TableHed As String = oMAESTRA.GetHeaderTableName("ePoliza")
            Dim oTabla_eClient As String = oMAESTRA.GetHeaderTableName("eClient")

            Dim oBAL As New BusinessLayer.CLS_SerieBAL
            Dim Series As String = oBAL.GetSeriesNotasCreditoQueryPart
            Dim SeriesBiz As String = ""
            ' Lets a policy row count when it has no reference series or its reference series
            ' equals the invoice series (empty string when the invoice has none), plus whatever
            ' condition Series adds inside the same parenthesis. Each '''' becomes '' once the
            ' outer batch literal is parsed, which is an empty-string literal inside @sql.
            SeriesBiz = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", Series)
            Dim SucursalQueryPart As String = String.Empty
            Dim TablaUserSucursal As String = oMAESTRA.GetHeaderTableName("eFact_UserSucursal")
            ' The branch restriction applies only when the eFact_UserSucursal table is registered
            ' and GetUserSucursal("0=0") returns at least one row; otherwise no branch filter is
            ' added.
            If Not String.IsNullOrEmpty(TablaUserSucursal) Then
                'Verificamos si hay suscripciones
                Dim Suscripciones As New BusinessLayer.CLS_UserSucursalBAL
                Dim SuscripcionesList As List(Of EntityObjects.CLS_UserSucursalInfo) = Suscripciones.GetUserSucursal("0=0")
                If SuscripcionesList.Count > 0 Then
                    ' Keeps operations issued at a branch assigned to the current login, or with
                    ' no ExpedidoEn at all. The login passes through two literal levels, the batch
                    ' string and then @sql, so each apostrophe is quadrupled: a'b is written
                    ' a''''b, becomes a''b in @sql and compares as a'b when exec runs.
                    SucursalQueryPart = String.Format(" and (ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') or ExpedidoEn is null ) ", TablaUserSucursal, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
                End If
            End If
            'Ver si hay series asignadas para el usuario
            Dim SerieQueryPart As String = String.Empty
            Dim TablaUserSerie As String = oMAESTRA.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TablaUserSerie) Then
                Dim SeriesPermitidas As New BusinessLayer.CLS_UserSerieBAL
                Dim SeriesPermitidasList As List(Of EntityObjects.CLS_UserSerieInfo) = SeriesPermitidas.GetUserSerie("0=0")
                If SeriesPermitidasList.Count > 0 Then
                    ' Same gating as the branch filter, against eFact_UserSerie; when active, only
                    ' invoices whose FolioSeries is assigned to the current login are returned.
                    SerieQueryPart = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", TablaUserSerie, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
                End If
            End If

            ' Format with "0#" pads one-digit values to two, so Anio 2024 and Mes 3 yield the
            ' prefix followed by 202403.
            oNameBook = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            ' Matches either the main book, whose description is the bare prefix, or the book for
            ' this month, so oSumaryTable holds the rows for those two descriptions.
            oNameBook = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, oNameBook)
            oSQUERY = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", oNameBook)
            oSumaryTable = ExecuteDatatable(oSQUERY, Nothing, Nothing)

            Dim oSQL As String = String.Empty
            Dim oBookId As Integer

            Dim oTotalReg As Integer = oSumaryTable.Rows.Count
            Dim oACTReg As Integer = 1
            Dim oMainBook As String
            ' Header table of the main book, used below to leave it out of the result selects.
            oMainBook = oMAESTRA.GetHeaderTableName(m_BookNamePrefix)

            Dim oOperationBookCars As String = String.Empty
            ' Builds a query returning each non-null OperationBookId referenced by the books;
            ' UNION removes ids that appear in more than one book, so the cursor visits each
            ' operation table once.
            For Each oRow As DataRow In oSumaryTable.Rows
                oBookId = CInt(oRow!cve_bloq)
                oNameBook = oMAESTRA.GetHeaderTableName(oBookId)

                If String.IsNullOrEmpty(oOperationBookCars) Then
                    oOperationBookCars = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", oNameBook)
                Else
                    oOperationBookCars = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", oOperationBookCars, oNameBook)

                End If
            Next

            ' The cursor looks up each operation book's header table in dbMAESTRA and only writes
            ' text into @sql: the first table gets SELECT ... INTO #FE_Operation, later ones
            ' INSERT INTO it. The temp table is created by exec(@sql) itself, so every statement
            ' that reads it must also be appended to @sql rather than run in the outer batch. Mes
            ' and Anio are inlined as numbers, and FieldOperation must fit inside a single-quoted
            ' literal.
            oSQL = "declare @OperationBookId int " &
                    " declare @sql as nvarchar(max) " &
                    " Set @sql = '' " &
                    " declare @campos as varchar(max) " &
                    " declare @camposS as varchar(max) " &
                    " declare @tabla as nvarchar(50) " &
                    " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, cxcFolioPolizaCanc as cxcFolioPolizaCanc," & FieldOperation & "' " &
                    " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc" & CamposSimples & "' " &
                    " declare #Cursor cursor local " &
                    " for " & oOperationBookCars &
                    " open #Cursor " &
                    " fetch #Cursor " &
                    " into @OperationBookId " &
                    " while @@fetch_status=0 " &
                    " begin " &
                    " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " &
                    " 	if @sql = '' " &
                    "     begin " &
                    " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio &
                    SucursalQueryPart &
                    "'     End" &
                    "   Else begin " &
                    "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio &
                    SucursalQueryPart &
                    "' End" &
                    " fetch #Cursor " &
                    " into @OperationBookId " &
                    " End" &
                    " close #Cursor " &
                    " deallocate #Cursor "

            Dim EstadoCuentaPago As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each oRow As DataRow In oSumaryTable.Rows
                oBookId = CInt(oRow!cve_bloq)
                oNameBook = oMAESTRA.GetHeaderTableName(oBookId)
                ' Only book tables whose header name differs from the main book's, compared
                ' ignoring case, get a result select; the main book contributes only through the
                ' operation ids gathered above.
                If String.Compare(oNameBook, oMainBook, True) <> 0 Then
                    If oNameBook = oMainBook Then
                        oSQL = oSQL & String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT, tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", oNameBook, EstadoCuentaPago, SerieQueryPart)
                    Else
                        ' Each invoice is matched to one client by RFC: the highest cvectacontable
                        ' among clients with that RFC, or the one whose num_doc equals IDCliente
                        ' when that is set. Policy rows for that account and folio give Saldo =
                        ' sum(cargo) - sum(credito); Liquidado is 1 when Saldo rounded to two
                        ' decimals is 0, e.g. 100.004 charged and 100 credited gives 0.004,
                        ' rounded 0.00. An invoice with no matching policy row also gets Saldo 0
                        ' and Liquidado 1. Doubling ] and ' in BaseDatos keeps the name inside []
                        ' and the literal.
                        oSQL = oSQL & String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull( round(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)),2), 0)=0 then 1 else 0 end) as bit) as Liquidado from {0} tbl  left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and  cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )  LEFT OUTER JOIN [" & Replace(Replace(BaseDatos, "]", "]]"), "'", "''") & "].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  tbl.FolioNumber=ep.numreferencia and ep.num_doc > 0 " & SeriesBiz &
                        "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId ) where (tbl.num_doc>0) {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ',FE_Operation.FolioNumber'", oNameBook, oTabla_eClient, P_TableHed, SerieQueryPart)

                    End If
                    oACTReg = oACTReg + 1
                End If
            Next
            ' The drop runs inside the same exec, the only scope where #FE_Operation exists.
            oSQL = oSQL & " set @sql = @sql + ' Drop Table #FE_Operation' "
            oSQL = oSQL & " exec(@sql)"

            ' After the loop oNameBook holds the header table of the last dbCONF_BLOQ row read;
            ' the batch runs only if that table has rows, otherwise the method falls through to
            ' Return Nothing.
            Dim oQuery As String = "select * from " & oNameBook & ""
            Dim otabless As DataTable = ExecuteDatatable(oQuery, Nothing, Nothing)
            If otabless.Rows.Count > 0 Then
                Return ExecuteDatatable(oSQL, Nothing, Nothing)
            End If


        Catch ex As Exception
            ' Rethrows the original exception unchanged, stack trace included.
            Throw
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the period's invoices from every book found, main book included, joined to their
    ''' operation rows and each row's ExpedidoEn, with branch and series filters when the user has
    ''' assignments. Selects for different books are combined with UNION, which also drops duplicate
    ''' rows. If running the batch fails, it returns GetComprobantesEmitidosTable for the same year
    ''' and month instead.
    ''' </summary>
    Public Function GetComprobantesEmitidosTableSS(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            Dim oSQUERY As String
            Dim oNameBook As String
            Dim oSQL As String = String.Empty
            Dim oBookId As Integer
            Dim oSumaryTable As DataTable
            Dim oUnional As String
            Dim oBookStrAnio As String
            Dim oBookStrMes As String

            'ver si tiene sucursales el usuario
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            Dim TieneSucursales As Boolean = False
            Dim TablaUserSucursal As String = oMAESTRA.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(TablaUserSucursal) Then
                'Verificamos si hay suscripciones
                Dim Suscripciones As New BusinessLayer.CLS_UserSucursalBAL
                Dim SuscripcionesList As List(Of EntityObjects.CLS_UserSucursalInfo) = Suscripciones.GetUserSucursal("0=0")
                If SuscripcionesList.Count > 0 Then
                    ' Only a flag is kept here; the branch condition is written inline where the
                    ' temp table is filled.
                    TieneSucursales = True
                End If
            End If
            'Ver si hay series asignadas para el usuario
            Dim EsUsuarioAsignadoSerie As Boolean = False
            Dim TablaUserSerie As String = oMAESTRA.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TablaUserSerie) Then
                Dim SeriesPermitidas As New BusinessLayer.CLS_UserSerieBAL
                Dim SeriesPermitidasList As List(Of EntityObjects.CLS_UserSerieInfo) = SeriesPermitidas.GetUserSerie("0=0")
                If SeriesPermitidasList.Count > 0 Then
                    EsUsuarioAsignadoSerie = True
                End If
            End If



            oBookStrAnio = Format(Anio, "0#")
            oBookStrMes = Format(Mes, "0#")
            oNameBook = m_BookNamePrefix & oBookStrAnio & oBookStrMes
            oNameBook = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, oNameBook)
            oSQUERY = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", oNameBook)
            oSumaryTable = ExecuteDatatable(oSQUERY, Nothing, Nothing)

            oSQL = ""
            ' Separator written between per-book selects; see the count check at the end of the
            ' loop.
            oUnional = "UNION"
            Dim oTotalReg As Integer = oSumaryTable.Rows.Count
            Dim oACTReg As Integer = 1

            Dim oOperationBookCars As String = ""
            For Each oRow As DataRow In oSumaryTable.Rows
                oBookId = CInt(oRow!cve_bloq)
                oNameBook = oMAESTRA.GetHeaderTableName(oBookId)

                If oOperationBookCars = "" Then
                    oOperationBookCars = String.Format(" select OperationBookId from {0} where operationbookid is not null  group by OperationBookId ", oNameBook)
                Else
                    oOperationBookCars = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null  group by OperationBookId ", oOperationBookCars, oNameBook)
                End If
            Next

            oSQL = "declare @OperationBookId int "
            oSQL = oSQL & " declare @sql as nvarchar(max) "
            oSQL = oSQL & " Set @sql = '' "
            oSQL = oSQL & " declare @campos as varchar(max) "
            oSQL = oSQL & " declare @tabla as nvarchar(50) "

            ' The temp table carries only ExpedidoEn beyond the key columns, so FE_Operation.*
            ' adds OperationBookId, OperationId and ExpedidoEn to each row.
            oSQL = oSQL & " set @campos = ' ExpedidoEn ' "
            oSQL = oSQL & " declare #Cursor cursor local "
            oSQL = oSQL & " for "
            oSQL = oSQL & oOperationBookCars

            oSQL = oSQL & " open #Cursor "
            oSQL = oSQL & " fetch #Cursor "
            oSQL = oSQL & " into @OperationBookId "
            oSQL = oSQL & " while @@fetch_status=0 "
            oSQL = oSQL & " begin "
            oSQL = oSQL & " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            oSQL = oSQL & " 	if @sql = '' "
            oSQL = oSQL & "     begin "
            If TieneSucursales Then
                ' Unlike the other method's branch filter, operations with a null ExpedidoEn are
                ' not kept when the user has branches, since IN never matches null. The login is
                ' quadrupled for the same two literal levels.
                oSQL = oSQL & " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TablaUserSucursal, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
                oSQL = oSQL & "'"
            Else
                oSQL = oSQL & " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & "'"
            End If
            oSQL = oSQL & "     End"
            oSQL = oSQL & "   Else begin "
            If TieneSucursales Then
                oSQL = oSQL & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TablaUserSucursal, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''")) & "'"

            Else
                oSQL = oSQL & "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & "'"
            End If
            oSQL = oSQL & " End"
            oSQL = oSQL & " fetch #Cursor "
            oSQL = oSQL & " into @OperationBookId "
            oSQL = oSQL & " End"
            oSQL = oSQL & " close #Cursor "
            oSQL = oSQL & " deallocate #Cursor "

            For Each oRow As DataRow In oSumaryTable.Rows
                oBookId = CInt(oRow!cve_bloq)
                oNameBook = oMAESTRA.GetHeaderTableName(oBookId)
                ' The inner join drops invoices that have no operation row from this period
                ' passing the branch filter.
                Dim EstadoCuentaPago As String = " INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
                If EsUsuarioAsignadoSerie Then
                    ' The series restriction is applied per book against eFact_UserSerie for the
                    ' current login.
                    oSQL = oSQL & String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') ' ",
                    oNameBook, EstadoCuentaPago, TablaUserSerie, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
                Else
                    oSQL = oSQL & String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) ' ",
                    oNameBook, EstadoCuentaPago)
                End If

                ' Appends UNION after every select but the last: with two books, oACTReg is 1
                ' after the first (2 > 1, UNION added) and 2 after the second (2 > 2 is false,
                ' nothing added).
                oSQL = oSQL & IIf(oTotalReg > oACTReg, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, oUnional), "")

                oACTReg = oACTReg + 1
            Next
            oSQL = oSQL & " set @sql = @sql + ' Drop Table #FE_Operation' "
            oSQL = oSQL & " exec(@sql)"
            Try
                Return ExecuteDatatable(oSQL, Nothing, Nothing)
            Catch ex As Exception
                ' Any failure running the batch lands here, for instance when no operation ids
                ' exist, so #FE_Operation is never created before the selects read it.
                Return GetComprobantesEmitidosTable(Anio, Mes)
            End Try

        Catch ex As Exception
            Throw ex

        End Try

    End Function


End Class
