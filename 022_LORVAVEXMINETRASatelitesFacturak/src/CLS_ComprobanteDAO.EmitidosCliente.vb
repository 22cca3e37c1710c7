''' <summary>
''' Capa de datos para <see cref="CLS_ComprobanteDAO"/>
''' </summary>
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

  Public Function GetComprobantesEmitidosCliente(ByVal ReceptorRFC As String, ByVal BaseDatos As String) As DataTable
    Dim strQuery As String, strTabla As String

    Dim intTotal As Integer

    Dim intIndice As Integer

    Try
      Dim objMaestraDao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

      Dim TablaPolizas As String = objMaestraDao.GetHeaderTableName("ePoliza")
      Dim TablaClientes As String = objMaestraDao.GetHeaderTableName("eClient")

      Dim restriccionSeries = New BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
      ' The doubled quotes are unescaped twice: '''' in this VB text becomes '' in the outer batch
      ' literal and then ' inside @sql. This is why the fragment may only be concatenated into the
      ' @sql string.
      Dim restriccionCobrado = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", restriccionSeries)

      Dim TablaSucursalesPermitidas As String = objMaestraDao.GetHeaderTableName("eFact_UserSucursal")
      Dim restriccionSucursal As String = String.Empty

      Dim TablaSeries As String = objMaestraDao.GetHeaderTableName("eFact_UserSerie")
      ' The series restriction is applied only when the header table exists and GetUserSerie
      ' returns at least one row. Otherwise documents of every series are listed.
      If Not String.IsNullOrEmpty(TablaSeries) Then
        Dim objUserSerieBAL As New BusinessLayer.CLS_UserSerieBAL
        Dim series = objUserSerieBAL.GetUserSerie("0=0")
        If series.Count > 0 Then
          ' A quote in the login is written as four quotes so that it survives both literal
          ' levels. For example, O'Neil becomes O''''Neil in the batch and O''Neil inside @sql.
          restriccionSucursal = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", TablaSeries, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''''"))
        End If
      End If

      Dim BloquesQuery As String, JoinOCQuery As String

      ' Bloques que tienen un libro "eFact_Cfds***"
      BloquesQuery = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '%{0}%') and (b.estatus = 'A')", m_BookNamePrefix)

      ' Selects every active block whose description contains m_BookNamePrefix, together with its
      ' header table. The same rows are walked twice below, once to gather OperationBookIds and
      ' once to build the per-book selects.
      Dim dtBloques As DataTable = ExecuteDatatable(BloquesQuery, Nothing, Nothing)

      strQuery = String.Empty
      intTotal = dtBloques.Rows.Count
      intIndice = 1

      Dim TablaCfds As String = objMaestraDao.GetHeaderTableName(m_BookNamePrefix)
      Dim ConsultaJoinOCxBloque = String.Empty
      Dim ConsultaJoinOCxBloqueValidandoSiExistenOC = String.Empty
      Dim dt As DataTable
      For Each row As DataRow In dtBloques.Rows

        strTabla = objMaestraDao.GetHeaderTableName(CInt(row("cve_bloq")))
        ' The first table starts the chain and each later table is appended with UNION. Because
        ' UNION drops duplicates, an OperationBookId found in several tables reaches the cursor
        ' only once.
        If String.IsNullOrEmpty(ConsultaJoinOCxBloque) Then
          ConsultaJoinOCxBloque = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", strTabla)
          ConsultaJoinOCxBloqueValidandoSiExistenOC = String.Format(" select top 1 OperationBookId from {0} where operationbookid is not null", strTabla)
        Else
          ConsultaJoinOCxBloqueValidandoSiExistenOC = String.Format(" {0} union select top 1 OperationBookId from {1} where operationbookid is not null ", ConsultaJoinOCxBloque, strTabla)
          ConsultaJoinOCxBloque = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", ConsultaJoinOCxBloque, strTabla)
        End If

      Next

      ' If no header table has a non-null OperationBookId, the method stops here with Nothing
      ' rather than an empty table, and so it does when no active book exists.
      If String.IsNullOrEmpty(ConsultaJoinOCxBloqueValidandoSiExistenOC) Then Return Nothing
      If Not String.IsNullOrEmpty(ConsultaJoinOCxBloqueValidandoSiExistenOC) Then
        ' This runs directly on the connection string, outside the main batch. It only tests
        ' whether any OperationBookId exists before the larger script is built.
        dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(ConsultaJoinOCxBloqueValidandoSiExistenOC, ConnectionString)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

        Else
          Return Nothing
        End If
      End If
      ' The cursor walks the distinct OperationBookIds and reads each one's header table from
      ' dbMAESTRA. The first pass creates #FE_Operation with SELECT INTO and later passes INSERT
      ' into it. The temp table is created inside exec(@sql), so every query that reads it must
      ' also be appended to @sql rather than to the outer batch.
      strQuery = "declare @OperationBookId int  " &
        "declare @sql as nvarchar(max)  " &
        "Set @sql = ''  " &
        "declare @campos as varchar(max)  " &
        "declare @camposS as varchar(max)  " &
        "declare @tabla as nvarchar(50)  " &
        "set @campos = 'cxcFolioPoliza as cxcFolioPoliza, IsNull(cxcFolioPolizaCanc, 0) as cxcFolioPolizaCanc' " &
        "set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc' " &
        " " &
        "declare #Cursor cursor local  " &
        "for " & ConsultaJoinOCxBloque & " " &
        "open #Cursor  " &
        "fetch #Cursor  " &
        "into @OperationBookId  " &
        "while @@fetch_status=0  " &
        "begin  " &
        "	select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId  " &
        "	if @sql = ''  " &
        "    begin  " &
        "		set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1)'  " &
        "   End  " &
        " Else" &
        " begin " &
        "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1)'" &
        " End" &
        " fetch #Cursor  " &
        "into @OperationBookId  " &
        "End " &
        "close #Cursor  " &
        "deallocate #Cursor "


      JoinOCQuery = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "


      ' A second pass appends one grouped select per block to @sql. The block whose header table
      ' matches TablaCfds, compared without regard to case, is skipped.
      For Each row As DataRow In dtBloques.Rows

        strTabla = objMaestraDao.GetHeaderTableName(CInt(row("cve_bloq")))

        If String.Compare(strTabla, TablaCfds, True) <> 0 Then
          ' The UNION keyword is left out only while intIndice is 1, so the first appended select
          ' opens the chain. This holds even when the first table in dtBloques was skipped. The
          ' client join picks one client row per RFC: the one matching IDCliente when that is set,
          ' else the row with the highest cvectacontable.
          strQuery = strQuery &
                    String.Format("set @sql = @sql + '  " & IIf(intIndice = 1, "", "UNION") & " select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate," &
                                  " tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total," &
                                  "tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,isnull(tbl.EstatusCancelacion,0) as EstatusCancelacion ,tbl.isCancelledSAT,tbl.CancelledOnSAT," &
                                  "tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad," &
                                  "tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as SALDO,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as LIQUIDADO " &
                                  "from {0} tbl  " &
                                  "left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) 
                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             
                                            LEFT OUTER JOIN [" & Replace(Replace(BaseDatos, "]", "]]"), "'", "''") & "].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  tbl.FolioNumber=convert(nvarchar(50),ep.numreferencia) and  ep.num_doc > 0 " & restriccionCobrado &
                                  "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId) " &
                                  "where (tbl.num_doc>0) AND ReceptorRFC=''" & Replace(ReceptorRFC, "'", "''''") & "'' {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " &
                                  "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total," &
                                  "tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT," &
                                  "tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad," &
                                  "tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ' ,FE_Operation.FolioNumber'",
                                  strTabla, TablaClientes, TablaPolizas, restriccionSucursal)

          ' intIndice counts only the selects actually appended, which is what drives the UNION
          ' choice above.
          intIndice += 1
        End If
      Next

      ' The drop goes inside @sql because the temp table exists only within that exec scope.
      strQuery = strQuery + " set @sql = @sql + ' Drop Table #FE_Operation' "

      strQuery = strQuery + " exec(@sql)"


      ' The whole batch runs as one command, and its result set is the UNION chain's rows. If
      ' every block was skipped, @sql holds only the #FE_Operation statements and the drop, so no
      ' row set is selected.
      Return ExecuteDatatable(strQuery, Nothing, Nothing)
    Catch ex As Exception
      Throw ex
    End Try

  End Function

End Class
