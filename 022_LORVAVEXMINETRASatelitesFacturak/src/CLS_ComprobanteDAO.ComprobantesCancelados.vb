' Reads invoice header rows that are spread over one header table per active book, and returns
' them as DataTables. Every method reads the active books from dbCONF_BLOQ whose description
' starts with m_BookNamePrefix. It resolves each book's header table through
' CLS_MAESTRA.GetHeaderTableName, then joins one SELECT per table with UNION into a single query
' that runs once. The cancelled-document queries can also narrow rows to the current user's
' assigned series and branches, but only when those assignment tables are configured and hold
' rows. GetComprobantesCanceladosTableSS instead writes a whole T-SQL batch with a cursor and a
' temporary table, and runs it as one dynamic statement.
Imports framework = LORVAVEX.MINETRA.CoreFoundation
Imports data = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports ob = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports bal = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the cancelled documents (isCancelled=1, num_doc&gt;0) of all active books as one
    ''' UNION result. The rows may be filtered by the logged-in user's series, branches, both or
    ''' neither. IsCancelledSAT comes back as 0 where it is null.
    ''' </summary>
    Public Function GetComprobantesCanceladosTable() As DataTable
        Dim SQL As String, Union As String, NoRegs As Integer, Counter As Integer, iBooKId As Integer, strTable As String
        Dim dt As DataTable, MaestraDAO As data.CLS_MAESTRA
        Try
            MaestraDAO = New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            ' The branch filter is turned on only if GetHeaderTableName resolves a table for
            ' "eFact_UserSucursal" and GetUserSucursal returns at least one assignment. The
            ' condition "0=0" is always true, so the check is whether any assignment exists at
            ' all. With no assignments every user sees every branch.
            Dim bisUserSucursal As Boolean = False, sUserSucursalTable As String = MaestraDAO.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(sUserSucursalTable) Then
                Dim BALUserSucurSal As New bal.CLS_UserSucursalBAL, UserSucurSal As List(Of ob.CLS_UserSucursalInfo) = BALUserSucurSal.GetUserSucursal("0=0")
                If UserSucurSal.Count > 0 Then
                    bisUserSucursal = True
                End If
            End If

            ' Same test for series assignments, so the series filter exists only when the table is
            ' configured and not empty.
            Dim bIsOfSerie As Boolean = False, sUserSerieTable As String = MaestraDAO.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(sUserSerieTable) Then
                Dim BALUserSerie As New bal.CLS_UserSerieBAL, UserSerie As List(Of ob.CLS_UserSerieInfo) = BALUserSerie.GetUserSerie("0=0")
                If UserSerie.Count > 0 Then
                    bIsOfSerie = True
                End If
            End If

            ' Each quote in the login is doubled, because the login is placed once inside a
            ' single-quoted SQL literal (AsignadoAUsuario='...').
            Dim sLogin As String = Replace([GLOBAL].gUsuario.Login, "'", "''")

            ' Books are the dbCONF_BLOQ rows whose des_bloq starts with m_BookNamePrefix and whose
            ' estatus is 'A'. Their cve_bloq keys are then mapped to physical header tables.
            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            dt = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            ' NoRegs and Counter decide where UNION goes. With no active books the loop adds
            ' nothing and SQL stays empty.
            SQL = "" : Union = "UNION" : NoRegs = dt.Rows.Count : Counter = 1
            For Each dr As DataRow In dt.Rows
                iBooKId = dr.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                ' Both flags are fixed before the loop, so every book takes the same branch. Each
                ' part of the UNION therefore has the same column list, which UNION needs.
                If bIsOfSerie Then
                    If bisUserSucursal Then
                        ' Series and branch filter together. FolioSeries must be one of the user's
                        ' series, and EmisorName must be one of the user's branches (the Sucursal
                        ' column).
                        SQL &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber,tbl.UUID,tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, tbl.NoControl, tbl.CVE_BLOQ as BookId, tbl.OperationType, tbl.Moneda, tbl.Paridad, tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}') and tbl.EmisorName in (select Sucursal from {3} where AsignadoAUsuario='{2}')", strTable, sUserSerieTable, sLogin, sUserSucursalTable)
                    Else
                        SQL &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber,tbl.UUID,tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, tbl.NoControl, tbl.CVE_BLOQ as BookId, tbl.OperationType, tbl.Moneda, tbl.Paridad, tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}')", strTable, sUserSerieTable, sLogin)
                    End If
                ElseIf bisUserSucursal Then
                    ' Branch filter only. The document's EmisorName is matched against the
                    ' branches assigned to the login.
                    SQL &= String.Format("select tbl.CVE_BLOQ, tbl.NUM_DOC, tbl.FHA_ALTA, tbl.USUARIO, tbl.ULTIMOUSR, tbl.Email, tbl.FolioSeries, tbl.FolioNumber, " &
                                         " tbl.UUID, tbl.FechaTimbrado, tbl.FolioApprovalYear, tbl.FolioApprovalNumber, tbl.InvoiceDate, tbl.ReceptorRFC, tbl.ReceptorName, tbl.SubTotal," &
                                         " tbl.Descuento, tbl.IVA, tbl.IvaRetenido, tbl.IsrRetenido, tbl.Total, tbl.isSent, tbl.isCancelled, tbl.CancelledOn, " &
                                         " tbl.NoControl, " &
                                         " tbl.CVE_BLOQ as BookId, " &
                                         " tbl.OperationType, " &
                                         " tbl.Moneda, " &
                                         " tbl.Paridad, " &
                                         " tbl.CancelledOnSAT, IsNull( tbl.IsCancelledSAT,0) As IsCancelledSAT, " &
                                         " tbl.Departamento, tbl.MotivoSAT, tbl.FolioSustitucion " &
                                         "from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1) and tbl.EmisorName in (select Sucursal from {1} where AsignadoAUsuario='{2}')", strTable, sUserSucursalTable, sLogin)
                Else
                    ' No user filter, so all cancelled documents of the book are returned.
                    SQL &= String.Format("select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.FHA_ALTA,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " &
                                         "tbl.UUID, tbl.FechaTimbrado,tbl.FolioApprovalYear,tbl.FolioApprovalNumber,tbl.InvoiceDate,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento," &
                                         "tbl.IVA,tbl.IvaRetenido,tbl.IsrRetenido,tbl.Total,tbl.isSent,tbl.isCancelled,tbl.CancelledOn, " &
                                         "tbl.NoControl, " &
                                         "tbl.CVE_BLOQ as BookId, " &
                                         "tbl.OperationType, " &
                                         "tbl.Moneda, " &
                                         "tbl.Paridad, " &
                                         "tbl.CancelledOnSAT, IsNull(tbl.IsCancelledSAT,0) As IsCancelledSAT, " &
                                         "tbl.Departamento, tbl.MotivoSAT,tbl.FolioSustitucion " &
                                         "from {0} tbl where (tbl.num_doc>0)and(tbl.isCancelled=1)", strTable)
                End If

                ' A separator is added after every part but the last. With 3 books, Counter is 1
                ' and 2 on the first two passes, both below NoRegs=3, so they get "UNION". On the
                ' third pass Counter=3 and nothing is added. UNION also drops rows that are exact
                ' duplicates across tables.
                SQL &= IIf(NoRegs > Counter, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                Counter += 1
            Next
            Return SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString, 999)
        Catch ex As Exception
            ' The error is written to the console and raised again as a new exception whose
            ' message names the method.
            Dim sMsg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesCanceladosTable: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns cancelled documents of all books, joined to their operation records and to the
    ''' cancellation table for MotivoSAT and FolioSustitucion. The whole T-SQL batch is built as
    ''' text and run at once. Only rows whose operation was generated and cancelled (and, with the
    ''' branch filter, issued from one of the user's branches) survive the inner join with
    ''' #FE_Operation.
    ''' </summary>
    Public Function GetComprobantesCanceladosTableSS() As DataTable
        Dim SQL As String = Nothing
        Dim Union As String, strTable As String, iBooKId As Integer, NoRegs As Integer, Counter As Integer, dtOB As DataTable, MaestraDAO As data.CLS_MAESTRA
        Try
            MaestraDAO = New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim bisUserSucursal As Boolean = False, sUserSucursalTable As String = MaestraDAO.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(sUserSucursalTable) Then
                Dim BALUserSucurSal As New bal.CLS_UserSucursalBAL, UserSucurSal As List(Of ob.CLS_UserSucursalInfo) = BALUserSucurSal.GetUserSucursal("0=0")
                If UserSucurSal.Count > 0 Then
                    bisUserSucursal = True
                End If
            End If

            Dim bIsOfSerie As Boolean = False, sUserSerieTable As String = MaestraDAO.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(sUserSerieTable) Then
                Dim BALUserSerie As New bal.CLS_UserSerieBAL, UserSerie As List(Of ob.CLS_UserSerieInfo) = BALUserSerie.GetUserSerie("0=0")
                If UserSerie.Count > 0 Then
                    bIsOfSerie = True
                End If
            End If

            ' sB64Encode holds the resolved name of the "eFactCancelacion" table. It is the
            ' left-joined source of MotivoSAT and FolioSustitucion.
            Dim TableName As Object = "eFactCancelacion", sB64Encode As String = MaestraDAO.GetHeaderTableName(TableName)

            ' The login lands inside a quoted literal that is itself inside the quoted text
            ' assigned to @sql, so there are two levels of nesting. One quote must become four: ''
            ' for the inner literal, then doubled again for the outer one.
            Dim sLogin As String = Replace([GLOBAL].gUsuario.Login, "'", "''''")

            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            dtOB = ExecuteDatatable(SQL, Nothing, Nothing)
            SQL = "" : Union = "UNION" : NoRegs = dtOB.Rows.Count : Counter = 1
            Dim strUnion = ""
            ' This first pass only collects the operation-book ids referenced by any book table.
            ' The grouped SELECTs are joined with UNION, so the cursor sees each OperationBookId
            ' once.
            For Each drOB As DataRow In dtOB.Rows
                iBooKId = drOB.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                If strUnion = "" Then
                    strUnion = String.Format(" select OperationBookId from {0} where operationbookid is not null " &
                                             " group by OperationBookId ", strTable)
                Else
                    strUnion = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null " &
                                             " group by OperationBookId ", strUnion, strTable)
                End If

            Next

            ' This is the start of the server-side batch. A cursor walks the distinct operation
            ' books, and for each one it looks up that book's header table in dbMAESTRA. It
            ' appends text to @sql that copies the cancelled, generated operations into
            ' #FE_Operation.
            SQL = "declare @OperationBookId int "
            SQL &= " declare @sql as nvarchar(max) "
            SQL &= " Set @sql = '' "
            SQL &= " declare @campos as varchar(max) "
            SQL &= " declare @tabla as nvarchar(50) "
            ' @campos lists the extra operation columns carried into #FE_Operation, so
            ' FE_Operation.* later yields OperationBookId, OperationId and ExpedidoEn.
            SQL &= " set @campos = ' ExpedidoEn ' "
            SQL &= " declare #Cursor cursor local "
            SQL &= " for "
            SQL &= strUnion
            SQL &= " open #Cursor "
            SQL &= " fetch #Cursor "
            SQL &= " into @OperationBookId "
            SQL &= " while @@fetch_status=0 "
            SQL &= " begin "
            SQL &= " select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            ' The first operation table creates #FE_Operation with SELECT ... INTO, and later
            ' tables INSERT into it. Both statements use the same column list, so the inserts
            ' match the table the first one created.
            SQL &= " if @sql = '' "
            SQL &= "     begin "
            If bisUserSucursal Then
                SQL &= " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + " &
                       "' into #FE_Operation  from " &
                       "' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 " &
                       String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", sUserSucursalTable, sLogin) & "'"
            Else
                SQL &= " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + " &
                       "' into #FE_Operation  from " &
                       "' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 '"
            End If

            SQL &= "     End"
            SQL &= "   Else begin "
            If bisUserSucursal Then
                SQL &= "     set @sql =  @sql + ' insert into #FE_Operation " &
                       "SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + " &
                       "' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 " &
                       String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", sUserSucursalTable, sLogin) & "'"
            Else
                SQL &= "     set @sql =  @sql + ' insert into #FE_Operation " &
                       "SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + " &
                       "' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) AND ISCANCELLED=1 '"
            End If

            SQL &= " End"
            SQL &= " fetch #Cursor "
            SQL &= " into @OperationBookId "
            SQL &= " End"
            SQL &= " close #Cursor "
            SQL &= " deallocate #Cursor "

            ' The second pass appends one SELECT per book to @sql. Each SELECT inner-joins
            ' #FE_Operation on both OperationBookId and OperationId, so documents without a
            ' matching cancelled operation are dropped. The left join keeps documents that have no
            ' row in the cancellation table, with null MotivoSAT and FolioSustitucion.
            For Each drOB As DataRow In dtOB.Rows
                iBooKId = drOB.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                Dim strTableOperation = String.Format(" INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND" &
                                                      " tbl.OperationId = FE_Operation.OperationId LEFT OUTER JOIN {0} efact On efact.UUID = tbl.UUID" & vbCrLf & vbCrLf, sB64Encode)
                If bIsOfSerie Then
                    SQL &= String.Format("set @sql = @sql + " &
                           "' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " &
                           "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " &
                           "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," &
                           "FE_Operation.* ,efact.MotivoSAT, efact.FolioSustitucion from {0} tbl {1} " &
                           "where (tbl.num_doc>0) and tbl.iscancelled=1 and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') ' ", strTable, strTableOperation, sUserSerieTable, sLogin)
                Else
                    SQL &= String.Format("set @sql = @sql + " &
                           "' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " &
                           "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " &
                           "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik," &
                           "FE_Operation.*,efact.MotivoSAT, efact.FolioSustitucion from {0} tbl {1} where (tbl.num_doc>0) and tbl.iscancelled=1 ' ", strTable, strTableOperation)
                End If


                ' Same rule as in the other methods: "UNION" goes between book SELECTs, never
                ' after the last one. Here it is written into the @sql text instead of the outer
                ' query.
                SQL &= IIf(NoRegs > Counter, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, Union), "")
                Counter += 1
            Next
            ' Creating, reading and dropping #FE_Operation all happen inside the single
            ' exec(@sql). A temporary table made inside exec() only lives for that call, so
            ' splitting these steps into separate statements would lose the table.
            SQL &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            SQL &= " exec(@sql)"
            Try
                dtOB = ExecuteDatatable(SQL, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format(" {0}", ex.Message))
            End Try

            Return dtOB
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Lists documents cancelled locally that are not yet marked cancelled at the SAT
    ''' (IsCancelledSAT null or not 1). It only considers documents with a UUID. The test UUID
    ''' &lt;&gt; '' also rules out null UUIDs, because a comparison with null is never true.
    ''' </summary>
    Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable
        Dim SQL As String, Union As String, NoRegs As Integer, Counter As Integer, iBooKId As Integer, strTable As String
        Dim dt As DataTable
        Try
            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            dt = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            SQL = "" : Union = "UNION" : NoRegs = dt.Rows.Count : Counter = 1
            For Each dr As DataRow In dt.Rows
                iBooKId = dr.Item("cve_bloq")
                ' A new CLS_MAESTRA is built for each book here. The other methods build one
                ' before the loop.
                Dim MaestraDAO As New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                SQL &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, FechaTimbrado,FolioApprovalYear,FolioApprovalNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled,CancelledOn, IsCancelledSAT, CancelledOnSAT, NoControl, CVE_BLOQ as BookId, OperationType, Moneda, Paridad, Departamento " &
                                     "FROM {0} WHERE (num_doc>0) AND (isCancelled=1) AND (UUID <> '') AND (isCancelledSAT Is Null or isCancelledSAT <> 1)", strTable)
                SQL &= IIf(NoRegs > Counter, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                Counter += 1
            Next

            Return SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString, 999)
        Catch ex As Exception
            Dim sMsg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesCanceladosTable: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns every document with num_doc&gt;0 from all active books, cancelled or not, with
    ''' newest invoices first.
    ''' </summary>
    Public Function GetAllComprobantesTable() As DataTable
        Dim SQL As String, Union As String, NoRegs As Integer, Counter As Integer, iBooKId As Integer, strTable As String
        Dim dt As DataTable

        Try
            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            dt = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            SQL = "" : Union = "UNION" : NoRegs = dt.Rows.Count : Counter = 1
            Dim MaestraDAO As New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            For Each dr As DataRow In dt.Rows
                iBooKId = dr.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                SQL &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento " & _
                            "FROM {0} WHERE (num_doc>0)", strTable)
                SQL &= IIf(NoRegs > Counter, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                Counter += 1
            Next

            ' An ORDER BY placed after the last UNION part sorts the whole combined result, not
            ' just the last book's rows.
            SQL &= vbCrLf & Space(1) & "ORDER BY InvoiceDate DESC"

            Return SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the UUID and CancelledOn of every cancelled document that has a non-empty UUID,
    ''' across all active books. Pairs that repeat across tables appear once because of UNION.
    ''' </summary>
    Public Function GetAllUUIDCancelled() As DataTable
        Dim SQL As String, Union As String, NoRegs As Integer, Counter As Integer, iBooKId As Integer, strTable As String
        Dim dt As DataTable
        Try
            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)
            dt = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            SQL = "" : Union = "UNION" : NoRegs = dt.Rows.Count : Counter = 1
            Dim MaestraDAO As New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            For Each dr As DataRow In dt.Rows
                iBooKId = dr.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                SQL &= String.Format("select UUID, CancelledOn FROM {0} WHERE (num_doc>0)  AND IsCancelled = 1 AND UUID IS NOT NULL AND UUID <> '' ", strTable)
                SQL &= IIf(NoRegs > Counter, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                Counter += 1
            Next

            Return SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the series, number and invoice date of documents invoiced after InitialDate.
    ''' </summary>
    Public Function GetComprobantesbyFecha(ByVal InitialDate As Date) As DataTable
        Dim SQL As String, Union As String, NoRegs As Integer, Counter As Integer, iBooKId As Integer, strTable As String
        Dim dt As DataTable

        Try
            ' The starting book is found by its exact description, the prefix followed by the year
            ' and month. The custom format "##" writes the month without a leading zero, so month
            ' 7 gives "7" and month 11 gives "11".
            SQL = String.Format("select cve_bloq from dbCONF_BLOQ where (des_bloq = '{0}{1}{2}')", m_BookNamePrefix, InitialDate.Year, InitialDate.Month.ToString("##"))
            Dim BookId = CInt(ExecuteScalar(SQL, Nothing, Nothing))

            ' Only books whose key is at or above the starting book's key are read. This assumes
            ' later periods have higher cve_bloq values.
            SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A' and CVE_BLOQ >= {1}", m_BookNamePrefix, BookId)
            dt = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            SQL = "" : Union = "UNION" : NoRegs = dt.Rows.Count : Counter = 1
            Dim MaestraDAO As New data.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            For Each dr As DataRow In dt.Rows
                iBooKId = dr.Item("cve_bloq")
                strTable = MaestraDAO.GetHeaderTableName(iBooKId)
                ' The comparison is strictly greater than. The date is written in ISO 8601 form, so
                ' the server reads it the same under any date format.
                SQL &= String.Format("select FolioSeries,FolioNumber,InvoiceDate from {0} where (num_doc>0)and({1}>'{2}')", strTable, "InvoiceDate", InitialDate.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                SQL &= IIf(NoRegs > Counter, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                Counter += 1
            Next

            Return SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
