' Builds and runs SQL against the received-invoice (CFDI) books, finding a book's physical header
' table through CLS_MAESTRA or the dbconf_bloq/dbmaestra catalog and then querying it for one
' document, a repeated folio or UUID, or an order number. QueryDitalizador only returns a SQL
' batch that the caller must format and run, listing received documents with their digitalizer
' attachments. GetPagoFacturasPUE and RemoverSeriePago work on DataTables in memory: the first
' adds PUE invoices to a payments table, and the second uses that table to remove payment rows and
' flag paid invoices. Caller strings are quote-escaped before they are spliced into SQL, and
' numeric inputs are converted or checked first.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Text
Imports Cryptography
Imports CrystalDecisions.CrystalReports.Engine
Imports ImportCore.v1.Layouts.eBook.DaoEnvironment
Imports LORVAVEX.MINETRA.Core.CFDI
Imports LORVAVEX.MINETRA.Core.Mail
Imports LORVAVEX.MINETRA.CoreFoundation.Tools
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation


#End Region

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Constantes"

#End Region

#Region "Metodos de negocio"

    ''' <summary>
    ''' Returns SQL text without running it. The batch must run in one session because #con1 and
    ''' #con2 are temporary tables that the final select joins and then drops.
    ''' </summary>
    Public Function QueryDitalizador() As String
        Dim ma As New CLS_MAESTRA()
        ' Physical table names are looked up by book name and spliced in as identifiers through
        ' String.Format.
        Dim TABLA_RECIBIDAS09 As String = ma.GetHeaderTableName("eFact_ReceivedCFD")
        Dim TABLA_ESTADOPAGADO09 As String = ma.GetHeaderTableName("Estatus Pagado")
        Dim TABLA_SR09 As String = ma.GetHeaderTableName("eFact_SRecibidas09")
        Dim TABLA_DIGITALIZADOR As String = ma.GetHeaderTableName("Digital_Documentos")

        Dim mSQL As New StringBuilder
        Dim StrDisuadir1 As String = "%', CR.CFDXML) - 18),0,PATINDEX('%"
        Dim StrxFolio1 As String = "PATINDEX('%TipoDeComprobante=""%', CR.CFDXML) - 18))) AS TypeDescription"

        ' #con1 holds one row per owner key and numeric control number, with the count of
        ' digitalizer rows. The NoControl value is normalised with fGetNumericValueString so that
        ' it matches FolioNumberAux in the final join.
        mSQL.AppendLine("Select  b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
        mSQL.AppendLine("into #con1")
        mSQL.AppendLine(String.Format("From {0} b", TABLA_DIGITALIZADOR))
        mSQL.AppendLine("Where (b.num_doc > 0)")
        mSQL.AppendLine("Group By b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")
        ' Extracts the TipoDeComprobante attribute value from the XML. For example, if the text
        ' after the opening quote is 'I" Total=...', the closing quote is at position 2, and
        ' SUBSTRING(text, 0, 2) returns the single character before it.
        mSQL.AppendLine(String.Format("select CR.NUM_DOC, CR.FHA_ALTA, CR.USUARIO,SUBSTRING(RIGHT(CR.CFDXML, LEN(CR.CFDXML) - PATINDEX('%TipoDeComprobante=""{0}""%',RIGHT(CR.CFDXML, LEN(CR.CFDXML) - {1}", StrDisuadir1, StrxFolio1))
        ' Uses the numeric part of FolioNumber as the join key for attachments. When FolioNumber
        ' is null or '0', the numeric part of the UUID is used instead.
        mSQL.AppendLine(",(case when isnull(CR.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(CR.FolioNumber) else dbo.fGetNumericValueString(CR.UUID) end) as FolioNumberAux")
        ' Complementos always starts as false here. RemoverSeriePago later sets it on invoices
        ' that have a payment row.
        mSQL.AppendLine(",cast(0 as bit) as Complementos")
        mSQL.AppendLine(",CR.Email,CR.FolioSeries,CR.FolioNumber, CR.UUID,CR.InvoiceDate, CR.FechaTimbrado")
        mSQL.AppendLine(",CR.EmisorClave, CR.EmisorRFC, CR.EmisorName, CR.SubTotal,")
        mSQL.AppendLine("CR.Descuento, CR.IVA, CR.IvaRetenido, CR.IsrRetenido, CR.Total, CR.isSent, CR.isCancelled, CR.IsCancelledSAT, CR.CVE_BLOQ As BookId, CR.Moneda,")
        ' ValInterna is inverted: a null or '0' value yields 1, and any other value yields 0.
        mSQL.AppendLine("CR.DocSap, CR.MonSap, CR.ImporteSap,CASE WHEN (ISNULL(CR.ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,")
        mSQL.AppendLine("CR.Paridad,")
        ' IMAGE is 0 when IsPaid=1, and 1 when the document is unpaid but IsProgramado=1.
        ' Otherwise it is NULL.
        mSQL.AppendLine("CR.Departamento, CR.IsInZalrevik,CAST( CASE WHEN CR.IsPaid=1 THEN '0' ELSE CASE WHEN CR.IsProgramado=1 THEN '1' END END as bit) AS IMAGE, CR.IsProgramado, CR.IsPaid, CR.PaidOn, CR.IsCancelledInZalrevik,")
        ' The foreign-currency columns divide by Paridad only when Paridad is greater than 1. For
        ' example, a Total of 2000 with Paridad 20 gives 100. A Paridad of 1 or less gives 0,
        ' which also avoids division by zero.
        mSQL.AppendLine("EP.Nombre, CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],")
        mSQL.AppendLine("Case when CR.paridad>1 then (CR.IVA/CR.Paridad) Else 0 End As [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) Else 0 End As [Total_MonExt],")
        ' UltimoUsuario falls back to the creating user when ULTIMOUSR is null or empty.
        mSQL.AppendLine("Case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia,")
        mSQL.AppendLine("CR.EstatusSat, CR.FechaActualizacionSat, CR.ListaNegra, isnull(PR.FormaDePago,'') as FormaDePago,isnull(PR.MetodoDePago,'') as MetodoDePago,CR.Observaciones,CR.FhaInicialXML,CR.EstatusIniSat,CR.Mensaje,CR.Version")
        mSQL.AppendLine("into #con2")
        mSQL.AppendLine(String.Format("From {0} CR ", TABLA_RECIBIDAS09))
        ' Both joins are left outer joins, so documents without an SR09 row or a payment status
        ' are kept. Their FormaDePago and MetodoDePago become ''.
        mSQL.AppendLine(String.Format("Left outer join {0} PR on CR.UUID= PR.UUID", TABLA_SR09))
        mSQL.AppendLine(String.Format("Left outer join {0} EP on CR.EstadoPagado= EP.NUM_DOC ", TABLA_ESTADOPAGADO09))
        ' The {0} stays in the returned text as a placeholder. The caller must fill it with
        ' String.Format, either with extra conditions beginning with "and" or with an empty
        ' string, before running the batch.
        mSQL.AppendLine("where(CR.num_doc > 0) {0}")

        'Final Tablas temporales
        mSQL.AppendLine("select a.Email,Complementos,a.NUM_DOC, a.FHA_ALTA , a.USUARIO,a.TypeDescription, a.FolioSeries ,a.FolioNumber, a.UUID,a.InvoiceDate , a.FechaTimbrado,")
        mSQL.AppendLine("a.EmisorClave , a.EmisorRFC , a.EmisorName , a.SubTotal, a.Descuento,a.IVA,a.IvaRetenido,a.IsrRetenido,a.Total,a.isSent,a.isCancelled ,")
        mSQL.AppendLine("a.IsCancelledSAT , a.BookId, a.Moneda,")
        mSQL.AppendLine("a.DocSap, a.MonSap, a.ImporteSap, a.ValInterna,")
        mSQL.AppendLine("a.Paridad, a.Departamento, a.IsInZalrevik ,a.IMAGE , a.IsProgramado, a.IsPaid, a.PaidOn, a.IsCancelledInZalrevik,")
        mSQL.AppendLine("a.Nombre, a.Sucursal, a.SubTotal_MonExt, a.IVA_MonExt, a.Total_MonExt, a.UltimoUsuario, a.Referencia,")
        mSQL.AppendLine("a.EstatusSat, a.FechaActualizacionSat,a.LISTANEGRA, FormaDePago, a.MetodoDePago, a.Observaciones, a.FhaInicialXML, a.EstatusIniSat, a.Mensaje, a.Version")

        'Digitalizador >>
        mSQL.AppendLine(", bb.NoControl")
        ' HasAttachment is true only when a matching #con1 row exists with a count above zero. A
        ' missing match gives NULL, which maps to false.
        mSQL.AppendLine(", (case when bb.ArchivosAdjuntos=0 Or bb.ArchivosAdjuntos Is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
        mSQL.AppendLine("from #con2 a")
        ' Matches attachments on the issuer RFC plus the numeric folio key. Because this is a left
        ' join, documents without attachments still appear.
        mSQL.AppendLine("Left Join #con1 bb On (a.EmisorRFC=bb.ClavePropietario And convert(numeric(18, 0),a.FolioNumberAux)=bb.NoControl) ")
        'Digitalizador <<

        mSQL.AppendLine("drop table #con1 ")
        ' The temporary tables are dropped only after the final select has read them.
        mSQL.AppendLine("drop table #con2")
        Return mSQL.ToString
    End Function

    ''' <summary>
    ''' Adds one row to dt2 for each version 3.3 PUE invoice UUID found in eFact_SRecibidas09 for
    ''' the period. The row copies its date and total from dt. dt must carry UUID, InvoiceDate and
    ''' Total columns.
    ''' </summary>
    Public Function GetPagoFacturasPUE(MetodoBusqueda As Integer, dt As DataTable, dt2 As DataTable, Buq_AnioxMes() As String, Buq_User_Fechas() As String) As DataTable
        Try
            ' The schema is created only when dt2 arrives with no columns. The same table can
            ' therefore be passed in again to accumulate rows.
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

            Dim sWhere As String = String.Empty

            ' MetodoBusqueda 1 filters on a half-open date range [from, to). MetodoBusqueda 0
            ' filters on a year and month, and CInt throws if those strings are not numeric. Any
            ' other value leaves the filter empty.
            If MetodoBusqueda = 1 Then sWhere = String.Format("Version = '3.3' and MetodoDePago = 'PUE' and (InvoiceDate>='{0}' and InvoiceDate<'{1}')", Buq_User_Fechas(0).ToString().Replace("'", "''"), Buq_User_Fechas(1).ToString().Replace("'", "''"))
            If MetodoBusqueda = 0 Then sWhere = String.Format("Version = '3.3' and MetodoDePago = 'PUE' and (year(InvoiceDate)={0} and month(InvoiceDate)={1})", CInt(Buq_AnioxMes(0)), CInt(Buq_AnioxMes(1)))
            Dim dtx As DataTable = GetDBTable("eFact_SRecibidas09", "UUID", sWhere)

            For Each dwa As DataRow In dtx.Rows
                ' Skips UUIDs already present in dt2, so repeated calls and duplicate source rows
                ' add nothing twice.
                Dim dgx As DataRow() = dt2.Select(String.Format("UUID = '{0}'", dwa("UUID")))
                If (dgx Is Nothing OrElse dgx.Length <= 0) Then
                    Dim drx As DataRow() = dt.Select(String.Format("UUID = '{0}'", dwa("UUID")))
                    If Not drx Is Nothing AndAlso drx.Length > 0 Then
                        ' Only UUID, PFECHA, PIMPORTE and ISCANCELLED are filled. The invoice's
                        ' own date and total stand in as the payment date and amount, and PUUID,
                        ' the folio columns, PBOOKID and PID stay null.
                        Dim drNewx As DataRow = dt2.NewRow()
                        drNewx("UUID") = drx(0)("UUID")
                        drNewx("PFECHA") = drx(0)("InvoiceDate")
                        drNewx("PIMPORTE") = drx(0)("Total")
                        drNewx("ISCANCELLED") = False
                        dt2.Rows.Add(drNewx)
                    End If
                End If
            Next
            Return dt2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' First removes every row of dt whose UUID appears as a PUUID in dtPagos. Then it sets
    ''' Complementos to True on the rows whose UUID is a UUID in dtPagos. dt therefore needs a
    ''' Complementos column, such as the one QueryDitalizador produces.
    ''' </summary>
    Public Function RemoverSeriePago(dt As DataTable, dtPagos As DataTable) As DataTable
        Try
            Dim cont As Integer
            For x As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(x)
                For Each dw As DataRow In dtPagos.Rows
                    If dr("UUID").ToString = dw("PUUID").ToString Then
                        ' Delete only marks rows that were loaded or modified. A row still in the
                        ' Added state is removed outright, which shrinks Rows.
                        dr.Delete()
                        Exit For
                    End If
                Next
                cont += 1
                ' cont stops the loop once it has counted as many rows as dt currently holds, so
                ' indexing does not run past a collection that shrank.
                If cont >= dt.Rows.Count Then
                    Exit For
                End If
            Next
            For Each dw As DataRow In dtPagos.Rows
                ' DataTable.Select returns only current rows by default, so rows deleted in the
                ' first loop are never flagged.
                Dim dra As DataRow() = dt.Select(String.Format("UUID='{0}'", dw("UUID")))
                If dra.Length > 0 Then
                    For Each drsx As DataRow In dra
                        drsx("Complementos") = True
                    Next
                End If
            Next
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Regresa un objeto de tipo CLS_ComprobanteInfo en base al UUID y al BOOK
    ''' </summary>
    ''' <param name="UUID">UUID del comprobante</param>
    ''' <param name="BooId">Identificador del BOOK que se consultará</param>
    ''' <returns>Objeto de tipo CLS_ComprobanteInfo</returns>
    ''' <remarks></remarks>
    Public Function GetComprobante2(ByVal UUID As String, ByVal BooId As Integer) As CLS_ComprobanteInfo
        Dim oResponse As CLS_ComprobanteInfo = Nothing
        Try
            ' Both a missing UUID and a non-positive book id end up in the Catch block below.
            ' There they are re-wrapped with the method-name prefix like any other error.
            If Not String.IsNullOrEmpty(UUID) AndAlso BooId > 0 Then
                Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TablaEncabezado As String = objMaestra.GetHeaderTableName(BooId)
                If Not String.IsNullOrEmpty(TablaEncabezado) Then
                    Dim mSQL As New StringBuilder
                    ' Reads only the columns listed by GetComprobanteFieldList(False), and only
                    ' rows with num_doc > 0. When several rows match, just the first is mapped.
                    mSQL.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), TablaEncabezado, "UUID", UUID.Replace("'", "''")))
                    Dim dtComprobantes As System.Data.DataTable = SqlHelper.ExecuteDatatable(mSQL.ToString, Me.ConnectionString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oResponse = GetComprobante(dtComprobantes.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}.", BooId))
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("CLS_ComprobanteDAO.GetComprobante2: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
        ' Returns Nothing when the book table has no row for that UUID.
        Return oResponse
    End Function
    Public Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As Date) As CLS_ComprobanteInfo
        Dim oResponse As CLS_ComprobanteInfo = Nothing
        Try
            ' Num_Doc is a string compared with a number, so it is converted implicitly. A
            ' non-numeric value throws, and the error is caught and wrapped below.
            If Num_Doc > 0 Then
                'integracion de libro
                Dim sAnio As String = Format(FechaAlta.Year, "0#")
                Dim sMes As String
                ' The month is zero-padded to two digits, so month 7 becomes "07". This matches
                ' the book names built from m_BookNamePrefix plus year plus month.
                sMes = IIf(FechaAlta.Month < 10, String.Format("0{0}", FechaAlta.Month), FechaAlta.Month.ToString)
                Dim BookName = String.Format("{0}{1}{2}", m_BookNamePrefix, sAnio, sMes)

                Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

                Dim sTableName As String = objMaestra.GetHeaderTableName(BookName)

                Dim mSQL As New StringBuilder
                mSQL.AppendLine(String.Format("select * from {0} where num_doc = '{1}' and num_doc > 0", sTableName, Num_Doc.Replace("'", "''")))
                If Not String.IsNullOrEmpty(mSQL.ToString().Trim()) Then
                    Dim dtComprobantes As System.Data.DataTable = SqlHelper.ExecuteDatatable(mSQL.ToString, Me.ConnectionString, 90)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oResponse = GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim sMessage As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
        Return oResponse
    End Function
    ''' <summary>
    ''' Returns True when the active monthly book for Fecha already holds a document with this
    ''' FolioNumber. Returns False when there is no match or no active book exists for that month.
    ''' </summary>
    Public Function FolioRepetidoBMensual(ByVal FolioNumber As String, ByVal Fecha As Date) As Boolean
        Dim oResponse As Boolean = False
        Try
            Using oData As New LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim mSQL As New StringBuilder
                Dim dtTable As DataTable
                ' Builds the book name 'eFact_Cfds' plus the year plus the two-digit month, for
                ' example month 3 gives "03". Only books with status 'A' are considered, and
                ' ordering by cve_bloq descending makes row 0 the highest key.
                mSQL.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString().PadLeft(2, "0"c))
                dtTable = oData.ExecuteDatable(mSQL.ToString)
                If dtTable.Rows.Count > 0 Then
                    mSQL.Clear()
                    mSQL.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dtTable.Rows(0)("tab_enc"), "FolioNumber", If(FolioNumber, String.Empty).Replace("'", "''"))
                    dtTable.Clear()
                    dtTable = oData.ExecuteDatable(mSQL.ToString)
                    If dtTable.Rows.Count > 0 Then
                        oResponse = True
                        ' Exit Try leaves the Using block, which still disposes oData.
                        Exit Try
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return oResponse
    End Function
    ''' <summary>
    ''' Works like FolioRepetidoBMensual but with the opposite meaning: True only when the monthly
    ''' book exists and has no row with this UUID. A month without an active book also yields False.
    ''' </summary>
    Public Function UniqueUUIDBMes(ByVal UUID As String, ByVal Fecha As Date) As Boolean
        Dim oResponse As Boolean = False
        Try
            Using oData As New LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim mSQL As New StringBuilder
                mSQL.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString().PadLeft(2, "0"c))
                Dim dtTable As DataTable = oData.ExecuteDatable(mSQL.ToString)

                If dtTable.Rows.Count > 0 Then
                    mSQL.Clear()
                    mSQL.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dtTable.Rows(0)("tab_enc"), "UUID", If(UUID, String.Empty).Replace("'", "''"))
                    dtTable.Clear()
                    dtTable = oData.ExecuteDatable(mSQL.ToString)
                    If dtTable.Rows.Count = 0 Then
                        oResponse = True
                        Exit Try
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return oResponse
    End Function

    ''' <summary>
    ''' Finds the active book named 'efact_S' plus the series plus '09'. Returns its des_bloq,
    ''' tab_enc and tab_det, or Nothing when no such book exists.
    ''' </summary>
    Public Function ValidFolioSerie(ByVal FolioSerie As String) As DataTable
        Dim oResponse As DataTable = Nothing
        Try
            Using oData As New LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim mSQL As New StringBuilder
                Dim dtTable As DataTable
                mSQL.AppendFormat("select b.des_bloq, m.tab_enc,m.tab_det from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'efact_S{0}09' and b.estatus = 'A' order by b.cve_bloq desc", If(FolioSerie, String.Empty).Replace("'", "''"))
                dtTable = oData.ExecuteDatable(mSQL.ToString)
                If dtTable.Rows.Count > 0 Then
                    oResponse = dtTable
                    Exit Try
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return oResponse
    End Function

    ''' <summary>
    ''' Returns a boxed Boolean: True when no live document (num_doc &gt; 0) in TabEnc has this
    ''' UUID, otherwise False. TabEnc is spliced in unquoted, so it must be a table name, such as
    ''' the tab_enc value from ValidFolioSerie.
    ''' </summary>
    Public Function UniqueUUIDSerie(ByVal UUID As String, ByVal TabEnc As String) As Object
        Dim oResponse As Object = False
        Try
            Using oData As New LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Dim mSQL As New StringBuilder
                mSQL.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", TabEnc, "UUID", If(UUID, String.Empty).Replace("'", "''"))
                Dim dtTable As DataTable = oData.ExecuteDatable(mSQL.ToString)
                If dtTable.Rows.Count = 0 Then
                    oResponse = True
                    Exit Try
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return oResponse
    End Function

    ''' <summary>
    ''' Returns 1 when the book's header table has a row with NoDeOrden equal to the order number.
    ''' Returns 0 for a non-numeric order number or any error. When no row is found, the function
    ''' falls off its end and returns the Integer default of 0.
    ''' </summary>
    Public Function ValidarOC(OrdenCompra As String, Book_Name As String) As Integer
        Dim mSQL As New StringBuilder
        Dim dttable As DataTable

        Try
            Dim ma As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TAB_ENC As String = ma.GetHeaderTableName(Book_Name)
            ' The order number is placed into the SQL without quotes, so the numeric check has to
            ' happen before the query is built.
            If Not IsNumeric(OrdenCompra) Then Return 0
            mSQL.AppendFormat("Select * from {0} where NoDeOrden={1}", TAB_ENC, OrdenCompra)
            dttable = SqlHelper.ExecuteDatatable(mSQL.ToString, Me.ConnectionString)
            If dttable.Rows.Count > 0 Then
                Return 1
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region

End Class
