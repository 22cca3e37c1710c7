' Builds and runs T-SQL listings of issued invoices across the invoice books registered in
' dbCONF_BLOQ under m_BookNamePrefix. The two newer methods read the matching books, then check
' the user branch and user series tables to decide whether to restrict rows by the current login.
' They then generate one script: a cursor over operation books fills a #FE_Operation temporary
' table, and each book's header table is joined to it inside a single exec. If that script fails,
' they return another listing method's result instead. The older methods build a plain UNION of
' the header tables, filtered by receptor RFC; one also sums accounting entries into a balance.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Constantes"

#End Region

#Region "Metodos"

#Region "Listado de Comprobantes"

#Region "***** Estándar *****"

#Region "Obtiene Comprobantes Mensuales SS"
    ''' <summary>
    ''' retorna los comprobantes emitidos del año y mes dados
    ''' </summary>
    ''' <param name="Anio">Año de lso comprobantes</param>
    ''' <param name="Mes">Mes final de los comprobantes</param>
    ''' <returns>DataTable con el detalle</returns>
    ''' <remarks></remarks>
    Public Function GetComprobantesEmitidosTableSS(ByVal Anio As Integer, _
                                                    ByVal Mes As Integer _
                                                    ) As DataTable
        Dim _Sql, _Filter, _SelectFrom, _Campos As String
        Dim _Result, _dt As DataTable
        Dim _BookType, _Month, _year, _Prefix As String
        Dim _cve_bloq As Integer
        Dim _Ds As DataTable
        Dim _sqllistfields As String
        Dim _Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim _UserSucursal, _UserSerie As Boolean
        Dim _tablesucursal, _tableserie As String

        Try

            ' The work runs in four steps. First, decide the user filters. Second, find the books
            ' for the general prefix and for the prefix plus year and month. Third, gather their
            ' operation book ids. Fourth, emit one T-SQL script whose dynamic @sql loads
            ' #FE_Operation and then selects from every book joined to it. CLS_MAESTRA gets this
            ' object's connection string before use, because every header table name below is
            ' resolved through it.
            _Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            _Maestra.ConnectionString = ConnectionString

            'determina si se tienen que filtrar los comprobantes por el tipo de usuario
            _UserSucursal = False
            ' Branch filtering applies only when both hold: a header table is registered for
            ' eFact_UserSucursal, and the business layer returns at least one row for the
            ' always-true filter "0=0". An empty table therefore leaves every user unrestricted.
            _tablesucursal = _Maestra.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(_tablesucursal) Then

                If (New BusinessLayer.CLS_UserSucursalBAL).GetUserSucursal("0=0").Count() > 0 Then
                    _UserSucursal = True
                End If
            End If

            'determina si se tienen que filtrar los comprobantes por el tipo de usuario
            _UserSerie = False
            ' Series filtering follows the same rule. If no eFact_UserSerie table is registered,
            ' or it holds no rows, _UserSerie stays False and FolioSeries is not checked.
            _tableserie = _Maestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(_tableserie) Then
                If (New BusinessLayer.CLS_UserSerieBAL).GetUserSerie("0=0").Count() > 0 Then

                    _UserSerie = True
                End If
            End If

            ' The "0#" format pads to at least two digits. Anio 2024 gives "2024" and Mes 3 gives
            ' "03", so with a prefix P the monthly book name becomes "P202403".
            _year = Format(Anio, "0#")
            _Month = Format(Mes, "0#")
            _Prefix = m_BookNamePrefix & _year & _Month

            ' The match is exact, so at most the general book and the one book for this year and
            ' month are listed. Books for other months never enter the query.
            _Filter = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, _Prefix)
            _Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", _Filter)
            _Ds = Me.ExecuteDatatable(_Sql, Nothing, Nothing)

            _Sql = ""

            Dim _sep As String = "UNION"

            Dim _count As Integer = _Ds.Rows.Count()
            Dim _Actual As Integer = 1
            Dim _sqlOper As String = ""

            ' Each book's header table contributes its distinct non-null OperationBookId values,
            ' chained with union. If no book matched, _sqlOper stays empty and the cursor has no
            ' source query. Execution then fails and the fallback below is used.
            For Each _row As DataRow In _Ds.Rows

                _cve_bloq = CInt(_row.Item("cve_bloq"))
                _Prefix = _Maestra.GetHeaderTableName(_cve_bloq)

                If _sqlOper = "" Then
                    _sqlOper = String.Format(" select OperationBookId from {0} where operationbookid is not null " & _
                                                " group by OperationBookId ", _Prefix)
                Else
                    _sqlOper = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null " & _
                                               " group by OperationBookId ", _sqlOper, _Prefix)

                End If
            Next

            ' Everything from here is one T-SQL batch. #FE_Operation is created inside the dynamic
            ' @sql rather than in this batch, so the temporary table exists only while exec(@sql)
            ' runs. That is why the final selects and the drop are appended to @sql instead of
            ' following it.
            _Sql = "declare @OperationBookId int "
            _Sql &= " declare @sql as nvarchar(max) "
            _Sql &= " Set @sql = '' "
            _Sql &= " declare @campos as varchar(max) "
            _Sql &= " declare @tabla as nvarchar(50) "
            _Sql &= " set @campos = ' ExpedidoEn ' "
            _Sql &= " declare #Cursor cursor local "
            _Sql &= " for "
            _Sql &= _sqlOper
            _Sql &= " open #Cursor "
            _Sql &= " fetch #Cursor "
            _Sql &= " into @OperationBookId "
            _Sql &= " while @@fetch_status=0 "
            _Sql &= " begin "
            ' Each fetched operation book id is mapped to its header table through
            ' dbMAESTRA.tab_enc. The table name is spliced into @sql as text.
            _Sql &= " 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            _Sql &= " 	if @sql = '' "
            _Sql &= "     begin "

            ' The first cursor pass uses SELECT ... INTO, which creates #FE_Operation with the
            ' columns OperationBookId, OperationId and the @campos list (here only ExpedidoEn).
            ' Later passes must insert into it instead. Mes and Anio are written into the text as
            ' integers.
            If _UserSucursal = True Then
                _Sql &= " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation " & _
                        " from ' + @tabla " & _
                        " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio

                ' The login sits inside a literal that is itself inside the @sql literal, so each
                ' quote is doubled twice. The login a'b becomes a''''b here. It reads as a''b
                ' inside @sql and as a'b when exec runs. The doubled delimiters around {1} follow
                ' the same rule.
                _Sql &= String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", _tablesucursal, _
                                      Replace(gUsuario.Login, "'", "''''"))
                _Sql &= "'"
            Else

                _Sql &= " 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation " & _
                        " from ' + @tabla " & _
                        " + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) = " & Mes & " and year(InvoiceDate) = " & Anio & _
                        "'"
            End If

            _Sql &= "     End"
            _Sql &= "   Else begin "

            ' Once @sql is non-empty, each further operation book appends an insert into the
            ' existing #FE_Operation with the same month, year and optional branch filters.
            If _UserSucursal = True Then
                _Sql &= "     set @sql =  @sql + ' insert into #FE_Operation " & _
                                 "SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos " & _
                                 "+ ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio
                _Sql &= String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", _tablesucursal, _
                                     Replace(gUsuario.Login, "'", "''''"))
                _Sql &= "'"

            Else

                _Sql &= "     set @sql =  @sql + ' insert into #FE_Operation " & _
                                  "SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos " & _
                                  "+ ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) and month(InvoiceDate) =  " & Mes & " and year(InvoiceDate) = " & Anio & _
                                  "'"

            End If
            _Sql &= " End"
            _Sql &= " fetch #Cursor "
            _Sql &= " into @OperationBookId "
            _Sql &= " End"
            _Sql &= " close #Cursor "
            _Sql &= " deallocate #Cursor "

            ' This second pass over the same books appends one select per header table to @sql.
            ' These selects run after all the inserts accumulated by the cursor.
            For Each _row As DataRow In _Ds.Rows

                _cve_bloq = CInt(_row.Item("cve_bloq"))

                _Prefix = _Maestra.GetHeaderTableName(_cve_bloq)


                ' The inner join keeps only invoices whose operation was loaded into
                ' #FE_Operation, so the month, year, IsGenerated and branch filters reach the
                ' listing through this join. FE_Operation.* appends OperationBookId, OperationId
                ' and ExpedidoEn to every row.
                _SelectFrom = " INNER JOIN #FE_Operation FE_Operation " & _
                              "ON tbl.OperationBookId = FE_Operation.OperationBookId " & _
                              "AND tbl.OperationId = FE_Operation.OperationId "

                ' Verifica si filtra por serie
                If _UserSerie = True Then

                    ' When series filtering is on, only folios whose series is assigned to the
                    ' login are kept. The login is quoted twice over, as in the branch filter.
                    _Sql &= String.Format("set @sql = @sql + ' select " & _
                                "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* " & _
                                "from {0} tbl {1} where (tbl.num_doc>0) and " & _
                                "tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') ' ", _Prefix, _SelectFrom, _tableserie, Replace(gUsuario.Login, "'", "''''"))
                Else

                    _Sql &= String.Format("set @sql = @sql + ' select " & _
                                "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* " & _
                                "from {0} tbl {1} where (tbl.num_doc>0) ' ", _Prefix, _SelectFrom)
                End If
                ' A UNION line is added after every select except the last. With three books,
                ' _Actual 1 and 2 are below _count 3 and get a separator, while the third does
                ' not. UNION also drops duplicate rows across books.
                _Sql &= IIf(_count > _Actual, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, _sep), "")
                _Actual += 1
            Next

            ' The drop must run within the same exec that created #FE_Operation. The union select
            ' is the only statement in the whole script that returns rows.
            _Sql &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            _Sql &= " exec(@sql)"

            Try
                ' Se ejecuta el query para cargar las operaciones en la tabla temporal y regresar el listado de comprobantes
                _Result = Me.ExecuteDatatable(_Sql, Nothing, Nothing)
            Catch ex As Exception
                ' Si hay un error se ejecuta el query anterior
                _Result = GetComprobantesEmitidosTable(Anio, _
                                                    Mes)
            End Try

            Return _Result

        Catch ex As Exception
            ' Failures before execution, such as resolving table names or reading dbCONF_BLOQ,
            ' propagate to the caller.
            Throw ex
        End Try
    End Function
