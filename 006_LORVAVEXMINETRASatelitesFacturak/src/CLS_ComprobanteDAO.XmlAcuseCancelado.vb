' Reads and updates CFDI records kept in eBook header tables. Before any SQL is built, the
' physical table names are found at run time through CLS_MAESTRA.GetHeaderTableName. Listing
' methods return DataTables from one of three sources: ad-hoc SQL text, the
' usp_RPT_VALIDANET_FACTURASRECIBIDAS stored procedure, or SQL text that is not run and carries a
' {0} placeholder for the caller. The GetXml and GetXmlAcuseCancelado overloads form a chain: a
' known book is queried directly, and a non-positive book key falls back to a dynamic search over
' books whose description starts with eFact_Cfds. Single quotes in values placed inside SQL
' literals are doubled, or quadrupled where the literal is nested inside dynamic SQL.
Imports Cryptography
Imports System.Collections.Generic
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.CFDI.Catalogos
Imports LORVAVEX.MINETRA.CoreDatabase
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.TasaFlete
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Operations
Imports LORVAVEX.MINETRA.Libraries.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.Libraries.eFacturas.DataLayer
Imports LORVAVEX.MINETRA.Libraries.eFacturas.DataLayer.Operations
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Operations

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


#Region "Access to eBook Rules"

    ''' <summary>
    ''' Obtiene los registros con la informacion de los comprobantes guardados
    ''' </summary>
    Public Function GetComprobantesTableEx1(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        ' Returns one month of headers from the book named Book_Name, filtered by the year and
        ' month of InvoiceDate. Only rows with num_doc above zero are kept. Each row also carries
        ' the Nombre of the paid-status record joined through EstadoPagado.
        Dim dt As DataTable

        Dim db = New CLS_MAESTRA With {.ConnectionString = ConnectionString}

        Try
            'Header table name
            Dim tname = db.GetHeaderTableName(Book_Name)
            Dim ls_DigitalTablename = db.GetHeaderTableName("Digital_Documentos")
            Dim ls_EstatusPagado = db.GetHeaderTableName("Estatus Pagado")
            Dim qry As String
            Dim ls_CondPagosRecibidos As String
            Dim dal_Aux As New CLS_TipoComprobanteBAL
            ls_CondPagosRecibidos = String.Empty
            ' Payments received are excluded only if a tipo comprobante described as PAGOS
            ' RECIBIDOS exists; otherwise the condition stays empty and all operation types are
            ' returned. Example: with Id 7 the fragment becomes " and a.OperationType <> 7".
            Dim l_PReci = dal_Aux.GetTipoComprobanteByDescription("PAGOS RECIBIDOS")
            If l_PReci IsNot Nothing Then
                ls_CondPagosRecibidos = String.Format(" and a.OperationType <> {0}", l_PReci.Id)
            End If

            ' The lookup decides the column set callers receive. If Digital_Documentos resolves to
            ' a table, the query from GetSpecialQueryForDigitalizer1 is used; it adds Departamento
            ' and HasAttachment but has no IvaRetenido or IsrRetenido.
            If ls_DigitalTablename = String.Empty Then
                qry = String.Format("select a.CVE_BLOQ, a.NUM_DOC,a.FHA_ALTA,a.USUARIO,a.ULTIMOUSR,a.Email,a.FolioSeries,a.FolioNumber, a.UUID,a.InvoiceDate, a.FechaTimbrado,a.EmisorClave, a.EmisorRFC, a.EmisorName, a.ReceptorRFC,a.ReceptorName,a.SubTotal,a.Descuento,a.IVA,a.IvaRetenido,a.IsrRetenido,a.Total,a.isSent,a.isCancelled, a.NoControl,a.CVE_BLOQ as BookId, a.Moneda, a.Paridad ,EP.Nombre,a.IsProgramado,a.IsPaid,a.PaidOn, a.IsInZalrevik from {0} a left outer join {1} EP on a.EstadoPagado= EP.NUM_DOC where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3}) {4}", tname, ls_EstatusPagado, Anio.ToString, Mes.ToString, ls_CondPagosRecibidos)
            Else
                ' The array order must match the placeholders of GetSpecialQueryForDigitalizer1:
                ' {0} header table, {1} digital-documents table, {2} year, {3} month, {4}
                ' paid-status table, {5} extra condition. Reordering it joins the wrong tables.
                qry = Me.GetSpecialQueryForDigitalizer1(New String() {tname, ls_DigitalTablename, Anio.ToString, Mes.ToString, ls_EstatusPagado, ls_CondPagosRecibidos})
            End If
            dt = SqlHelper.ExecuteDatatable(qry, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Builds one SQL batch of three statements that share two temp tables. #con1 counts attachment
    ''' rows per owner key and numeric control number, #con2 holds the month's headers with a
    ''' numeric folio key, and the final select left-joins them to set HasAttachment. The temp
    ''' tables are dropped at the end of the same batch, so the text must run as a whole.
    ''' </summary>
    Private Function GetSpecialQueryForDigitalizer1(params As String()) As String
        Dim qry As String
        Dim sb As New StringBuilder
        Try
            ' NoControl goes through dbo.fGetNumericValueString and numeric(18,0), with null
            ' treated as '0', so it can be matched numerically against the folio key built in
            ' #con2. The GROUP BY repeats the same expression so each owner and control number
            ' gives one count.
            sb.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
            sb.AppendLine("into #con1")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      from {1} b")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      where(b.num_doc > 0)")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")

            sb.AppendLine("select a.CVE_BLOQ")
            sb.AppendLine(", a.NUM_DOC")
            sb.AppendLine(", a.FHA_ALTA")
            sb.AppendLine(", a.USUARIO")
            sb.AppendLine(", a.ULTIMOUSR")
            sb.AppendLine(", a.Email")
            sb.AppendLine(", a.FolioSeries")
            sb.AppendLine(", a.FolioNumber")
            ' When FolioNumber is null or '0', FolioNumberAux is taken from the UUID instead, so
            ' documents without a folio can still match attachments.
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
            sb.AppendLine("from {0} a left outer join {4} EP on a.EstadoPagado= EP.NUM_DOC")
            ' {5} is appended as-is after the date filter, so it must be empty or start with "
            ' and".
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
            ' HasAttachment is 1 only when a matching #con1 group exists with a non-zero count.
            ' Rows without a match get null from the left join and therefore 0.
            sb.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
            ' A match needs two things: the issuer RFC equals the attachment owner key, and the
            ' numeric folio key equals the numeric control number. FolioNumberAux is converted to
            ' numeric(18,0) here because #con2 keeps the function's raw result.
            sb.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")

            sb.AppendLine("drop table #con1 ")
            sb.AppendLine("drop table #con2 ")
            ' String.Format takes the string array as its argument list, so params(0) to params(5)
            ' fill {0} to {5}. The SQL text has no other braces, so formatting does not fail.
            qry = String.Format(sb.ToString, params)
        Catch ex As Exception
            Throw ex
        End Try
        Return qry
    End Function

    ''' <summary>
    ''' Actualiza referencia en la tabla eFact_ReceivedCFD
    ''' </summary>
    Public Function UpdateReferencia(ByVal ListaUUIDs As String, ByVal referencia As String) As Integer
        ' Sets the referencia column of the eFact_ReceivedCFD header table for every UUID in the
        ' comma-separated list and returns the affected row count.
        Dim rows As Integer = 0
        Dim tblHeaderName As String
        Try
            Dim db As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tblHeaderName = db.GetHeaderTableName("eFact_ReceivedCFD")
            Dim queryRef As String
            ' A null referencia is stored as an empty string, and its single quotes are doubled to
            ' keep it inside the literal. The UUID list is rebuilt by QuoteUuidList rather than
            ' inserted as given.
            queryRef = String.Format("update {0} set referencia = '{1}' where uuid in ({2})", tblHeaderName, If(referencia, "").Replace("'", "''"), QuoteUuidList(ListaUUIDs))
            rows = SqlHelper.ExecuteNonQuery(queryRef, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return rows
    End Function

    ''' <summary>
    ''' Turns a comma-separated UUID list into quoted SQL literals. Each item is trimmed and one
    ''' pair of surrounding quotes is removed, undoing doubled quotes inside it. Blank items are
    ''' dropped and the rest are re-quoted with quotes doubled. Example: "'A', B ,," gives 'A','B',
    ''' and a null or empty list gives an empty string.
    ''' </summary>
    Private Shared Function QuoteUuidList(ByVal lista As String) As String
        Dim items As New List(Of String)
        For Each item As String In If(lista, "").Split(","c)
            Dim value As String = item.Trim()
            ' The length check stops a lone quote character from counting as both the opening and
            ' the closing quote. A bare '' pair becomes empty and is then skipped.
            If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
                value = value.Substring(1, value.Length - 2).Replace("''", "'")
            End If
            If value.Length > 0 Then items.Add("'" & value.Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function

    ''' <summary>
    ''' Returns the stored CFDXML of the row whose NUM_DOC equals ComprobanteInfo.Id in book
    ''' ComprobanteBookId, but only when its SerieID is non-zero. A null column comes back as an
    ''' empty string, and an unresolved book returns Nothing.
    ''' </summary>
    Public Function GetXml(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try
            Dim tblHeaderName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            If Not String.IsNullOrWhiteSpace(tblHeaderName) Then
                Return CType(SqlHelper.ExecuteScalar(String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", tblHeaderName, ComprobanteInfo.Id), ConnectionString), String)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure, including one from the table-name lookup, is rethrown as a new
            ' exception whose message starts with the method name.
            Throw New Exception(String.Format("GetXml: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' A blank UUID is rejected. A BookId of zero or less hands the work to the single-argument
    ''' overload, which searches every eFact_Cfds book instead of one table.
    ''' </summary>
    Public Function GetXml(UUID As String, BookId As Integer) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
            ElseIf BookId <= 0 Then
                Return GetXml(UUID)
            End If
            Dim tblHeaderName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookId)
            If String.IsNullOrWhiteSpace(tblHeaderName) Then
                ' This exception is raised inside the Try, so callers receive it with the "GetXml:
                ' " prefix. Errors from the delegated overload are wrapped twice, giving "GetXml:
                ' GetXml: ...".
                Throw New Exception(String.Format("No se puede obtener el comprobante, No existe el book {0}... con la clave {1}.", BookName, BookId))
            End If
            ' Unlike the ComprobanteInfo overload, this lookup does not require a SerieID. Quotes
            ' in the UUID are doubled once because the value sits in a single literal.
            Return CType(SqlHelper.ExecuteScalar(String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and UUID='{1}'", tblHeaderName, UUID.Replace("'", "''")), ConnectionString), String)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXml: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXml(UUID As String) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
            ' Quotes in the UUID are quadrupled because the value passes through two literal
            ' levels: one quote becomes '''' in the outer text, '' in the generated @Query, and a
            ' single quote when @Query runs.
            Dim Qry As String = "declare @Query as nvarchar(max) " & vbCrLf & _
                         String.Format("set @Query = 'declare @CFDXML as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf) & _
                         String.Format("select @Query = @Query + 'if @CFDXML is NULL select top 1 @CFDXML=CFDXML from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", UUID.Replace("'", "''''"), vbCrLf) & _
                         String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf) & _
                         String.Format("set @Query = @Query + 'select isnull(@CFDXML,'''') as [CFDXML]' {0}", vbCrLf) & _
                         "exec (@Query)"
            ' exec runs the generated batch, whose last select is its only result set, so
            ' ExecuteScalar reads the CFDXML value from it.
            Return CType(SqlHelper.ExecuteScalar(Qry, ConnectionString), String)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXml: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetXml for a ComprobanteInfo, but reads AcuseCancelado. Null becomes an empty
    ''' string, and an unresolved book returns Nothing.
    ''' </summary>
    Public Function GetXmlAcuseCancelado(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try
            Dim tblHeaderName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            If Not String.IsNullOrWhiteSpace(tblHeaderName) Then
                Return CType(SqlHelper.ExecuteScalar(String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", tblHeaderName, ComprobanteInfo.Id), ConnectionString), String)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetXml(UUID, BookId) for the AcuseCancelado column. That includes the fallback
    ''' search across eFact_Cfds books when BookId is zero or less, and the doubled prefix on errors
    ''' from that fallback.
    ''' </summary>
    Public Function GetXmlAcuseCancelado(UUID As String, BookId As Integer) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
            ElseIf BookId <= 0 Then
                Return GetXmlAcuseCancelado(UUID)
            End If
            Dim tblHeaderName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookId)
            If String.IsNullOrWhiteSpace(tblHeaderName) Then
                Throw New Exception(String.Format("No se puede obtener el comprobante, No existe el book {0}... con la clave {1}.", BookName, BookId))
            End If
            Return CType(SqlHelper.ExecuteScalar(String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and UUID='{1}'", tblHeaderName, UUID.Replace("'", "''")), ConnectionString), String)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXmlAcuseCancelado(UUID As String) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
            Dim Qry As String = "declare @Query as nvarchar(max) " & vbCrLf & _
                         String.Format("set @Query = 'declare @ACUSE as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf) & _
                         String.Format("select @Query = @Query + 'if @ACUSE is NULL select top 1 @ACUSE=AcuseCancelado from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", UUID.Replace("'", "''''"), vbCrLf) & _
                         String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf) & _
                         String.Format("set @Query = @Query + 'select isnull(@ACUSE,'''') as [AcuseCancelado]' {0}", vbCrLf) & _
                         "exec (@Query)"
            Return CType(SqlHelper.ExecuteScalar(Qry, ConnectionString), String)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists cancelled payment-series documents for one client RFC that are linked to received
    ''' payments. It returns Nothing when the eFact_SPAG09 book cannot be resolved or no row
    ''' qualifies. All the work runs in one T-SQL batch with nested cursors and dynamic SQL over
    ''' tables named dbENC followed by a book key.
    ''' </summary>
    Public Function GetAyudaPagosCancelados(RFCCliente As String) As DataTable
        Try
            Dim _dbMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tableNamePago As String = _dbMaestra.GetHeaderTableName("eFact_SPAG09")
            Dim tablenamefolios As String = _dbMaestra.GetHeaderTableName("efact_Folios")
            ' BookName2 of CLS_RecepcionPagosDAO names the received-payments book, whose rows link
            ' each payment to a comprobante through ComprobanteId and ComprobanteBookId.
            Dim tableNameRecepcion As String = _dbMaestra.GetHeaderTableName(DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName2)
            If Not String.IsNullOrEmpty(tableNamePago) Then
                Dim sb As New StringBuilder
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
                ' #PAGO1 and #TEMP1 are created in the outer batch so that the statements later
                ' run through SP_EXECUTESQL can read and insert into them. Temp tables created by
                ' the caller are visible to nested dynamic SQL.
                sb.AppendLine("CREATE TABLE #TEMP1 (NUM_DOC INT, COMPROBANTEID INT,COMPROBANTEBOOKID INT)")

                ' Only payment rows that name both a comprobante and its book are copied, so the
                ' later joins always have a book key to build a table name from.
                sb.AppendLine(String.Format("Insert INTO  #TEMP1 Select NUM_DOC,COMPROBANTEID,COMPROBANTEBOOKID FROM {0} WHERE  COMPROBANTEID Is Not NULL And COMPROBANTEBOOKID Is Not NULL", tableNameRecepcion))
                ' The PAGOS operation type is found in two steps. First the eFact_OperType book
                ' key is read from DBCONF_BLOQ. Then a dynamic query over dbENC plus that key
                ' returns the matching operationType from the folios table through an output
                ' parameter.
                sb.AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
                sb.AppendLine(String.Format("Set @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", tablenamefolios))
                sb.AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")
                sb.AppendLine("Set @BookIdPago=0" & vbTab)
                sb.AppendLine("Set @QUERY=''")
                sb.AppendLine("Declare #SeriesPagos CURSOR LOCAL  ")
                ' The outer cursor walks every active folio series of the PAGOS operation type.
                ' Its BookId is the key of the table that holds that series' documents.
                sb.AppendLine(String.Format("For SELECT  F.BookId FROM  {0} F   where F.active= 1 And F.num_doc > 0 And F.operationType =@OPERTYPE", tablenamefolios))
                sb.AppendLine("OPEN #SeriesPagos  ")
                sb.AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
                sb.AppendLine("While @@FETCH_STATUS=0  ")
                sb.AppendLine("BEGIN  ")
                ' For every series the inner cursor revisits all #TEMP1 rows, so the work grows
                ' with the number of series times the number of received payments.
                sb.AppendLine("   Declare #PagosV CURSOR LOCAL  ")
                sb.AppendLine("   For SELECT  * FROM #TEMP1 ")
                sb.AppendLine("   OPEN #PagosV  ")
                sb.AppendLine("   FETCH #PagosV INTO @NUM_DOC,@COMP_ID,@COMP_BOOKID")
                sb.AppendLine("   While @@FETCH_STATUS=0  ")
                sb.AppendLine("   BEGIN  ")
                ' Each iteration inserts the rows for one received payment. The payment joins its
                ' comprobante in dbENC plus COMP_BOOKID, and the comprobante joins the series
                ' table dbENC plus BookIdPago on folio series and number.
                sb.AppendLine("       Set @QUERY =  N'INSERT INTO #PAGO1 SELECT SP.UUID,PP.FECHAPAGO, SP.FOLIOSERIE, SP.FOLIONUMBER ,PP.Monto")
                sb.AppendLine("       FROM  #TEMP1 T")
                sb.AppendLine(String.Format("       Left OUTER JOIN {0} PP On T.NUM_DOC=PP.NUM_DOC", tableNameRecepcion))
                sb.AppendLine("       Left OUTER JOIN DBENC'+CAST(@COMP_BOOKID AS NVARCHAR(10))+' C ON PP.COMPROBANTEID=C.NUM_DOC AND PP.COMPROBANTEBOOKID=C.CVE_BLOQ")
                sb.AppendLine("       Left OUTER JOIN DBENC'+CAST(@BookIdPago AS NVARCHAR(10))+' SP ON C.FOLIOSERIES=SP.FOLIOSERIE AND C.FOLIONUMBER=SP.FOLIONUMBER")
                ' Rows are kept only when the comprobante belongs to the current series book, the
                ' series document is cancelled, and its RFC matches the client. The RFC's quotes
                ' are quadrupled because it sits inside the literal assigned to @QUERY.
                sb.AppendLine(String.Format("       WHERE PP.NUM_DOC = '+CAST(@NUM_DOC AS NVARCHAR(10))+' AND C.OperationBookId='+CAST(@BookIdPago AS NVARCHAR(10))+' and SP.IsCancelled=1 AND SP.RFC=''{0}''", If(RFCCliente, "").Replace("'", "''''")))
                ' Grouping on every selected column collapses repeated join results into one row
                ' per UUID, payment date, folio and amount.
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
                ' The result is selected before the temp tables are dropped, so the DataTable
                ' receives it.
                sb.AppendLine("Select * FROM #PAGO1")
                sb.AppendLine("DROP TABLE #TEMP1")
                sb.AppendLine("DROP TABLE #PAGO1")
                Dim dtAyudaPago As DataTable = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString)
                ' An empty result is reported as Nothing, the same as an unresolved payment book.
                If dtAyudaPago IsNot Nothing AndAlso dtAyudaPago.Rows.Count > 0 Then
                    Return dtAyudaPago
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetComprobantesTable3(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Dim header_table_name As String
        Dim estadoPagado_table_name As String
        Dim db As CLS_MAESTRA
        Dim dt As DataTable
        Dim ht As Hashtable

        Try
            db = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            header_table_name = db.GetHeaderTableName(Book_Name)
            estadoPagado_table_name = db.GetHeaderTableName("Estatus Pagado")
            ht = New Hashtable
            ht.Add("@ANIO", Anio)
            ht.Add("@MES", Mes)
            dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_VALIDANET_FACTURASRECIBIDAS", ht, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Runs the same stored procedure filtered by user and an optional date range instead of year
    ''' and month.
    ''' </summary>
    Public Function GetComprobantesTable3(Book_Name As String, fini As String, ffin As String, usr As String) As DataTable
        Dim dt As DataTable
        Dim ht As Hashtable
        Dim db As CLS_MAESTRA
        Try
            Dim fi As Date
            Dim ff As Date
            ' CType parses the dates using the current culture and throws on text it cannot parse.
            ' They are then sent as yyyy-MM-dd, and an empty input is sent as an empty string
            ' rather than a default date.
            If Not String.IsNullOrEmpty(fini) Then fi = CType(fini, Date)
            If Not String.IsNullOrEmpty(ffin) Then ff = CType(ffin, Date)
            db = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            db.GetHeaderTableName(Book_Name)
            db.GetHeaderTableName("Estatus Pagado")
            ht = New Hashtable
            ht.Add("@USUARIO", usr)
            ht.Add("@FHAINI", If(String.IsNullOrEmpty(fini), "", fi.ToString("yyyy-MM-dd")))
            ht.Add("@FHAFIN", If(String.IsNullOrEmpty(ffin), "", ff.ToString("yyyy-MM-dd")))
            dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_VALIDANET_FACTURASRECIBIDAS", ht, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Returns, without running it, the listing query for received CFDIs. It joins the
    ''' eFact_SRecibidas09 book by UUID for payment form and method, and the paid-status book for
    ''' its Nombre. The text ends with a {0} after the num_doc filter, so callers must format it
    ''' with a condition starting with "and" or with an empty string.
    ''' </summary>
    Public Function QueryNormal() As String
        Dim _db = New CLS_MAESTRA()

        Dim tblname = _db.GetHeaderTableName("eFact_ReceivedCFD")
        Dim ls_EstatusPagado = _db.GetHeaderTableName("Estatus Pagado")
        Dim el_TableName = _db.GetHeaderTableName("eFact_SRecibidas09")

        Dim sqlBuilder = New StringBuilder()
        ' parte1 and parte2 complete the TypeDescription expression. RIGHT takes the text after
        ' the 19-character TipoDeComprobante=" marker, and SUBSTRING from position 0 keeps what
        ' comes before the next quote. Example: for 'a TipoDeComprobante="I"/>' (25 chars) the
        ' marker starts at 3, RIGHT keeps 25-3-18=4 chars 'I"/>', the quote is at 2, and
        ' SUBSTRING(...,0,2) yields 'I'.
        Dim parte1 = "%', CR.CFDXML) - 18),0,PATINDEX('%"
        Dim parte2 = "PATINDEX('%TipoDeComprobante=" + Chr(34) + "%', CR.CFDXML) - 18))) AS TypeDescription"
        sqlBuilder.AppendLine( _
            String.Format("select CR.NUM_DOC,CR.Email, (cast(0 as bit)) as Complementos,CR.NUM_DOC as ID, CR.FHA_ALTA , " & _
            "CR.USUARIO,SUBSTRING(RIGHT(CR.CFDXML, LEN(CR.CFDXML) - PATINDEX('%TipoDeComprobante=" + Chr(34) + "{0}" + Chr(34) + "%'," & _
             "RIGHT(CR.CFDXML, LEN(CR.CFDXML) - {1},", parte1, parte2))

        sqlBuilder.AppendLine("CR.FolioSeries, CR.FolioNumber, CR.UUID, CR.InvoiceDate, CR.FechaTimbrado,")
        sqlBuilder.AppendLine("CR.EmisorClave, CR.EmisorRFC, CR.EmisorName,CR.SubTotal,")
        sqlBuilder.AppendLine("CR.Descuento, CR.IVA, CR.IvaRetenido, CR.IsrRetenido, CR.Total, CR.isSent, CR.isCancelled,")
        sqlBuilder.AppendLine("CR.IsCancelledSAT, CR.NoControl, CR.CVE_BLOQ As BookId, CR.Moneda, CR.Paridad,")
        ' ValInterna is true when the stored value is null or '0' and false otherwise, so the
        ' column reads opposite to the stored value.
        sqlBuilder.AppendLine("CR.DocSap, MonSap, ImporteSap,CASE WHEN (ISNULL(ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,")
        ' IMAGE is 0 for paid documents, 1 for scheduled unpaid ones, and null for the rest
        ' because the inner CASE has no ELSE.
        sqlBuilder.AppendLine("CR.Departamento, CR.IsInZalrevik,CAST( CASE WHEN CR.IsPaid=1 THEN '0' ELSE CASE WHEN CR.IsProgramado=1 THEN '1' END END as bit) AS IMAGE , CR.IsProgramado, CR.IsPaid, CR.PaidOn, CR.IsCancelledInZalrevik ,")
        ' Foreign-currency amounts divide by Paridad only when it is above 1 and are 0 otherwise.
        ' Example: SubTotal 2000 with Paridad 20 gives 100.
        sqlBuilder.AppendLine("EP.Nombre, CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],")
        sqlBuilder.AppendLine("Case when CR.paridad>1 then (CR.IVA/CR.Paridad) else 0 end as [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) else 0 end as [Total_MonExt], ")
        ' UltimoUsuario falls back to USUARIO when ULTIMOUSR is null or empty.
        sqlBuilder.AppendLine("Case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia,")
        ' HASATTACHMENT is a constant 0 here, keeping the column present without looking up
        ' attachments.
        sqlBuilder.AppendLine("CR.EstatusSat, CR.FechaActualizacionSat, CR.ListaNegra, PR.FormaDePago, PR.MetodoDePago,CR.Observaciones,CR.FhaInicialXML,CR.EstatusIniSat ,CR.Mensaje,CR.Version,CAST(0 AS BIT) AS HASATTACHMENT")
        sqlBuilder.AppendLine(String.Format("From {0} CR ", tblname))
        sqlBuilder.AppendLine(String.Format("Left outer join {0} PR on CR.UUID= PR.UUID", el_TableName))
        sqlBuilder.AppendLine(String.Format("Left outer join {0} EP on CR.EstadoPagado= EP.NUM_DOC ", ls_EstatusPagado))
        sqlBuilder.AppendLine("where(CR.num_doc > 0) {0}")

        Return sqlBuilder.ToString()
    End Function

#End Region '/Access to eBook Rules

End Class
