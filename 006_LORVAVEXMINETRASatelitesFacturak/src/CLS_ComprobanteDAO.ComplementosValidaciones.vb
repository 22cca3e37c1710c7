' Builds and runs SQL against header tables of the electronic-invoice books, whose physical names
' are resolved through CLS_MAESTRA or the dbconf_bloq/dbmaestra catalog, to list received CFDI,
' link payment complements and check whether folios, UUIDs and purchase orders already exist.
' QueryDitalizador only returns SQL text containing a {0} placeholder, while the other methods run
' their queries. GetPagoFacturasPUE and RemoverSeriePago work on DataTables in memory that carry
' the UUID, PUUID and Complementos columns, and they change the tables passed to them. Text values
' are placed in the SQL with single quotes doubled; table names are placed as they are.
Imports System.Data.SqlClient
Imports System.Text
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ZalrevikWS
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.FoliosBusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraEditors

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


#Region "Complementos"


    ''' <summary>
    ''' Returns a batch of three statements as text without running it. It counts attachments into
    ''' #con1, builds the enriched receipt rows into #con2, then left-joins the two so every receipt
    ''' row is kept and gains NoControl and HasAttachment.
    ''' </summary>
    Public Function QueryDitalizador() As String

        Dim DBMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' Physical table names are looked up by logical name, so the SQL follows whichever table
        ' each name maps to.
        Dim ReceivedCFDCFDTableName As String = DBMaestra.GetHeaderTableName("eFact_ReceivedCFD")
        Dim pagoTableName As String = DBMaestra.GetHeaderTableName("Estatus Pagado")
        Dim sRecibidas09TableName As String = DBMaestra.GetHeaderTableName("eFact_SRecibidas09")
        Dim DigitalDocumentosTableName As String = DBMaestra.GetHeaderTableName("Digital_Documentos")

        Dim _sql As New StringBuilder
        Dim _sqlTypeDesc01 As String = "%', CR.CFDXML) - 18),0,PATINDEX('%"
        Dim _sqlTypeDesc02 As String = "PATINDEX('%TipoDeComprobante=" & Chr(34) & "%', CR.CFDXML) - 18))) AS TypeDescription"

        ' Groups attachments by owner key and by the numeric form of NoControl, with NULL treated
        ' as '0'. This makes the numeric comparison in the final join possible.
        _sql.AppendLine("Select  b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
        _sql.AppendLine("into #con1")
        _sql.AppendLine(String.Format("From {0} b", DigitalDocumentosTableName))
        _sql.AppendLine("Where (b.num_doc > 0)")
        _sql.AppendLine("Group By b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")

        _sql.AppendLine(String.Format("select CR.NUM_DOC, CR.FHA_ALTA, CR.USUARIO,SUBSTRING(RIGHT(CR.CFDXML, LEN(CR.CFDXML) - PATINDEX('%TipoDeComprobante=" & Chr(34) & "{0}" & Chr(34) & "%',RIGHT(CR.CFDXML, LEN(CR.CFDXML) - {1}", _sqlTypeDesc01, _sqlTypeDesc02))
        ' FolioNumberAux holds the numeric value of FolioNumber. When FolioNumber is NULL or '0',
        ' it falls back to the numeric value taken from UUID, and this value is what gets matched
        ' against #con1.NoControl.
        _sql.AppendLine(",(case when isnull(CR.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(CR.FolioNumber) else dbo.fGetNumericValueString(CR.UUID) end) as FolioNumberAux")
        ' Complementos always starts as false here; RemoverSeriePago sets it to True for invoices
        ' that have a payment complement.
        _sql.AppendLine(",cast(0 as bit) as Complementos")
        _sql.AppendLine(",CR.Email,CR.FolioSeries,CR.FolioNumber, CR.UUID,CR.InvoiceDate, CR.FechaTimbrado")
        _sql.AppendLine(",CR.EmisorClave, CR.EmisorRFC, CR.EmisorName, CR.SubTotal,")
        _sql.AppendLine("CR.Descuento, CR.IVA, CR.IvaRetenido, CR.IsrRetenido, CR.Total, CR.isSent, CR.isCancelled, CR.IsCancelledSAT, CR.CVE_BLOQ As BookId, CR.Moneda,")
        ' ValInterna is inverted: it becomes 1 when the stored value is NULL or '0', and 0 for any
        ' other value.
        _sql.AppendLine("CR.DocSap, CR.MonSap, CR.ImporteSap,CASE WHEN (ISNULL(CR.ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,")
        _sql.AppendLine("CR.Paridad,")
        ' IMAGE is 0 when the row is paid and 1 when it is scheduled but not paid. In every other
        ' case the inner CASE gives NULL, so the column is NULL.
        _sql.AppendLine("CR.Departamento, CR.IsInZalrevik,CAST( CASE WHEN CR.IsPaid=1 THEN '0' ELSE CASE WHEN CR.IsProgramado=1 THEN '1' END END as bit) AS IMAGE, CR.IsProgramado, CR.IsPaid, CR.PaidOn, CR.IsCancelledInZalrevik,")
        ' Amounts in foreign currency are calculated only when Paridad is above 1. For example,
        ' SubTotal 2000 with Paridad 20 gives 100, while Paridad 1 or less gives 0.
        _sql.AppendLine("EP.Nombre, CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],")
        _sql.AppendLine("Case when CR.paridad>1 then (CR.IVA/CR.Paridad) Else 0 End As [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) Else 0 End As [Total_MonExt],")
        ' Falls back to the creating user when ULTIMOUSR is NULL or empty.
        _sql.AppendLine("Case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia,")
        _sql.AppendLine("CR.EstatusSat, CR.FechaActualizacionSat, CR.ListaNegra, isnull(PR.FormaDePago,'') as FormaDePago,isnull(PR.MetodoDePago,'') as MetodoDePago,CR.Observaciones,CR.FhaInicialXML,CR.EstatusIniSat,CR.Mensaje,CR.Version")
        _sql.AppendLine("into #con2")
        _sql.AppendLine(String.Format("From {0} CR ", ReceivedCFDCFDTableName))
        _sql.AppendLine(String.Format("Left outer join {0} PR on CR.UUID= PR.UUID", sRecibidas09TableName))
        _sql.AppendLine(String.Format("Left outer join {0} EP on CR.EstadoPagado= EP.NUM_DOC ", pagoTableName))
        ' {0} stays in the returned text as a placeholder so that String.Format can add more
        ' conditions. It needs no escaping because the batch contains no other braces; if the text
        ' is used without formatting, the literal {0} remains.
        _sql.AppendLine("where(CR.num_doc > 0) {0}")
        _sql.AppendLine("select a.Email,Complementos,a.NUM_DOC, a.FHA_ALTA , a.USUARIO,a.TypeDescription, a.FolioSeries ,a.FolioNumber, a.UUID,a.InvoiceDate , a.FechaTimbrado,")
        _sql.AppendLine("a.EmisorClave , a.EmisorRFC , a.EmisorName , a.SubTotal, a.Descuento,a.IVA,a.IvaRetenido,a.IsrRetenido,a.Total,a.isSent,a.isCancelled ,")
        _sql.AppendLine("a.IsCancelledSAT , a.BookId, a.Moneda,")
        _sql.AppendLine("a.DocSap, a.MonSap, a.ImporteSap, a.ValInterna,")
        _sql.AppendLine("a.Paridad, a.Departamento, a.IsInZalrevik ,a.IMAGE , a.IsProgramado, a.IsPaid, a.PaidOn, a.IsCancelledInZalrevik,")
        _sql.AppendLine("a.Nombre, a.Sucursal, a.SubTotal_MonExt, a.IVA_MonExt, a.Total_MonExt, a.UltimoUsuario, a.Referencia,")
        _sql.AppendLine("a.EstatusSat, a.FechaActualizacionSat,a.LISTANEGRA, FormaDePago, a.MetodoDePago, a.Observaciones, a.FhaInicialXML, a.EstatusIniSat, a.Mensaje, a.Version")
        _sql.AppendLine(", bb.NoControl")
        ' When no #con1 row matches, the count is NULL and HasAttachment is 0, the same as a count
        ' of zero.
        _sql.AppendLine(", (case when bb.ArchivosAdjuntos=0 Or bb.ArchivosAdjuntos Is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")

        _sql.AppendLine("from #con2 a")
        _sql.AppendLine("Left Join #con1 bb On (a.EmisorRFC=bb.ClavePropietario And convert(numeric(18, 0),a.FolioNumberAux)=bb.NoControl) ")

        ' Dropping the temp tables matters because SELECT INTO fails if a table with that name
        ' still exists in the same session, so running the batch again would break without it.
        _sql.AppendLine("drop table #con1 ")
        _sql.AppendLine("drop table #con2")

        Return _sql.ToString
    End Function


    ''' <summary>
    ''' Adds PUE invoices, which are paid in a single payment, from dt to dt2 as pseudo-payment
    ''' rows, so they are treated like invoices that have a payment complement. dt2 is changed in
    ''' place and the same object is returned.
    ''' </summary>
    Public Function GetPagoFacturasPUE(MetodoBusqueda As Integer, dt As DataTable, dt2 As DataTable, Buq_AnioxMes() As String, Buq_User_Fechas() As String) As DataTable
        Try

            ' The payment schema is created only when dt2 has no columns, so a table that already
            ' has a schema is used as it is.
            If dt2.Columns.Count = 0 Then
                dt2.Columns.Add("UUID", Type.GetType("System.String"))
                dt2.Columns.Add("PUUID", Type.GetType("System.String"))
                dt2.Columns.Add("PFECHA", Type.GetType("System.String"))
                dt2.Columns.Add("PIMPORTE", Type.GetType("System.Decimal"))
                dt2.Columns.Add("FOLIOSERIES", Type.GetType("System.String"))
                dt2.Columns.Add("FOLIONUMBER", Type.GetType("System.String"))
                dt2.Columns.Add("ISCANCELLED", Type.GetType("System.Boolean"))
                dt2.Columns.Add("PBOOKID", Type.GetType("System.String"))
                dt2.Columns.Add("PID", Type.GetType("System.String"))
            End If

            Dim filtro As String = String.Empty
            If MetodoBusqueda = 1 Then
                ' Mode 1 takes a half-open date range: the first element is inclusive and the
                ' second is exclusive.
                filtro = String.Format("Version = '3.3' and MetodoDePago = 'PUE' and (InvoiceDate>='{0}' and InvoiceDate<'{1}')", Buq_User_Fechas(0).ToString, Buq_User_Fechas(1).ToString)
            End If

            If MetodoBusqueda = 0 Then
                ' Mode 0 filters by year and month taken from Buq_AnioxMes, elements 0 and 1.
                filtro = String.Format("Version = '3.3' and MetodoDePago = 'PUE' and (year(InvoiceDate)={0} and month(InvoiceDate)={1})", Buq_AnioxMes(0).ToString, Buq_AnioxMes(1).ToString)
            End If

            Dim dt3 As DataTable = GetDBTable("eFact_SRecibidas09", "UUID", filtro)

            For Each drCFDI3 As DataRow In dt3.Rows
                ' A UUID that is already in dt2 is skipped, so calling this more than once adds no
                ' duplicates.
                Dim drCFDI = dt2.Select(String.Format("UUID = '{0}'", drCFDI3("UUID")))

                'Si no existe agg
                If drCFDI Is Nothing OrElse drCFDI.Length <= 0 Then
                    ' A PUE UUID with no matching invoice row in dt is ignored. Only the first
                    ' matching invoice supplies the date and total; PUUID, FOLIOSERIES,
                    ' FOLIONUMBER, PBOOKID and PID stay empty.
                    Dim dRowsFactura = dt.Select(String.Format("UUID = '{0}'", drCFDI3("UUID")))
                    If dRowsFactura IsNot Nothing AndAlso dRowsFactura.Length > 0 Then
                        Dim drNewPago As DataRow = dt2.NewRow
                        drNewPago("UUID") = dRowsFactura(0)("UUID")
                        drNewPago("PFECHA") = dRowsFactura(0)("InvoiceDate")
                        drNewPago("PIMPORTE") = dRowsFactura(0)("Total")
                        drNewPago("ISCANCELLED") = False
                        dt2.Rows.Add(drNewPago)
                    End If
                End If
            Next

            Return dt2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes over dt. The first pass deletes invoice rows whose UUID appears as a
    ''' payment document (PUUID) in dtPagos. The second pass sets Complementos to True on every
    ''' invoice that a payment row refers to by UUID.
    ''' </summary>
    Public Function RemoverSeriePago(dt As DataTable, dtPagos As DataTable) As DataTable
        Try
            Dim nrows As Integer
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim drHeader As DataRow = dt.Rows(i)
                For Each drDetalle As DataRow In dtPagos.Rows
                    If drHeader("UUID").ToString = drDetalle("PUUID").ToString Then
                        ' Delete marks the row as deleted. The inner loop stops at the first
                        ' matching payment.
                        drHeader.Delete()
                        Exit For
                    End If
                Next
                ' nrows counts the passes, and the outer loop ends once the count reaches the
                ' current dt.Rows.Count.
                nrows += 1
                If nrows >= dt.Rows.Count Then
                    Exit For
                End If
            Next
            For Each drDetalle As DataRow In dtPagos.Rows
                ' By default, DataTable.Select returns only current rows, so rows deleted in the
                ' first pass are not marked here.
                Dim rowsRH() As DataRow = dt.Select(String.Format("UUID='{0}'", drDetalle("UUID")))
                If rowsRH.Length > 0 Then
                    For Each drxx As DataRow In rowsRH
                        drxx("Complementos") = True
                    Next
                End If
            Next
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region


    ''' <summary>
    ''' Reads one receipt by UUID from the header table of the given book and maps its first row
    ''' through GetComprobante. It returns Nothing when no row matches.
    ''' </summary>
    Public Function GetComprobante2(ByVal UUID As String, ByVal BooId As Integer) As Facturak.CLS_ComprobanteInfo

        Dim _Comprobante As CLS_ComprobanteInfo = Nothing

        Try

            ' An empty UUID or a BooId of zero or less is rejected before any database access.
            If Not String.IsNullOrEmpty(UUID) AndAlso BooId > 0 Then

                Dim DBMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                DBMaestra.ConnectionString = Me.ConnectionString
                Dim TableHeadersName As String = DBMaestra.GetHeaderTableName(BooId)

                If Not String.IsNullOrEmpty(TableHeadersName) Then
                    Dim Query As New StringBuilder
                    ' The quotes in UUID are doubled so that the value stays inside its SQL string
                    ' literal. Rows with num_doc of zero or less are never returned.
                    Query.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), TableHeadersName, "UUID", UUID.Replace("'", "''")))
                    Dim dt As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query.ToString(), Me.ConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        _Comprobante = GetComprobante(dt.Rows(0))
                    End If
                Else

                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}.", BooId))

                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If


        Catch ex As Exception
            ' Any failure, including the validation errors thrown above, is written to the console
            ' and thrown again as a plain Exception whose message is prefixed with the method
            ' name.
            Dim ex_msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante2: {0}", ex.Message)
            Console.WriteLine(ex_msg)
            Throw New Exception(ex_msg)
        End Try

        Return _Comprobante
    End Function

    'Funcion que se emplea para busqueda con base en la tabla
    Public Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As Date) As Facturak.CLS_ComprobanteInfo
        Dim _Comprobante As CLS_ComprobanteInfo = Nothing

        Try

            ' Num_Doc is a string compared with a number through late-bound conversion. Text that
            ' is not numeric throws, and the Catch block wraps that error.
            If Num_Doc > 0 Then
                Dim FechaYYYY As String = Format(FechaAlta.Year, "0#")
                ' The month is padded to two digits: 3 becomes "03", while 11 stays "11". The year
                ' format keeps all four digits.
                Dim FechaMM As String = IIf(FechaAlta.Month < 10, String.Format("0{0}", FechaAlta.Month), FechaAlta.Month.ToString)
                ' The book name is m_BookNamePrefix followed by the year and the two-digit month.
                Dim book_name As Object = String.Format("{0}{1}{2}", m_BookNamePrefix, FechaYYYY, FechaMM)
                Dim DBMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = DBMaestra.GetHeaderTableName(book_name)
                Dim Query As New StringBuilder

                Query.AppendLine(String.Format("select * from {0} where num_doc = '{1}' and num_doc > 0", TableName, Num_Doc.Replace("'", "''")))

                If Not String.IsNullOrEmpty(Query.ToString.Trim) Then
                    Dim dt As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query.ToString(), Me.ConnectionString, 90)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        _Comprobante = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If

        Catch ex As Exception
            Dim ex_msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(ex_msg)
            Throw New Exception(ex_msg)
        End Try
        Return _Comprobante
    End Function


#Region "Validaciones del cfdi"

    ''' <summary>
    ''' Returns True when FolioNumber already exists in the active monthly eFact_Cfds book for the
    ''' month of Fecha. It returns False when the folio is absent and also when no active book
    ''' exists for that month.
    ''' </summary>
    Public Function FolioRepetidoBMensual(FolioNumber As String, Fecha As DateTime) As Boolean
        Dim FolioRepetido As Boolean = False
        Try
            Using sql As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim str As New StringBuilder
                ' Joins the book catalog with the master table to get the header table name. It is
                ' sorted by cve_bloq in descending order, so row 0 is the newest active book for
                ' that month.
                str.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, CStr(Fecha.Month).PadLeft(2, "0"c))

                Dim dtBooks As DataTable = sql.ExecuteDatable(str.ToString)
                If dtBooks.Rows.Count > 0 Then
                    str.Clear()
                    ' A null FolioNumber is searched for as an empty string.
                    str.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dtBooks.Rows(0)("tab_enc"), "FolioNumber", If(FolioNumber, "").Replace("'", "''"))
                    dtBooks.Clear()
                    dtBooks = sql.ExecuteDatable(str.ToString)
                    If dtBooks.Rows.Count > 0 Then
                        FolioRepetido = True
                        Return FolioRepetido
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return FolioRepetido
    End Function

    ''' <summary>
    ''' Uses the same monthly book lookup as FolioRepetidoBMensual. It returns True only when the
    ''' book exists and has no row with this UUID, so a month without an active book gives False.
    ''' </summary>
    Public Function UniqueUUIDBMes(UUID As String, Fecha As DateTime) As Boolean
        Dim Unique As Boolean = False
        Try
            Using sql As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim str As New StringBuilder
                str.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, CStr(Fecha.Month).PadLeft(2, "0"c))

                Dim dtBooks As DataTable = sql.ExecuteDatable(str.ToString)
                If dtBooks.Rows.Count > 0 Then
                    str.Clear()
                    str.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dtBooks.Rows(0)("tab_enc"), "UUID", If(UUID, "").Replace("'", "''"))
                    dtBooks.Clear()
                    dtBooks = sql.ExecuteDatable(str.ToString)
                    If dtBooks.Rows.Count = 0 Then
                        Unique = True
                        Return Unique
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Unique
    End Function

    ''' <summary>
    ''' Returns the catalog rows, including tab_enc and tab_det, for the active book named efact_S
    ''' plus the series plus 09, newest first. It returns Nothing instead of an empty table when no
    ''' row matches.
    ''' </summary>
    Public Function ValidFolioSerie(FolioSerie As String) As DataTable
        Dim dtFolios As DataTable = Nothing
        Try
            Using sql As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim str As New StringBuilder
                str.AppendFormat("select b.des_bloq, m.tab_enc,m.tab_det from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'efact_S{0}09' and b.estatus = 'A' order by b.cve_bloq desc", If(FolioSerie, "").Replace("'", "''"))

                Dim dtBooks As DataTable = sql.ExecuteDatable(str.ToString)
                If dtBooks.Rows.Count > 0 Then
                    dtFolios = dtBooks
                    Return dtFolios
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return dtFolios
    End Function

    ''' <summary>
    ''' TabEnc is placed into the SQL as a table name without any change, for example the tab_enc
    ''' value returned by ValidFolioSerie. The result is a boxed Boolean: True when no row with
    ''' num_doc above 0 has this UUID, and False otherwise.
    ''' </summary>
    Public Function UniqueUUIDSerie(UUID As String, TabEnc As String) As Object
        Dim Unique As Object = False
        Try
            Using sql As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim str As New StringBuilder
                str.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", TabEnc, "UUID", If(UUID, "").Replace("'", "''"))
                Dim dtBooks As DataTable = sql.ExecuteDatable(str.ToString)
                If dtBooks.Rows.Count = 0 Then
                    Unique = True
                    Return Unique
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Unique
    End Function


#End Region


    ''' <summary>
    ''' Returns 1 when any row in the header table of the book has this purchase order number. It
    ''' returns 0 when none does and also on any exception, so an error cannot be told apart from a
    ''' missing order.
    ''' </summary>
    Public Function ValidarOC(OrdenCompra As String, Book_Name As String) As Integer
        Try
            Dim _query As New StringBuilder
            Dim DBMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableHeadersName As String = DBMaestra.GetHeaderTableName(Book_Name)
            _query.AppendFormat("Select * from {0} where NoDeOrden='{1}'", TableHeadersName, If(OrdenCompra, "").Replace("'", "''"))
            Dim _dt As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(_query.ToString(), Me.ConnectionString)
            If _dt.Rows.Count > 0 Then
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try

    End Function


End Class