#End Region

#Region "Obtiene Comprobantes Mensuales SS"

    ''' <summary>
    ''' Devuelve la lista de Comprobantes Pendientes de Envío de todos los libros
    ''' </summary>
    ''' <returns>Datatable con la información de los Comprobantes Pendientes de Envío</returns>
    ''' <remarks>  
    ''' </remarks>
    Public Function GetComprobantesEmitidosWithOperationTablePE(ByVal FieldOperation As String) As DataTable

        Dim _Sql As New System.Text.StringBuilder, _Prefix As String
        Dim _Result, _Ds As DataTable
        Dim cve_bloq As Integer

        Dim _Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim _UserSucursal, _UserSerie As Boolean
        Dim _tablesucursal, _tableserie As String


        Try

            ' Lists invoices that have not been sent, from every active book with the prefix.
            ' FieldOperation supplies the operation columns joined onto each row. Unlike the
            ' monthly listing, this cursor walks individual (OperationBookId, OperationId) pairs,
            ' so #FE_Operation receives exactly the pending operations. Any exception anywhere in
            ' the method falls back to GetComprobantesPendientesEnvioTableSS.
            _Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            _Maestra.ConnectionString = ConnectionString

            'determina si se tienen que filtrar los comprobantes por el tipo de usuario
            _UserSucursal = False
            _tablesucursal = _Maestra.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(_tablesucursal) Then
                If (New BusinessLayer.CLS_UserSucursalBAL).GetUserSucursal("0=0").Count() > 0 Then

                    _UserSucursal = True
                End If
            End If

            'determina si se tienen que filtrar los comprobantes por el tipo de usuario
            _UserSerie = False
            _tableserie = _Maestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(_tableserie) Then
                If (New BusinessLayer.CLS_UserSerieBAL).GetUserSerie("0=0").Count() > 0 Then
                    _UserSerie = True
                End If
            End If

            ' A LIKE prefix match plus estatus 'A' selects all active books, not only one month.
            ' _Sql is cleared afterwards so the same builder can hold the script.
            _Sql.Append(String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ " & _
                                    " where (des_bloq like '{0}%') " & _
                                    "and estatus = 'A'", m_BookNamePrefix))

            _Ds = ExecuteDatatable(_Sql.ToString(), Nothing, Nothing)
            _Sql.Clear()

            Dim _count As Integer = _Ds.Rows.Count()
            Dim _Actual As Integer = 1

            ' If the book is found, rows whose OperationBookId equals its Id are left out of the
            ' listing. ISNULL maps a missing OperationBookId to 0, so such rows stay in unless
            ' that Id is 0.
            Dim _book As CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook("eFact_SPAG09")

            Dim excludeReceptorPaymentCheck As String = String.Empty
            If Not _book Is Nothing Then
                excludeReceptorPaymentCheck = String.Format(" AND ISNULL(tbl.OperationBookId,0) <> {0} ", _book.Id)
            End If

            Dim _OperType As String = _Maestra.GetHeaderTableName("eFact_OperType")
            ' Only operations whose operation type is registered in the eFact_OperType table with
            ' a positive num_doc and a cfdtype other than 5 feed the cursor.
            Dim _sqlTiposOper As String = String.Format("and operationtype in (select num_doc from {0} where cfdtype not in (5) and num_doc > 0)", _OperType)
            Dim _sepPE As String = ""
            Dim _SelectFrom As String

            ' The cursor source is the union of unsent pairs from every book. Grouping makes each
            ' pair distinct within a book, and union removes repeats across books.
            For Each rowPE As DataRow In _Ds.Rows

                cve_bloq = CInt(rowPE.Item("cve_bloq"))
                _Prefix = _Maestra.GetHeaderTableName(cve_bloq)

                If _sepPE = "" Then

                    If _UserSucursal = True Then

                        ' This text goes straight into the cursor declaration, one literal level
                        ' deep, so quotes are doubled once: a'b becomes a''b. Branch filtering
                        ' here compares EmisorName, not ExpedidoEn.
                        _sepPE = String.Format(" select OperationBookId, OperationId from {0} where isnull(isSent,0) = 0 " & _
                                                "and EmisorName in (select sucursal from {1} where AsignadoAUsuario='{2}') " & _
                                                "{3} group by OperationBookId, OperationId ", _Prefix, _tablesucursal, _
                                                  Replace(gUsuario.Login, "'", "''"), _sqlTiposOper)

                    Else

                        _sepPE = String.Format(" select OperationBookId, OperationId from {0} where isnull(isSent,0) = 0 " & _
                                       "{1} group by OperationBookId, OperationId ", _Prefix, _sqlTiposOper)
                    End If
                Else

                    If _UserSucursal = True Then
                        _sepPE = String.Format(" {0} union {2}select OperationBookId, OperationId from {1} where isnull(isSent,0) = 0 " & _
                                                "and EmisorName in (select sucursal from {3} where AsignadoAUsuario='{4}') " & _
                                                "{5} group by OperationBookId, OperationId ", _sepPE, _Prefix, vbCrLf, _
                                                  _tablesucursal, Replace(gUsuario.Login, "'", "''"), _sqlTiposOper)
                    Else

                        _sepPE = String.Format(" {0} union {2}select OperationBookId, OperationId from {1} where isnull(isSent,0) = 0 " & _
                                        "{3} group by OperationBookId, OperationId ", _sepPE, _Prefix, vbCrLf, _sqlTiposOper)

                    End If
                End If
            Next


            _Sql.Append(" declare @OperationBookId int " & vbCrLf)
            _Sql.Append(" declare @OperationId int " & vbCrLf)
            _Sql.Append(" declare @sql as nvarchar(max) " & vbCrLf)
            _Sql.Append(" Set @sql = '' " & vbCrLf)
            _Sql.Append(" declare @campos as varchar(max) " & vbCrLf)
            _Sql.Append(" declare @tabla as nvarchar(50) " & vbCrLf)
            ' FieldOperation is stored as the @campos literal, so its quotes are doubled once. Its
            ' text then becomes the column list of the dynamic SELECT, placed after
            ' OperationBookId and OperationId.
            _Sql.Append(String.Format(" set @campos = '{0}' {1}", Replace(FieldOperation, "'", "''"), vbCrLf))
            _Sql.Append(" declare #Cursor cursor local " & vbCrLf)
            _Sql.Append(" for " & vbCrLf)
            _Sql.Append(String.Format("{0}{1}", _sepPE, vbCrLf))
            _Sql.Append(" open #Cursor " & vbCrLf)
            _Sql.Append(" fetch #Cursor " & vbCrLf)
            _Sql.Append(" into @OperationBookId, @OperationId " & vbCrLf)
            _Sql.Append(" while @@fetch_status=0 " & vbCrLf)
            _Sql.Append(" begin " & vbCrLf)
            _Sql.Append(" 	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " & vbCrLf)
            _Sql.Append(" 	if @sql = '' " & vbCrLf)
            _Sql.Append("     begin " & vbCrLf)
            ' Each pass loads one operation document by NUM_DOC = @OperationId, and only if it is
            ' generated. As before, the first pass creates #FE_Operation and later passes insert
            ' into it.
            _Sql.Append(" 		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation " & _
                        " from ' + @tabla " & _
                        " + ' WHERE (NUM_DOC = ' + cast(@OperationId as nvarchar(50)) + ') AND (IsGenerated = 1) '" & vbCrLf)
            _Sql.Append("     End" & vbCrLf)
            _Sql.Append("   Else begin " & vbCrLf)
            _Sql.Append("     set @sql = @sql + ' insert into #FE_Operation " & _
                        "SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos " & _
                        "+ ' from ' + @tabla  + ' WHERE (NUM_DOC = ' + cast(@OperationId as nvarchar(50)) + ') AND (IsGenerated = 1) '" & vbCrLf)
            _Sql.Append(" End" & vbCrLf)
            _Sql.Append(" fetch #Cursor " & vbCrLf)
            _Sql.Append(" into @OperationBookId, @OperationId " & vbCrLf)
            _Sql.Append(" End" & vbCrLf)
            _Sql.Append(" close #Cursor " & vbCrLf)
            _Sql.Append(" deallocate #Cursor " & vbCrLf)


            For Each rowPE As DataRow In _Ds.Rows

                cve_bloq = CInt(rowPE.Item("cve_bloq"))
                _Prefix = _Maestra.GetHeaderTableName(cve_bloq)

                If _UserSerie = True Then

                    ' The first book's select has no leading union; later books prefix "union".
                    ' The left outer join keeps pending invoices even when no operation row
                    ' matched, leaving the FE_Operation columns null.
                    If _Actual = 1 Then
                        _SelectFrom = " LEFT OUTER JOIN #FE_Operation FE_Operation " & _
                                    "ON tbl.OperationBookId = FE_Operation.OperationBookId " & _
                                    "AND tbl.OperationId = FE_Operation.OperationId "

                        _Sql.Append(String.Format("set @sql = @sql + ' select " & _
                                    "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                    "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                    "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                    "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  " & _
                                    "from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null) and tbl.FolioSeries in " & _
                                    "(select us.serie from {2} us where us.asignadoausuario=''{3}'')" & excludeReceptorPaymentCheck & "' ", _Prefix, _SelectFrom, _tableserie, Replace(gUsuario.Login, "'", "''''")))

                    Else
                        _SelectFrom = " LEFT OUTER JOIN #FE_Operation FE_Operation " & _
                                    "ON tbl.OperationBookId = FE_Operation.OperationBookId " & _
                                    "AND tbl.OperationId = FE_Operation.OperationId "

                        _Sql.Append(String.Format("{2} set @sql = @sql + '  union  select " & _
                                        "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                        "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                        "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                        "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  " & _
                                        "from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null) and tbl.FolioSeries in " & _
                                        "(select us.serie from {3} us where us.asignadoausuario=''{4}'')" & excludeReceptorPaymentCheck & "  '{2}", _Prefix, _SelectFrom, vbCrLf, _tableserie, Replace(gUsuario.Login, "'", "''''")))

                    End If

                Else

                    If _Actual = 1 Then

                        _SelectFrom = " LEFT OUTER JOIN #FE_Operation FE_Operation " & _
                                    "ON tbl.OperationBookId = FE_Operation.OperationBookId " & _
                                    "AND tbl.OperationId = FE_Operation.OperationId "

                        _Sql.Append(String.Format("set @sql = @sql + ' select " & _
                                    "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                    "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                    "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                    "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  " & _
                                    "from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null)" & excludeReceptorPaymentCheck & "' ", _Prefix, _SelectFrom))

                    Else
                        _SelectFrom = " LEFT OUTER JOIN #FE_Operation FE_Operation " & _
                                     "ON tbl.OperationBookId = FE_Operation.OperationBookId " & _
                                     "AND tbl.OperationId = FE_Operation.OperationId "

                        _Sql.Append(String.Format("{2} set @sql = @sql + '  union  select " & _
                                       "tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                       "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " & _
                                       "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " & _
                                       "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*  " & _
                                       "from {0} tbl {1} where (tbl.num_doc>0) and (tbl.isSent<>1 or tbl.isSent is null)" & excludeReceptorPaymentCheck & "  '{2}", _Prefix, _SelectFrom, vbCrLf))
                    End If

                End If

                _Actual = _Actual + 1

            Next

            ' This appends a second row-returning statement after the union listing. The dynamic
            ' batch therefore yields the listing first and then the raw #FE_Operation contents.
            _Sql.Append(" set @sql = @sql + ' select * from #FE_Operation ' " & vbCrLf)
            _Sql.Append(" set @sql = @sql + ' Drop Table #FE_Operation '" & vbCrLf)
            _Sql.Append(" exec(@sql)" & vbCrLf)

            ' If no active book matched, the cursor source is empty and this execution throws. The
            ' catch below then supplies the fallback result.
            _Ds = ExecuteDatatable(_Sql.ToString(), Nothing, Nothing)

            Return _Ds

        Catch ex As Exception

            ' Every failure, including the cursor script's own failure, is swallowed here and
            ' replaced by the older pending-shipment listing.
            _Result = GetComprobantesPendientesEnvioTableSS()

            Return _Result

        End Try
    End Function
