' Lists the invoices issued to one receiver RFC, together with each invoice's accounting balance,
' across the active books whose description contains m_BookNamePrefix. The method resolves table
' names through CLS_MAESTRA and reads the books from dbCONF_BLOQ. It then uses the books twice:
' once for a cursor that fills a temporary #FE_Operation table, and once for a UNION of per-book
' selects. All of it is concatenated into one dynamic statement held in @sql and run with exec, so
' the temporary table is created, joined and dropped inside a single execution. Values placed
' inside that nested string have their quotes doubled twice, once for each level of literal.
Imports System
Imports System.Data
Imports System.Linq
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess

Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Text.RegularExpressions
Imports System.Xml.Schema

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.libreriacfd
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Web
Imports System.ServiceModel.Channels
Imports LorvavexOCR

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Returns Nothing when no active book matches the prefix, or when no book table holds a
    ''' non-null OperationBookId. Otherwise it returns the rows produced by the dynamic batch.
    ''' ReceptorRFC filters the invoices, and BaseDatos names the database that holds the policy
    ''' table read for balances.
    ''' </summary>
    Public Function GetComprobantesEmitidosCliente(ReceptorRFC As String, BaseDatos As String) As DataTable
        Try
            Dim sSQL As String = String.Empty

            Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim TblEpoliza As String = m_Maestra.GetHeaderTableName("ePoliza")
            Dim TblCte As String = m_Maestra.GetHeaderTableName("eClient")


            Dim SeriesCancelacionCFDI As String = New CLS_SerieBAL().GetSeriesNotasCreditoQueryPart
            ' A policy entry matches when it has no SerieReferencia, or when SerieReferencia
            ' equals the invoice's series (an empty string for an empty series), or when it meets
            ' whatever condition the credit-note series part adds. The '''' pairs become '' inside
            ' @sql and an empty literal when exec runs.
            Dim joinEpoliza As String = String.Format("and ((ep.SerieReferencia is null) or (ep.SerieReferencia=case when tbl.folioseries<>'''' then  tbl.folioseries else '''' end) {0} )", SeriesCancelacionCFDI)

            Dim relacionSucursal As String = m_Maestra.GetHeaderTableName("eFact_UserSucursal")
            Dim whereClauseSeries As String = String.Empty
            Dim relacionSerieUsuario As String = m_Maestra.GetHeaderTableName("eFact_UserSerie")

            ' The series filter applies only when the user-series relation table is configured and
            ' at least one assignment is stored; otherwise invoices of any series are returned.
            If Not String.IsNullOrEmpty(relacionSerieUsuario) Then
                Dim userSerieBAL As New CLS_UserSerieBAL
                '30Nov2017: Se afectaba contabilidad que no efecturaba facturas, solo timbrados para otros sistemas
                If userSerieBAL.GetUserSerie("0=0").Count > 0 Then
                    ' The login is quoted twice because it lands inside @sql. A login a'b becomes
                    ' a''''b, the outer literal turns that into a''b inside @sql, and exec reads
                    ' it as a'b.
                    whereClauseSeries = String.Format(" and tbl.FolioSeries in (select us.serie from {0} us where us.asignadoausuario=''{1}'')", relacionSerieUsuario, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''''"))
                End If
            End If


            ' The left join keeps a matching book even when dbMaestra has no tab_enc row for it.
            sSQL = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '%{0}%') and (b.estatus = 'A')", m_BookNamePrefix)
            Dim tbl_libros As DataTable = ExecuteDatatable(sSQL, Nothing, Nothing)
            Dim qrySQL As String = String.Empty
            Dim countBooks As Integer = tbl_libros.Rows.Count
            Dim CountLoop As Integer = 1
            ' TblCFD is the header table for the prefix itself, and the second pass leaves it out.
            Dim TblCFD As String = m_Maestra.GetHeaderTableName(m_BookNamePrefix)
            Dim TblTRS As String = String.Empty

            'Validar que hay al menos un documento relacionado de los libros que utiliza el módulo
            Dim qryBooks As String = String.Empty
            Dim qryBooksTotal As String = String.Empty
            ' qryBooks grows into a UNION of distinct OperationBookId values from each book table
            ' and feeds the cursor below. qryBooksTotal is a lighter existence probe. From the
            ' second book on, it is the distinct query of the earlier books unioned with a top 1
            ' from the current one, so it yields a row whenever any table has one.
            For Each dr As DataRow In tbl_libros.Rows
                TblTRS = m_Maestra.GetHeaderTableName(CInt(dr("cve_bloq")))
                If String.IsNullOrEmpty(qryBooks) Then
                    qryBooks = String.Format(" select OperationBookId from {0} where operationbookid is not null group by OperationBookId ", TblTRS)
                    qryBooksTotal = String.Format(" select top 1 OperationBookId from {0} where operationbookid is not null", TblTRS)
                Else
                    qryBooksTotal = String.Format(" {0} union select top 1 OperationBookId from {1} where operationbookid is not null ", qryBooks, TblTRS)
                    qryBooks = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null group by OperationBookId ", qryBooks, TblTRS)
                End If
            Next
            ' With no active books there is no table to read, so Nothing is returned.
            If String.IsNullOrEmpty(qryBooksTotal) Then Return Nothing
            If Not String.IsNullOrEmpty(qryBooksTotal) Then
                Dim tblCountBooks As DataTable = SqlHelper.ExecuteDatatable(qryBooksTotal, Me.ConnectionString)
                ' If no OperationBookId exists, the cursor would fetch nothing, #FE_Operation
                ' would never be created, and the per-book selects that join it could not run.
                If tblCountBooks Is Nothing OrElse tblCountBooks.Rows.Count <= 0 Then Return Nothing
            End If
            ' The cursor walks the distinct OperationBookId values and looks up each one's
            ' tab_enc. The first value writes SELECT ... INTO #FE_Operation, and later values
            ' append INSERT INTO, each keeping generated operations (NUM_DOC > 0, IsGenerated = 1)
            ' with their policy folios and a null cxcFolioPolizaCanc turned into 0. For books 5
            ' and 7, @sql holds the SELECT INTO from 5's table followed by the INSERT from 7's.
            ' Because the table is created inside @sql, every statement that reads it must be
            ' appended to @sql too.
            qrySQL = "declare @OperationBookId int " & _
                  " declare @sql as nvarchar(max) " & _
                  " Set @sql = '' " & _
                  " declare @campos as varchar(max) " & _
                  " declare @camposS as varchar(max) " & _
                  " declare @tabla as nvarchar(50) " & _
                  " set @campos = 'cxcFolioPoliza as cxcFolioPoliza, IsNull(cxcFolioPolizaCanc, 0) as cxcFolioPolizaCanc'" & _
                  " set @camposS = ',FE_Operation.cxcFolioPoliza, FE_Operation.cxcFolioPolizaCanc' " & _
                 " declare #Cursor cursor local " & _
                 " for " & qryBooks & _
                 " open #Cursor " & _
                 " fetch #Cursor " & _
                 " into @OperationBookId " & _
                 " while @@fetch_status=0 " & _
                 " begin " & _
                 " " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId " & _
                 " " & vbTab & "if @sql = '' " & _
                 "     begin " & _
                 " " & vbTab & vbTab & "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber into #FE_Operation " & _
                 " from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1)'   " & _
                "  End  " & _
                " Else" & _
                " begin  " & _
                    "    set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ',FolioNumber from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1)'" & _
                " End " & _
                "fetch #Cursor " & _
                " into @OperationBookId " & _
                " End " & _
                "close #Cursor " & _
                " deallocate #Cursor "
            Dim joinPOLI As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "
            ' The second pass appends the per-book selects to @sql. Their GROUP BY lists each
            ' selected tbl column plus the FE_Operation keys. @CamposS is spliced in when the
            ' batch runs, so the cxcFolioPoliza columns brought in by FE_Operation.* are grouped
            ' as well.
            For Each dr As DataRow In tbl_libros.Rows
                TblTRS = m_Maestra.GetHeaderTableName(CInt(dr("cve_bloq")))
                ' The comparison ignores case.
                If String.Compare(TblTRS, TblCFD, True) <> 0 Then
                    If TblTRS = TblCFD Then
                        qrySQL += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,tbl.FolioNumber, ISNULL (tbl.UUID,'''') AS UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent,tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik, tbl.IsCancelledInZalrevik,FE_Operation.*,0 as Saldo,cast ((0)as bit) as Liquidado from {0} tbl {1} where (tbl.num_doc>0) and tbl.UUID is not null {2} ' ", TblTRS, joinPOLI, whereClauseSeries)
                    Else
                        ' Each remaining book adds one select, and UNION merges duplicate rows
                        ' across books. The client row is chosen per invoice: with IDCliente null
                        ' or 0 it is the RFC's client with the highest cvectacontable, otherwise
                        ' the one whose num_doc equals IDCliente. Policy entries in BaseDatos
                        ' match by account and by FolioNumber against numreferencia, both as
                        ' nvarchar(50). BaseDatos has ] doubled to stay inside its brackets and '
                        ' doubled for the outer literal. SALDO is total cargo minus total credito,
                        ' or 0 with no entries. For example, cargo 1000 and credito 1000 give
                        ' SALDO 0 and LIQUIDADO 1.
                        qrySQL &= String.Format("set @sql = @sql + '  " & IIf(CountLoop = 1, "", "UNION") & " select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.Email,isnull(tbl.FolioSeries,'''') as FolioSeries,CONVERT(nvarchar(50),tbl.FolioNumber) AS FolioNumber, ISNULL( tbl.UUID,'''') AS UUID,tbl.InvoiceDate," & _
                                                                                 " tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total," & _
                                                                                "tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,isnull(tbl.EstatusCancelacion,0) as EstatusCancelacion ,tbl.isCancelledSAT,tbl.CancelledOnSAT," & _
                                                                                "tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad," & _
                                                                                "tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.*,isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0) as SALDO,cast((case when isnull(sum(isnull(Ep.cargo, 0)) - sum(isnull(Ep.credito, 0)), 0)=0 then 1 else 0 end) as bit) as LIQUIDADO " & _
                                                                            "from {0} tbl  " & _
                                                                            ("left outer join {1} cli on tbl.ReceptorRFC=cli.RFC and cli.num_doc in ( case when isnull(tbl.IDCliente,0)=0 then (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 order by c.cvectacontable desc) " & vbCrLf & _
                                            "                                            else (select top 1 c.num_doc from {1} c where c.rfc = tbl.receptorrfc and c.num_doc > 0 and c.num_doc=tbl.IDCliente order by c.cvectacontable desc) end )                                             " & vbCrLf & _
                                            "                                            LEFT OUTER JOIN [") & Replace(Replace(BaseDatos, "]", "]]"), "'", "''") & "].[dbo].{2} Ep ON cli.cvectacontable=ep.cvectacontable and  tbl.FolioNumber=convert(nvarchar(50),ep.numreferencia) and  ep.num_doc > 0 " & joinEpoliza & _
                                            "INNER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND (tbl.OperationId = FE_Operation.OperationId) " & _
                                            "where (tbl.num_doc>0) AND ReceptorRFC=''" & Replace(ReceptorRFC, "'", "''''") & _
                                            "'' {3} group by  tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " & _
                                                                                "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total," & _
                                                                                "tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.EstatusCancelacion,tbl.isCancelledSAT,tbl.CancelledOnSAT," & _
                                                                                "tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad," & _
                                                                                "tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.OperationBookId,FE_Operation.OperationId'+@CamposS + ' ,FE_Operation.FolioNumber'", TblTRS, TblCte, TblEpoliza, whereClauseSeries)

                    End If
                    ' CountLoop advances only for books that produced a select, so only the first
                    ' of those selects goes without UNION.
                    CountLoop += 1
                End If
            Next
            ' The drop has to run inside the same exec that created #FE_Operation, so it is
            ' appended to @sql.
            qrySQL += " set @sql = @sql + ' Drop Table #FE_Operation' "
            qrySQL += " exec(@sql)"
            ' The cursor fetches and variable assignments return no rows, so the DataTable is
            ' filled from the union of the per-book selects.
            Return ExecuteDatatable(qrySQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
