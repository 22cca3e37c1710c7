' Builds and runs one T-SQL batch that lists the comprobantes of a given month together with
' columns taken from the operations they came from. Each method first reads dbCONF_BLOQ for the
' books named by the class prefix, either alone or followed by year and month. A server-side
' cursor then walks every distinct OperationBookId found in those books and copies that month's
' generated operations into the temporary table #FE_Operation. The per-book comprobante selects
' are appended to the same dynamic string and joined to #FE_Operation, so creating, using and
' dropping the temp table all happen inside one exec. The 33 variant also adds a ledger balance
' from another database and cancellation details.
Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Methods"
    ''' <summary>
    ''' Returns comprobantes of the period's books with FE_Operation.* appended. FieldOperation is a
    ''' column list read from each operation header table and is pasted inside a T-SQL string
    ''' literal, so it must not contain single quotes of its own.
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTable(ByVal Anio As Integer, _
                                                    ByVal Mes As Integer, _
                                                    ByVal FieldOperation As String) As DataTable
        Try
            Dim l_SQL As String
            Dim l_eClientTable As String
            Dim l_dtListaBloqueos As DataTable
            Dim l_Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim l_iCount As Integer
            Dim l_iIndex As Integer
            Dim AditionalWhere0 As String = String.Empty
            ' The branch filter is built only when the eFact_UserSucursal book resolves to a
            ' header table and GetUserSucursal returns at least one row; otherwise operations of
            ' every branch are kept.
            Dim TablaFacturasSucursal As String = l_Maestra.GetHeaderTableName("eFact_UserSucursal")

            If Not String.IsNullOrEmpty(TablaFacturasSucursal) Then
                Dim l_UserSucursalBAL As New BusinessLayer.CLS_UserSucursalBAL
                Dim l_oUserSucursal As List(Of CLS_UserSucursalInfo) = l_UserSucursalBAL.GetUserSucursal("0=0")
                If l_oUserSucursal.Count > 0 Then
                    ' The filter lands inside a literal of the outer batch and then inside @sql,
                    ' so quotes are doubled twice. A login ab'c becomes ab''''c here, ab''c in
                    ' @sql, and ab'c when exec runs it.
                    AditionalWhere0 = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", _
                                                   TablaFacturasSucursal, _
                                                   Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            Dim AditionalWhere As String = String.Empty
            Dim TablaEFactUserSerie As String = l_Maestra.GetHeaderTableName("eFact_UserSerie")

            If Not String.IsNullOrEmpty(TablaEFactUserSerie) Then
                Dim l_UserSerieBAL As New BusinessLayer.CLS_UserSerieBAL
                Dim l_oUserSerie As List(Of CLS_UserSerieInfo) = l_UserSerieBAL.GetUserSerie("0=0")
                If l_oUserSerie.Count > 0 Then
                    ' Uses the same double escaping as the branch filter, but this filter goes
                    ' into the per-book comprobante selects and keeps only series assigned to the
                    ' current login.
                    AditionalWhere = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", _
                                                   TablaEFactUserSerie, _
                                                   Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            ' Format with "0#" pads to at least two digits, so Anio 2024 and Mes 3 give the prefix
            ' followed by 202403. Books named either that or the bare prefix are selected.
            l_eClientTable = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            l_eClientTable = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, l_eClientTable)

            l_SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", l_eClientTable)

            l_dtListaBloqueos = Me.ExecuteDatatable(l_SQL, Nothing, Nothing)
            l_SQL = String.Empty

            l_iCount = l_dtListaBloqueos.Rows.Count
            ' l_iIndex starts at 1 so that the last book, where it equals l_iCount, gets no
            ' trailing UNION ALL.
            l_iIndex = 1

            Dim l_SelectOperationBookId As String = String.Empty
            ' Collects the OperationBookId values referenced by each book. UNION between the
            ' per-table queries removes duplicates, so the cursor visits each operation book once.
            For Each l_Row As DataRow In l_dtListaBloqueos.Rows
                l_eClientTable = l_Maestra.GetHeaderTableName(CInt(l_Row("cve_bloq")))
                If String.IsNullOrEmpty(l_SelectOperationBookId) Then
                    l_SelectOperationBookId = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", l_eClientTable)
                Else
                    l_SelectOperationBookId = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", l_SelectOperationBookId, l_eClientTable)
                End If
            Next

            ' The cursor turns each operation book id into its header table through
            ' dbMAESTRA.tab_enc. The first pass writes SELECT ... INTO #FE_Operation, which
            ' creates the temp table with the @campos columns; later passes write INSERT INTO, so
            ' every operation table must yield the same column list. Mes and Anio are pasted as
            ' plain numbers into the InvoiceDate filter.
            l_SQL = "declare @OperationBookId int " & _
                " declare @sql as nvarchar(max) " & _
                " Set @sql = '' " & _
                " declare @campos as varchar(max) " & _
                " declare @tabla as nvarchar(50) " & _
                " set @campos = '" & FieldOperation & "' " & _
                " declare #Cursor cursor local " & _
                " for " & l_SelectOperationBookId & _
                " open #Cursor " & _
                " fetch #Cursor " & _
                " into @OperationBookId " & _
                " while @@fetch_status=0 " & _
                " begin " & _
                " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId" & _
                "  	if @sql = ''" & _
                "      begin " & _
                " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla " & _
                " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & AditionalWhere0 & "'    " & _
                " End " & _
                "  Else" & _
                " begin " & _
                "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla " & _
                " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & AditionalWhere0 & "' End" & _
                " fetch #Cursor " & _
                " into @OperationBookId " & _
                " End" & _
                " close #Cursor " & _
                " deallocate #Cursor "

            ' INNER JOIN drops comprobantes whose OperationBookId and OperationId pair has no row
            ' in #FE_Operation.
            Dim l_WhereOperation As String = " INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            ' This loop only appends text to @sql. A temp table created by exec exists only inside
            ' that exec, so every statement that reads #FE_Operation has to travel in the same
            ' string.
            For Each l_Row As DataRow In l_dtListaBloqueos.Rows
                l_eClientTable = l_Maestra.GetHeaderTableName(CInt(l_Row("cve_bloq")))

                ' Se Reemplaza ISNULL(tbl.UUID,'') AS UUID, ya existe la columna en la tabla Provocando error en los reportes
                l_SQL &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                             "ISNULL(tbl.UUID,'''') AS UUID,tbl.InvoiceDate, " & _
                                             "tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                             "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                             "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," & _
                                             "FE_Operation.*" & _
                                             " from {0} tbl {1} where (tbl.num_doc>0) {2}' ", l_eClientTable, l_WhereOperation, AditionalWhere)
                ' With two books, the first pass has l_iIndex 1 below l_iCount 2 and appends UNION
                ' ALL. The second pass has 2 and appends nothing, giving select A UNION ALL select
                ' B.
                l_SQL &= IIf(l_iCount > l_iIndex, String.Format("set @sql = @sql + '{0} UNION ALL {0}' ", vbCrLf), "")
                l_iIndex += 1
            Next

            ' The drop is part of @sql, so it runs after the union select inside the same exec.
            l_SQL &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            l_SQL &= " exec(@sql)"

            ' The result set of the batch is the union run by exec(@sql), and that union becomes
            ' the returned table.
            Return Me.ExecuteDatatable(l_SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesEmitidosWithOperationTable33(ByVal Anio As Integer, _
                                                    ByVal Mes As Integer, _
                                                    ByVal FieldOperation As String, _
                                                    ByVal CamposSimples As String, _
                                                    ByVal BaseDatos As String) As DataTable
        Try
            Dim l_SQL As String
            Dim l_eClientTable As String
            Dim l_dtListaBloqueos As DataTable

            Dim l_Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

            Dim l_QueryPCTable As String = l_Maestra.GetHeaderTableName("ePoliza")
            Dim l_QueryClients As String = l_Maestra.GetHeaderTableName("eClient")
            ' The text returned here is placed inside the closing parenthesis of AditionalWhere2,
            ' right after the SerieReferencia tests, so it has to be empty or begin with a logical
            ' operator.
            Dim l_SerieNotaCredito As String = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
            ' Ledger rows count when they have no SerieReferencia or when it equals the
            ' comprobante's series. Each '''' becomes '' in @sql, which is an empty literal once
            ' executed.
            Dim AditionalWhere2 As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", l_SerieNotaCredito)

            Dim AditionalWhere0 As String = String.Empty
            Dim TablaFacturasSucursal As String = l_Maestra.GetHeaderTableName("eFact_UserSucursal")

            If Not String.IsNullOrEmpty(TablaFacturasSucursal) Then
                Dim l_UserSucursalBAL As New BusinessLayer.CLS_UserSucursalBAL
                Dim l_oUserSucursal As List(Of CLS_UserSucursalInfo) = l_UserSucursalBAL.GetUserSucursal("0=0")
                If l_oUserSucursal.Count > 0 Then
                    ' Unlike the method above, operations with a null ExpedidoEn are kept even
                    ' when branch restrictions exist.
                    AditionalWhere0 = String.Format(" and (ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') or ExpedidoEn is null ) ", _
                                                   TablaFacturasSucursal, _
                                                   Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            Dim AditionalWhere As String = String.Empty
            Dim TablaEFactUserSerie As String = l_Maestra.GetHeaderTableName("eFact_UserSerie")

            If Not String.IsNullOrEmpty(TablaEFactUserSerie) Then
                Dim l_UserSerieBAL As New BusinessLayer.CLS_UserSerieBAL
                Dim l_oUserSerie As List(Of CLS_UserSerieInfo) = l_UserSerieBAL.GetUserSerie("0=0")
                If l_oUserSerie.Count > 0 Then
                    AditionalWhere = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", _
                                                   TablaEFactUserSerie, _
                                                   Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If

            l_eClientTable = m_BookNamePrefix & Format(Anio, "0#") & Format(Mes, "0#")
            l_eClientTable = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, l_eClientTable)

            l_SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", l_eClientTable)

            l_dtListaBloqueos = Me.ExecuteDatatable(l_SQL, Nothing, Nothing)
            l_SQL = String.Empty

            Dim l_iCount As Integer = l_dtListaBloqueos.Rows.Count
            Dim l_iIndex As Integer = 1

            ' This is the header table of the bare prefix book; books that resolve to it are left
            ' out of the union below.
            Dim l_ComprobantTable As String = l_Maestra.GetHeaderTableName(m_BookNamePrefix)

            ' The LEFT JOIN on UUID to this table supplies MotivoSAT and FolioSustitucion, which
            ' stay null when no cancellation row matches.
            Dim l_eFactCancelacion As String = l_Maestra.GetHeaderTableName("eFactCancelacion")

            Dim l_SelectOperationBookId As String = String.Empty
            For Each l_Row As DataRow In l_dtListaBloqueos.Rows
                l_eClientTable = l_Maestra.GetHeaderTableName(CInt(l_Row("cve_bloq")))
                If String.IsNullOrEmpty(l_SelectOperationBookId) Then
                    l_SelectOperationBookId = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", l_eClientTable)
                Else
                    l_SelectOperationBookId = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", l_SelectOperationBookId, l_eClientTable)
                End If
            Next

            ' @camposS must list the columns that FieldOperation puts in the temp table, each
            ' preceded by a comma and qualified with FE_Operation. FE_Operation.* is selected next
            ' to SUM aggregates, so every temp column has to appear in the GROUP BY built from
            ' OperationBookId, OperationId, @camposS and FolioNumber. Example: FieldOperation
            ' "Campo1 as Campo1" pairs with CamposSimples ",FE_Operation.Campo1".
            l_SQL = "declare @OperationBookId int " & _
                   " declare @sql as nvarchar(max) " & _
                   " Set @sql = '' " & _
                   " declare @campos as varchar(max) " & _
                   " declare @camposS as varchar(max) " & _
                   " declare @tabla as nvarchar(50) " & _
                   " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, cxcFolioPolizaCanc as cxcFolioPolizaCanc," & FieldOperation & "' " & _
                   " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc" & CamposSimples & "' " & _
                   " declare #Cursor cursor local " & _
                   " for " & l_SelectOperationBookId & _
                   " open #Cursor " & _
                   " fetch #Cursor " & _
                   " into @OperationBookId " & _
                   " while @@fetch_status=0 " & _
                   " begin " & _
                   " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId" & _
                   "  	if @sql = ''" & _
                   "      begin " & _
                   " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla " & _
                   " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & AditionalWhere0 & "'    " & _
                   " End " & _
                   "  Else" & _
                   " begin " & _
                   "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla " & _
                   " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & AditionalWhere0 & "' End" & _
                   " fetch #Cursor " & _
                   " into @OperationBookId " & _
                   " End" & _
                   " close #Cursor " & _
                   " deallocate #Cursor "

            ' If the cursor found no operation book, @sql is still empty at this point and
            ' #FE_Operation is never created. This IF, closed by the END appended at the end,
            ' skips the comprobante selects and the drop in that case.
            l_SQL &= " set @sql = @sql + ' IF OBJECT_ID(''tempdb..#FE_Operation'') IS NOT NULL BEGIN'  "

            Dim l_WhereOperation As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

            For Each l_Row As DataRow In l_dtListaBloqueos.Rows
                l_eClientTable = l_Maestra.GetHeaderTableName(CInt(l_Row("cve_bloq")))

                ' String.Compare with True ignores case, so a book whose header table differs from
                ' l_ComprobantTable only in letter case is also left out.
                If String.Compare(l_eClientTable, l_ComprobantTable, True) <> 0 Then
                    If l_eClientTable = l_ComprobantTable Then
                        l_SQL &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, " & _
                                             "ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, " & _
                                             "tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent," & _
                                             "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT, " & _
                                             "tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                             "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, " & _
                                             "tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado" & _
                                             " from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", l_eClientTable, l_WhereOperation, AditionalWhere)
                    Else
                        ' Saldo is the sum of cargo minus the sum of credito over matching ledger
                        ' rows, or 0 when none match; Liquidado is 1 only when Saldo is 0. For
                        ' example, cargo 1000 and credito 400 give 600 and 0. The client is the
                        ' row with that RFC whose num_doc equals IDCliente, or the one with the
                        ' highest cvectacontable when IDCliente is 0 or null. Ledger rows then
                        ' join on account and numreferencia equal to FolioNumber.
                        l_SQL &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, " & _
                                             "ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate, " & _
                                             "tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                             "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                             "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," & _
                                             "FE_Operation.*, isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as Saldo,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as Liquidado, efact.MotivoSAT, efact.FolioSustitucion " & _
                                              " from {0} tbl  " & _
                                              "left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and  " & _
                                              "cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) " & vbCrLf & _
                                              "                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )  " & _
                                              "LEFT OUTER JOIN [" & BaseDatos & "].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  " & _
                                              "tbl.FolioNumber=ep.numreferencia and ep.num_doc > 0 " & AditionalWhere2 & _
                                              "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId ) LEFT OUTER JOIN {4} efact  On efact.UUID = tbl.UUID " & _
                                              "where (tbl.num_doc>0) {3} " & _
                                              "group by  " & _
                                              "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                              "tbl.UUID,tbl.InvoiceDate, " & _
                                              "tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                              "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.EstatusCancelacion,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                              "tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad,tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ',FE_Operation.FolioNumber, eFact.MotivoSAT, eFact.FolioSustitucion'", l_eClientTable, l_QueryClients, l_QueryPCTable, AditionalWhere, l_eFactCancelacion)
                    End If
                    l_iIndex += 1
                End If
            Next

            ' The drop and the closing END both go inside @sql, matching the IF ... BEGIN added
            ' before the loop.
            l_SQL &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            l_SQL &= " set @sql = @sql + ' END' "
            l_SQL &= " exec(@sql)"

            Return Me.ExecuteDatatable(l_SQL, Nothing, Nothing)
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace.
            Throw
        End Try
    End Function

#End Region

End Class