#End Region

#End Region

#Region "***** Antiguos *****"


#Region "Obtiene Comprobantes Mensuales"
    ''' <summary>
    ''' retorna los comprobantes emitidos del cliente dado
    ''' </summary>
    ''' <param name="ClientRFC">RFC del cliente receptor</param>
    ''' <returns>DataTable con el detalle</returns>
    ''' <remarks></remarks>
    Public Overloads Function GetComprobantesEmitidosTable(ByVal ClientRFC As String) As DataTable
        Dim _Sql, _SelectFrom, _Campos As String
        Dim _Result, _dt As DataTable
        Dim _BookType As String
        Dim _cve_bloq As Integer
        Dim _Ds As DataTable
        Dim _sqllistfields As String
        Try
            ' Joining dbMaestra supplies each book's header table name in the same query, so no
            ' CLS_MAESTRA lookup is needed. The {0} placeholder is filled with the prefix on the
            ' next line.
            _SelectFrom = "select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join " & _
                          "dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') " & _
                          "and b.estatus = 'A'"
            _Sql = String.Format(_SelectFrom, m_BookNamePrefix)
            _Ds = Me.ExecuteDatatable(_Sql, Nothing, Nothing)

            _Sql = ""

            Dim _sep As String = "UNION"
            Dim _count As Integer = _Ds.Rows.Count()
            Dim _Actual As Integer = 1
            For Each _row As DataRow In _Ds.Rows

                _cve_bloq = CInt(_row.Item("cve_bloq"))
                ' With the left outer join, a book with no dbMaestra row yields an empty table
                ' name. The generated select then cannot run, and the error is rethrown.
                _BookType = _row.Item("tab_enc").ToString().Trim()
                _SelectFrom = "select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " & _
                              "UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " & _
                              "NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, " & _
                              "OperationBookId, OperationId, Moneda, Paridad, Departamento, OperationType " & _
                              "from {0} where (num_doc>0)and(ReceptorRFC='{1}')"
                ' The RFC sits in a single literal, so quotes are doubled once. The column list
                ' also returns OperationType, which the monthly SS listing does not.
                _Sql &= String.Format(_SelectFrom, _BookType, Replace(ClientRFC, "'", "''"))
                _Sql &= IIf(_count > _Actual, String.Format("{0} {1} {0}", vbCrLf, _sep), "")
                _Actual += 1
            Next

            ' The ORDER BY follows the last select and therefore sorts the whole UNION result by
            ' InvoiceDate, newest first. If no book matched, the statement is only this clause and
            ' fails.
            _Sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            _Result = Me.ExecuteDatatable(_Sql, Nothing, Nothing)

            Return _Result

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region


