' Builds and runs the SQL behind the receipt-document (comprobante) queries: monthly listings,
' reference updates, and lookups of the stored XML and cancellation acknowledgment. Every method
' first resolves logical book names or ids to physical header tables through CLS_MAESTRA, then
' formats those table names and the caller's values into SQL text run through SqlHelper. Quoted
' text values have their single quotes doubled once for plain SQL and twice where they end up
' inside dynamic SQL. The lookups by UUID alone and the cancelled-payments helper build T-SQL that
' discovers the tables at run time and runs them through exec or sp_executesql.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Info
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Info
Imports LORVAVEX.Formatos.DataLayer
Imports LORVAVEX.Formatos.Info
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.Satelites.Facturak.BAL
Partial Public Class CLS_ComprobanteDAO
	Inherits CLS_BaseDataObject

#Region "Sobrecargas"

	''' <summary>
	''' Lists a book's documents for one InvoiceDate year and month, using the attachment-aware
	''' query when a "Digital_Documentos" book resolves to a table and the plain join otherwise.
	''' </summary>
	Public Function GetComprobantesTableEx1(Book_Name As [String], Anio As Integer, Mes As Integer) As DataTable
		Dim s As New CLS_MAESTRA() With {
						.ConnectionString = ConnectionString}
		Try
			Dim HeaderTable = s.GetHeaderTableName(Book_Name)
			Dim DigitalDocsTable = s.GetHeaderTableName("Digital_Documentos")
			Dim EstPagadoTable = s.GetHeaderTableName("Estatus Pagado")
			Dim Query As String
			Dim fn As New CLS_TipoComprobanteBAL
			Dim exPagos As String = String.Empty
			' When a "PAGOS RECIBIDOS" document type exists, rows of that OperationType are
			' excluded; when it is not found, exPagos stays empty and no type filter is applied.
			Dim dfn As CLS_TipoComprobanteInfo = fn.GetTipoComprobanteByDescription("PAGOS RECIBIDOS")
			If dfn IsNot Nothing Then
				exPagos = String.Format(" and a.OperationType <> {0}", dfn.Id)
			End If
			If DigitalDocsTable = String.Empty Then
				Query = String.Format("select a.CVE_BLOQ, a.NUM_DOC,a.FHA_ALTA,a.USUARIO,a.ULTIMOUSR,a.Email,a.FolioSeries,a.FolioNumber, a.UUID,a.InvoiceDate, a.FechaTimbrado,a.EmisorClave, a.EmisorRFC, a.EmisorName, a.ReceptorRFC,a.ReceptorName,a.SubTotal,a.Descuento,a.IVA,a.IvaRetenido,a.IsrRetenido,a.Total,a.isSent,a.isCancelled, a.NoControl,a.CVE_BLOQ as BookId, a.Moneda, a.Paridad ,EP.Nombre,a.IsProgramado,a.IsPaid,a.PaidOn, a.IsInZalrevik from {0} a left outer join {1} EP on a.EstadoPagado= EP.NUM_DOC where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3}) {4}", HeaderTable, EstPagadoTable, $"{Anio}", $"{Mes}", exPagos)
			Else
				' Position matters: GetSpecialQueryForDigitalizer1 maps these to {0} header, {1}
				' digital documents, {2} year, {3} month, {4} paid-status table and {5} the
				' payments filter.
				Dim dtparam = {HeaderTable, DigitalDocsTable, $"{Anio}", $"{Mes}", EstPagadoTable, exPagos}
				Query = GetSpecialQueryForDigitalizer1(dtparam)
			End If
			Dim ds_head As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)

			Return ds_head
		Catch ex As Exception
			Throw ex
		End Try
	End Function
	''' <summary>
	''' Builds one batch of three statements in which #con1 and #con2 are filled and then joined for
	''' the final result. The batch is run through String.Format, so its text must not contain
	''' literal braces other than the {0}..{5} placeholders.
	''' </summary>
	Private Function GetSpecialQueryForDigitalizer1(params As String()) As String
		Dim sb As New StringBuilder
		Try
			' #con1 holds one row per owner key and numeric NoControl, with the number of
			' attachment records under it. A null NoControl is counted as '0'.
			sb.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
			sb.AppendLine("into #con1")
			sb.AppendLine("		   				      from {1} b")
			sb.AppendLine("		   				      where(b.num_doc > 0)")
			sb.AppendLine("		   				      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")

			sb.AppendLine("select a.CVE_BLOQ")
			sb.AppendLine(", a.NUM_DOC")
			sb.AppendLine(", a.FHA_ALTA")
			sb.AppendLine(", a.USUARIO")
			sb.AppendLine(", a.ULTIMOUSR")
			sb.AppendLine(", a.Email")
			sb.AppendLine(", a.FolioSeries")
			sb.AppendLine(", a.FolioNumber")
			' FolioNumberAux is the numeric part of FolioNumber, or of the UUID when FolioNumber
			' is null or '0'. It is the key that links a header to its attachments in #con1.
			sb.AppendLine(", (case when isnull(a.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(a.FolioNumber) else dbo.fGetNumericValueString(a.UUID) end) as FolioNumberAux")
			sb.AppendLine(", a.UUID")
			sb.AppendLine(", a.InvoiceDate")
			sb.AppendLine(", a.FechaTimbrado")
			sb.AppendLine(", a.EmisorClave")
			sb.AppendLine(", a.EmisorRFC")
			sb.AppendLine(", a.EmisorName")
			sb.AppendLine(", a.ReceptorRFC")
			sb.AppendLine(", a.ReceptorName")
			sb.AppendLine(", a.SubTotal")
			sb.AppendLine(", a.Descuento")
			sb.AppendLine(", a.IVA")
			sb.AppendLine(", a.Total")
			sb.AppendLine(", a.isSent")
			sb.AppendLine(", a.isCancelled")
			sb.AppendLine(", a.NoControl")
			sb.AppendLine(", a.CVE_BLOQ as BookId")
			sb.AppendLine(", a.Moneda")
			sb.AppendLine(", a.Paridad ")
			sb.AppendLine(", a.Departamento ")
			sb.AppendLine(",EP.Nombre ")
			sb.AppendLine(",a.IsProgramado")
			sb.AppendLine(",a.IsPaid")
			sb.AppendLine(",a.PaidOn")
			sb.AppendLine(",a.IsInZalrevik")
			sb.AppendLine(" into #con2")
			' Same filters as the plain query in GetComprobantesTableEx1, but this column list
			' adds Departamento and omits IvaRetenido and IsrRetenido, so callers of either path
			' see different columns.
			sb.AppendLine("from {0} a left outer join {4} EP on a.EstadoPagado= EP.NUM_DOC")
			sb.AppendLine("where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3}) {5}")

			sb.AppendLine("select a.CVE_BLOQ")
			sb.AppendLine(", a.NUM_DOC")
			sb.AppendLine(", a.FHA_ALTA")
			sb.AppendLine(", a.USUARIO")
			sb.AppendLine(", a.ULTIMOUSR")
			sb.AppendLine(", a.Email")
			sb.AppendLine(", a.FolioSeries")
			sb.AppendLine(", a.FolioNumber")
			sb.AppendLine(", a.UUID")
			sb.AppendLine(", a.InvoiceDate")
			sb.AppendLine(", a.FechaTimbrado")
			sb.AppendLine(", a.EmisorClave")
			sb.AppendLine(", a.EmisorRFC")
			sb.AppendLine(", a.EmisorName")
			sb.AppendLine(", a.ReceptorRFC")
			sb.AppendLine(", a.ReceptorName")
			sb.AppendLine(", a.SubTotal")
			sb.AppendLine(", a.Descuento")
			sb.AppendLine(", a.IVA")
			sb.AppendLine(", a.Total")
			sb.AppendLine(", a.isSent")
			sb.AppendLine(", a.isCancelled")
			sb.AppendLine(", a.NoControl")
			sb.AppendLine(", a.CVE_BLOQ as BookId")
			sb.AppendLine(", a.Moneda")
			sb.AppendLine(", a.Paridad ")
			sb.AppendLine(", a.Departamento ")
			sb.AppendLine(", bb.NoControl")
			sb.AppendLine(", a.Nombre ")
			sb.AppendLine(",a.IsProgramado")
			sb.AppendLine(",a.IsPaid")
			sb.AppendLine(",a.PaidOn")
			sb.AppendLine(",a.IsInZalrevik")
			' An unmatched header gets a null count from the left join, so both null and zero map
			' to HasAttachment = 0, and any positive count maps to 1.
			sb.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
			sb.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")

			' Both temporary tables are dropped at the end of the batch that created them, so each
			' call starts without leftover #con1 or #con2.
			sb.AppendLine("drop table #con1 ")
			sb.AppendLine("drop table #con2 ")
			Return String.Format(sb.ToString, params)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Sets the referencia column on every eFact_ReceivedCFD row whose uuid appears in the
	''' comma-separated list, and returns the value given by SqlHelper.ExecuteNonQuery.
	''' </summary>
	Public Function UpdateReferencia(ListaUUIDs As String, referencia As String) As Integer
		Try
			Dim m As New CLS_MAESTRA() With {
						.ConnectionString = ConnectionString}
			Dim BookHead = m.GetHeaderTableName("eFact_ReceivedCFD")
			' A null referencia is written as an empty string. Its quotes are doubled so the value
			' stays inside one SQL literal.
			Dim query As String = String.Format("update {0} set referencia = '{1}' where uuid in ({2})", BookHead, If(referencia, String.Empty).Replace("'", "''"), ToSqlStringList(ListaUUIDs))
			Return SqlHelper.ExecuteNonQuery(query, ConnectionString)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Turns a comma-separated list into a list of quoted SQL literals and accepts items that are
	''' already quoted. For example, " 'a','b''c', d ,," yields 'a','b''c','d': the outer quotes are
	''' stripped, '' is collapsed to ', the quotes are doubled again and the item is rewrapped, and
	''' blank items are dropped.
	''' </summary>
	Private Shared Function ToSqlStringList(lista As String) As String
		Dim items As New System.Collections.Generic.List(Of String)
		For Each item As String In If(lista, String.Empty).Split(","c)
			Dim value As String = item.Trim()
			' The length check keeps a lone "'" from being treated as a quoted empty value.
			If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
				value = value.Substring(1, value.Length - 2).Replace("''", "'")
			End If
			If value.Length > 0 Then
				items.Add("'" & value.Replace("'", "''") & "'")
			End If
		Next
		Return String.Join(",", items)
	End Function

	''' <summary>
	''' Funcion para Obtener el XmlComprobante
	''' </summary>
	''' <param name="ComprobanteInfo">Objeto <see cref="CLS_ComprobanteInfo"/> del Comprobante del que se desea obtener el XML</param>
	''' <returns>String del XML</returns>
	Public Function GetXml(ComprobanteInfo As CLS_ComprobanteInfo) As String
		Try
			Dim m As New CLS_MAESTRA() With {
							.ConnectionString = ConnectionString}
			' ComprobanteBookId selects the header table. When it resolves to no table the method
			' returns Nothing rather than querying.
			Dim BookHead = m.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
			If Not String.IsNullOrWhiteSpace(BookHead) Then
				' Only rows with a positive NUM_DOC and a nonzero SerieID qualify, and a null
				' CFDXML comes back as an empty string.
				Dim Query As String = String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", BookHead, ComprobanteInfo.Id)
				Return CType(SqlHelper.ExecuteScalar(Query, ConnectionString), String)
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception($"GetXml: {ex.Message}")
		End Try
	End Function

	''' <summary>
	''' Searches the table of the given book when BookId is positive, and otherwise falls back to
	''' the overload that searches every eFact_Cfds book.
	''' </summary>
	Public Function GetXml(UUID As String, BookId As Integer) As String
		Try
			If String.IsNullOrWhiteSpace(UUID) Then
				Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
			End If
			If BookId > 0 Then
				Dim m As New CLS_MAESTRA() With {
							.ConnectionString = ConnectionString}
				Dim BookHead = m.GetHeaderTableName(BookId)
				If String.IsNullOrWhiteSpace(BookHead) Then
					' This message is caught by the Catch below and comes back with the "GetXml: "
					' prefix. Errors from the fallback overload already carry that prefix, so they
					' end up with it twice.
					Throw New Exception($"No se puede obtener el comprobante, No existe el book {BookName}... con la clave {BookId}.")
				End If
				Dim Query As String = String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and UUID='{1}'", BookHead, UUID.Replace("'", "''"))
				Return CType(SqlHelper.ExecuteScalar(Query, ConnectionString), String)
			End If
			Return GetXml(UUID)
		Catch ex As Exception
			Throw New Exception($"GetXml: {ex.Message}")
		End Try
	End Function
	''' <summary>
	''' Finds the XML of a UUID without knowing its book. It builds one dynamic batch with a guarded
	''' select per eFact_Cfds header table (TAB_ENC) and executes it as a single scalar query.
	''' </summary>
	Public Function GetXml(UUID As String) As String
		Try
			If String.IsNullOrWhiteSpace(UUID) Then
				Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
			End If
			Dim sb As String = String.Empty
			sb &= String.Format("declare @Query as nvarchar(max) {0}", vbCrLf)
			sb &= String.Format("set @Query = 'declare @CFDXML as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf)
			' Each table adds a line that runs only while @CFDXML is still null, so the first
			' table that holds the UUID supplies the result. The UUID sits inside two nested
			' literals, so its quotes are quadrupled: a'b is written as a''''b, becomes a''b
			' inside @Query and is a'b again when executed.
			sb &= String.Format("select @Query = @Query + 'if @CFDXML is NULL select top 1 @CFDXML=CFDXML from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", UUID.Replace("'", "''''"), vbCrLf)
			sb &= String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf)
			' The last statement always returns one row, so a UUID found in no table yields an
			' empty string.
			sb &= String.Format("set @Query = @Query + 'select isnull(@CFDXML,'''') as [CFDXML]' {0}", vbCrLf)
			sb &= "exec (@Query)"
			Return CType(SqlHelper.ExecuteScalar(sb, ConnectionString), String)
		Catch ex As Exception
			Throw New Exception($"GetXml: {ex.Message}")
		End Try
	End Function

	''' <summary>
	''' Funcion para Obtener el XmlAcuseCancelacion
	''' </summary>
	''' <param name="ComprobanteInfo">Objeto <see cref="CLS_ComprobanteInfo"/> del Comprobante del que se desea obtener el XML</param>
	''' <returns>String de acuse</returns>
	Public Function GetXmlAcuseCancelado(ComprobanteInfo As CLS_ComprobanteInfo) As String
		Try
			Dim m As New CLS_MAESTRA() With {
					.ConnectionString = ConnectionString}
			' Mirrors GetXml for the AcuseCancelado column, with the same book and SerieID rules,
			' and returns Nothing when the book has no table.
			Dim BookHead = m.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
			If Not String.IsNullOrWhiteSpace(BookHead) Then
				Dim Query As String = String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", BookHead, ComprobanteInfo.Id)
				Return CType(SqlHelper.ExecuteScalar(Query, ConnectionString), String)
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception($"GetXmlAcuseCancelado: {ex.Message}")
		End Try
	End Function

	''' <summary>
	''' Uses the given book when BookId is positive and otherwise searches all eFact_Cfds books.
	''' Errors are rethrown with the method-name prefix.
	''' </summary>
	Public Function GetXmlAcuseCancelado(UUID As String, BookId As Integer) As String
		Try
			If String.IsNullOrWhiteSpace(UUID) Then
				Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
			End If
			If BookId > 0 Then
				Dim m As New CLS_MAESTRA() With {
							.ConnectionString = ConnectionString}
				Dim BookHead = m.GetHeaderTableName(BookId)
				If String.IsNullOrWhiteSpace(BookHead) Then
					Throw New Exception($"No se puede obtener el comprobante, No existe el book {BookName}... con la clave {BookId}.")
				End If
				Dim Query As String = String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and UUID='{1}'", BookHead, UUID.Replace("'", "''"))
				Return CType(SqlHelper.ExecuteScalar(Query, ConnectionString), String)
			End If
			Return GetXmlAcuseCancelado(UUID)
		Catch ex As Exception
			Throw New Exception($"GetXmlAcuseCancelado: {ex.Message}")
		End Try
	End Function
	''' <summary>
	''' Same dynamic per-table search as GetXml(UUID), applied to AcuseCancelado. Here too the
	''' quadrupled quotes keep the UUID intact through both levels of literals.
	''' </summary>
	Public Function GetXmlAcuseCancelado(UUID As String) As String
		Try
			If String.IsNullOrWhiteSpace(UUID) Then
				Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
			End If
			Dim sb As String = String.Empty
			sb &= String.Format("declare @Query as nvarchar(max) {0}", vbCrLf)
			sb &= String.Format("set @Query = 'declare @ACUSE as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf)
			sb &= String.Format("select @Query = @Query + 'if @ACUSE is NULL select top 1 @ACUSE=AcuseCancelado from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", UUID.Replace("'", "''''"), vbCrLf)
			sb &= String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf)
			sb &= String.Format("set @Query = @Query + 'select isnull(@ACUSE,'''') as [AcuseCancelado]' {0}", vbCrLf)
			sb &= "exec (@Query)"
			Return CType(SqlHelper.ExecuteScalar(sb, ConnectionString), String)
		Catch ex As Exception
			Throw New Exception($"GetXmlAcuseCancelado: {ex.Message}")
		End Try
	End Function
	''' <summary>
	''' Funcion para Obtener los Comprobantes relacioonados a Pagos para obtener el Xml de Retencion
	''' </summary>
	''' <param name="RFCCliente">RFC del Receptor del Pago</param>
	''' <returns>DataTable con los pagos de comprobantes cancelados</returns>
	Public Function GetAyudaPagosCancelados(RFCCliente As String) As DataTable
		Try
			Dim m As New CLS_MAESTRA() With {
					.ConnectionString = ConnectionString}
			Dim EFact_SPAG09 = m.GetHeaderTableName("eFact_SPAG09")
			Dim eFact_Folios = m.GetHeaderTableName("efact_Folios")
			Dim CompsPagosHead = m.GetHeaderTableName(CLS_RecepcionPagosDAO.BookName2)
			If Not String.IsNullOrEmpty(EFact_SPAG09) Then
				Dim sb As New System.Text.StringBuilder
				sb.AppendLine("Declare @BookIdPago INT")
				sb.AppendLine("Declare @BOOKOPERTYPE NVARCHAR(50)")
				sb.AppendLine("Declare @OPERTYPE NVARCHAR(50)")
				sb.AppendLine("Declare @queryOT NVARCHAR(1000)")
				sb.AppendLine("Declare @BOOKID AS INTEGER")
				sb.AppendLine("Declare @QUERY AS NVARCHAR(MAX)")
				sb.AppendLine("Declare @NUM_DOC AS INT ")
				sb.AppendLine("Declare @COMP_ID AS INT")
				sb.AppendLine("Declare @COMP_BOOKID AS INT")
				sb.AppendLine("CREATE TABLE #PAGO1 (UUID NVARCHAR(100),FechaPago DATETIME, FOLIOSERIES NVARCHAR(50), FOLIONUMBER NVARCHAR(50),Monto float)")
				sb.AppendLine("CREATE TABLE #TEMP1 (NUM_DOC INT, COMPROBANTEID INT,COMPROBANTEBOOKID INT)")
				' #TEMP1 holds the payment-complement rows that point to a document and its book.
				' Temporary tables made in this batch stay visible inside the sp_executesql calls
				' below.
				sb.AppendLine(String.Format("Insert INTO  #TEMP1 Select NUM_DOC,COMPROBANTEID,COMPROBANTEBOOKID FROM {0} WHERE  COMPROBANTEID Is Not NULL And COMPROBANTEBOOKID Is Not NULL", CompsPagosHead))
				sb.AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
				' The payments operation type is read through sp_executesql because the
				' operation-type table name (dbENC plus the book id) is known only at run time.
				sb.AppendLine(String.Format("Set @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", eFact_Folios))
				sb.AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")
				sb.AppendLine("Set @BookIdPago=0	")
				sb.AppendLine("Set @QUERY=''")
				sb.AppendLine("Declare #SeriesPagos CURSOR LOCAL  ")
				' Outer cursor: each active folio series whose operation type is payments. Inner
				' cursor: each linked payment, so every pair runs one dynamic insert.
				sb.AppendLine(String.Format("For SELECT  F.BookId FROM  {0} F   where F.active= 1 And F.num_doc > 0 And F.operationType =@OPERTYPE", eFact_Folios))
				sb.AppendLine("OPEN #SeriesPagos  ")
				sb.AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
				sb.AppendLine("While @@FETCH_STATUS=0  ")
				sb.AppendLine("BEGIN  ")
				sb.AppendLine("   Declare #PagosV CURSOR LOCAL  ")
				sb.AppendLine("   For SELECT  * FROM #TEMP1 ")
				sb.AppendLine("   OPEN #PagosV  ")
				sb.AppendLine("   FETCH #PagosV INTO @NUM_DOC,@COMP_ID,@COMP_BOOKID")
				sb.AppendLine("   While @@FETCH_STATUS=0  ")
				sb.AppendLine("   BEGIN  ")
				sb.AppendLine("       Set @QUERY =  N'INSERT INTO #PAGO1 SELECT SP.UUID,PP.FECHAPAGO, SP.FOLIOSERIE, SP.FOLIONUMBER ,PP.Monto")
				sb.AppendLine("       FROM  #TEMP1 T")
				sb.AppendLine(String.Format("       Left OUTER JOIN {0} PP On T.NUM_DOC=PP.NUM_DOC", CompsPagosHead))
				' The document table and the series table are chosen per row by appending
				' @COMP_BOOKID and @BookIdPago to dbENC. This is why the insert has to be dynamic
				' SQL.
				sb.AppendLine("       Left OUTER JOIN DBENC'+CAST(@COMP_BOOKID AS NVARCHAR(10))+' C ON PP.COMPROBANTEID=C.NUM_DOC AND PP.COMPROBANTEBOOKID=C.CVE_BLOQ")
				sb.AppendLine("       Left OUTER JOIN DBENC'+CAST(@BookIdPago AS NVARCHAR(10))+' SP ON C.FOLIOSERIES=SP.FOLIOSERIE AND C.FOLIONUMBER=SP.FOLIONUMBER")
				' Keeps only cancelled series documents of this RFC. The RFC's quotes are
				' quadrupled because the value sits inside the @QUERY literal, and a null RFC
				' becomes an empty string.
				sb.AppendLine(String.Format("       WHERE PP.NUM_DOC = '+CAST(@NUM_DOC AS NVARCHAR(10))+' AND C.OperationBookId='+CAST(@BookIdPago AS NVARCHAR(10))+' and SP.IsCancelled=1 AND SP.RFC=''{0}''", If(RFCCliente, String.Empty).Replace("'", "''''")))
				sb.AppendLine("       GROUP BY SP.UUID,PP.FECHAPAGO,SP.FOLIOSERIE, SP.FOLIONUMBER ,PP.Monto'")
				sb.AppendLine("       EXECUTE SP_EXECUTESQL @QUERY")
				sb.AppendLine("   FETCH #PagosV INTO @NUM_DOC,@COMP_ID,@COMP_BOOKID")
				sb.AppendLine("END")
				sb.AppendLine("CLOSE #PagosV  ")
				sb.AppendLine("DEALLOCATE #PagosV  ")
				sb.AppendLine("FETCH #SeriesPagos INTO @BookIdPago  ")
				sb.AppendLine("End")
				sb.AppendLine("CLOSE #SeriesPagos  ")
				sb.AppendLine("DEALLOCATE #SeriesPagos  ")
				' #PAGO1 is selected before it is dropped, so the rows returned are those
				' collected by all the cursor passes.
				sb.AppendLine("Select * FROM #PAGO1")
				sb.AppendLine("DROP TABLE #TEMP1")
				sb.AppendLine("DROP TABLE #PAGO1")
				Dim dt As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, ConnectionString)
				If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
					Return dt
				End If
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	Public Function GetComprobantesTable3(Book_Name As [String], Anio As Integer, Mes As Integer) As DataTable
		Try
			Dim m As New CLS_MAESTRA() With {
				.ConnectionString = ConnectionString}
			Dim HeaderTable = m.GetHeaderTableName(Book_Name)
			Dim EstPagadoTable = m.GetHeaderTableName("Estatus Pagado")
			Dim paramsList As New Hashtable
			paramsList.Add("@ANIO", Anio)
			paramsList.Add("@MES", Mes)
			Dim ds_head As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_RPT_VALIDANET_FACTURASRECIBIDAS", paramsList, ConnectionString)

			Return ds_head
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Same stored procedure, but filtered by user and an optional date range.
	''' </summary>
	Public Function GetComprobantesTable3(Book_Name As [String], fini As [String], ffin As [String], usr As [String]) As DataTable
		Try
			Dim dtIni, dtFin As Date
			If Not String.IsNullOrEmpty(fini) Then
				' CType parses the text using the current culture. Text that cannot be parsed
				' throws here and is rethrown to the caller.
				dtIni = CType(fini, Date)
			End If
			If Not String.IsNullOrEmpty(ffin) Then
				dtFin = CType(ffin, Date)
			End If
			Dim m As New CLS_MAESTRA() With {
				.ConnectionString = ConnectionString}
			Dim HeaderTable = m.GetHeaderTableName(Book_Name)
			Dim EstPagadoTable = m.GetHeaderTableName("Estatus Pagado")
			Dim paramsList As New Hashtable
			paramsList.Add("@USUARIO", usr)
			' A missing bound is sent as an empty string, and a given one is normalized to
			' yyyy-MM-dd whatever format it arrived in.
			paramsList.Add("@FHAINI", If(String.IsNullOrEmpty(fini), "", dtIni.ToString("yyyy-MM-dd")))
			paramsList.Add("@FHAFIN", If(String.IsNullOrEmpty(ffin), "", dtFin.ToString("yyyy-MM-dd")))
			Dim ds_head As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_RPT_VALIDANET_FACTURASRECIBIDAS", paramsList, ConnectionString)

			Return ds_head
		Catch ex As Exception
			Throw ex
		End Try
	End Function
	''' <summary>
	''' Returns the SQL text for the received-documents listing, ending in an unfilled {0} after the
	''' num_doc filter. The caller must fill it with String.Format, with an empty string when no
	''' extra condition is needed.
	''' </summary>
	Public Function QueryNormal() As String
		Dim Mtro = New eBOOK.DataLayer.CLS_MAESTRA
		Dim HeaderTable = Mtro.GetHeaderTableName("eFact_ReceivedCFD")
		Dim EstPagadoTable = Mtro.GetHeaderTableName("Estatus Pagado")
		Dim ProveedoresSAP = Mtro.GetHeaderTableName("eFact_SRecibidas09")

		Dim Cadena1 = "%', CR.CFDXML) - 18),0,PATINDEX('%"
		Dim Cadena2 = "PATINDEX('%TipoDeComprobante=" + Chr(34) + "%', CR.CFDXML) - 18))) AS TypeDescription"

		Dim SQ1 As New System.Text.StringBuilder
		' The pattern TipoDeComprobante=" is 19 characters long, so RIGHT(..., LEN - position -
		' 18) starts right after its opening quote. SUBSTRING from 0 with length equal to the
		' closing quote's position then returns the characters before that quote; for example,
		' text I"... gives position 2 and returns I.
		SQ1.AppendLine(String.Format("select CR.NUM_DOC,CR.Email, (cast(0 as bit)) as Complementos,CR.NUM_DOC as ID, CR.FHA_ALTA , CR.USUARIO,SUBSTRING(RIGHT(CR.CFDXML, LEN(CR.CFDXML) - PATINDEX('%TipoDeComprobante=" + Chr(34) + "{0}" + Chr(34) + "%',RIGHT(CR.CFDXML, LEN(CR.CFDXML) - {1},", Cadena1, Cadena2))
		SQ1.AppendLine("CR.FolioSeries, CR.FolioNumber, CR.UUID, CR.InvoiceDate, CR.FechaTimbrado,")
		SQ1.AppendLine("CR.EmisorClave, CR.EmisorRFC, CR.EmisorName,CR.SubTotal,")
		SQ1.AppendLine("CR.Descuento, CR.IVA, CR.IvaRetenido, CR.IsrRetenido, CR.Total, CR.isSent, CR.isCancelled,")
		SQ1.AppendLine("CR.IsCancelledSAT, CR.NoControl, CR.CVE_BLOQ As BookId, CR.Moneda, CR.Paridad,")
		' ValInterna is inverted: a null or '0' value reports 1 and anything else reports 0.
		SQ1.AppendLine("CR.DocSap, MonSap, ImporteSap,CASE WHEN (ISNULL(ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,")
		' IMAGE is 0 for paid documents, 1 for scheduled unpaid ones and null otherwise.
		SQ1.AppendLine("CR.Departamento, CR.IsInZalrevik,CAST( CASE WHEN CR.IsPaid=1 THEN '0' ELSE CASE WHEN CR.IsProgramado=1 THEN '1' END END as bit) AS IMAGE , CR.IsProgramado, CR.IsPaid, CR.PaidOn, CR.IsCancelledInZalrevik ,")
		' The foreign-currency amounts are divided by Paridad only when it exceeds 1, and are 0
		' otherwise.
		SQ1.AppendLine("EP.Nombre, CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],")
		SQ1.AppendLine("Case when CR.paridad>1 then (CR.IVA/CR.Paridad) else 0 end as [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) else 0 end as [Total_MonExt], ")
		' UltimoUsuario falls back to USUARIO when ULTIMOUSR is null or empty.
		SQ1.AppendLine("Case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia,")
		SQ1.AppendLine("CR.EstatusSat, CR.FechaActualizacionSat, CR.ListaNegra, PR.FormaDePago, PR.MetodoDePago,CR.Observaciones,CR.FhaInicialXML,CR.EstatusIniSat ,CR.Mensaje,CR.Version,CAST(0 AS BIT) AS HASATTACHMENT")
		SQ1.AppendLine(String.Format("From {0} CR ", HeaderTable))
		SQ1.AppendLine(String.Format("Left outer join {0} PR on CR.UUID= PR.UUID", ProveedoresSAP))
		SQ1.AppendLine(String.Format("Left outer join {0} EP on CR.EstadoPagado= EP.NUM_DOC ", EstPagadoTable))
		SQ1.AppendLine("where(CR.num_doc > 0) {0}")
		Return SQ1.ToString
	End Function
#End Region

End Class