#Region "Obtiene Comprobantes Mensuales 33"
    ''' <summary>
    ''' retorna los comprobantes emitidos del cliente dado con la cobranza
    ''' </summary>
    ''' <param name="ClientRFC">RFC del cliente receptor</param>
    ''' <param name="EbookDataBase">Base de datos de las pólizas</param>
    ''' <returns>DataTable con el detalle</returns>
    ''' <remarks></remarks>
    Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataTable
        Dim _Sql, _SelectFrom, _Campos, _SelectFields As String
        Dim _Result, _dt As DataTable
        Dim _BookType As String
        Dim _cve_bloq As Integer
        Dim _Ds As DataTable
        Dim _sqllistfields As String
        Dim _Database As String
        Try
            _Database = String.Empty

            ' A nonzero IdSINFProject means the accounting entries are read from the database name
            ' the caller passed. Otherwise CONFIG.DbSystem is used.
            If Not gGeneralConfig.IdSINFProject = 0 Then
                _Database = EbookDataBase
            Else
                _Database = CONFIG.DbSystem
            End If

            _SelectFrom = "select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join " & _
                          "dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') " & _
                          "and b.estatus = 'A'"
            _Sql = String.Format(_SelectFrom, m_BookNamePrefix)
            _Ds = Me.ExecuteDatatable(_Sql, Nothing, Nothing)

            _Sql = ""

            Dim _sep As String = "UNION"
            Dim _count As Integer = _Ds.Rows.Count()
            Dim _Actual As Integer = 1

            For Each _row As DataRow In _Ds.Rows

                _cve_bloq = CInt(_row.Item("cve_bloq"))
                _BookType = _row.Item("tab_enc").ToString().Trim()

                ' Each invoice is matched to its client by RFC, using only client rows with a
                ' positive NUM_DOC. The client's ledger account then links to the accounting
                ' entries.
                Dim _joinClient = String.Format(" LEFT OUTER JOIN {0} C ON F.ReceptorRFC=C.RFC AND C.NUM_DOC>0 ", (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA).GetHeaderTableName("eClient"))
                ' The database name is bracket-quoted with any ] doubled. Entries match on the
                ' client account and on FolioNumber equal to NUMREFERENCIA.
                Dim _joinPolizas = String.Format(" LEFT OUTER JOIN [{0}].[DBO].EPOLIZA P ON C.CVECTACONTABLE=P.CVECTACONTABLE AND F.FOLIONUMBER=P.NUMREFERENCIA AND P.NUM_DOC > 0 ", Replace(_Database, "]", "]]"))

                ' SALDO is total charges minus total credits. For example, 1160 charged and 500
                ' credited gives 660 and LIQUIDADO 0, while 1160 against 1160 gives 0 and
                ' LIQUIDADO 1. An invoice with no matching entries sums to 0 through ISNULL, so it
                ' is also marked LIQUIDADO.
                Dim _fieldsSaldo = String.Format(" , ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) AS SALDO, " & _
                                   "CASE WHEN (ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO ")

                ' Grouping on every invoice column collapses the joined entries back to one row
                ' per invoice, which lets the SUMs above be computed per invoice. This clause is
                ' placed after the where through the {5} slot.
                Dim _groupSaldo = String.Format(" GROUP BY f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, " & _
                                   "f.UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, " & _
                                   "f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ, " & _
                                   "f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType ")

                _Sql &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, " & _
                              "ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, " & _
                              "f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ as BookId, " & _
                              "f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType {4} from {0} f " & _
                              "{2} " & _
                              "{3} " & _
                              "where (f.num_doc>0)and(f.ReceptorRFC='{1}') {5} ", _BookType, Replace(ClientRFC, "'", "''"), _joinClient, _joinPolizas, _fieldsSaldo, _groupSaldo)


                ' Books are chained with UNION exactly as in the RFC-only listing: a separator
                ' after every select but the last.
                _Sql &= IIf(_count > _Actual, String.Format("{0} {1} {0}", vbCrLf, _sep), "")
                _Actual += 1
            Next

            ' The final ORDER BY sorts the combined balance listing by InvoiceDate, newest first.
            ' Errors are rethrown, not replaced by another listing.
            _Sql &= String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))
            _Result = Me.ExecuteDatatable(_Sql, Nothing, Nothing)

            Return _Result

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#End Region

#End Region

#End Region


End Class
