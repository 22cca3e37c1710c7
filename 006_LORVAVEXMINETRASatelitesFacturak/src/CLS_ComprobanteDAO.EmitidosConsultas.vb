' Queries invoice headers stored in per-period book tables and returns them as DataTables. Most
' methods first read the active books whose description starts with m_BookNamePrefix from
' dbCONF_BLOQ, with each book's header table from dbMaestra. They then build one SELECT per header
' table, join them with UNION and run the text through ExecuteDatatable; when no book matches,
' they return a new empty DataTable. Other methods build a monthly book name from a year and month
' and resolve it through CLS_MAESTRA.GetHeaderTableName. Text values are spliced into the SQL with
' single quotes doubled.
Imports ClosedXML.Excel

Imports CFDLib.v4._0._2._0.v3._3
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.SAT

Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Consultas"

#Region "Comprobantes Emitidos"
    ''' <summary>
    ''' Returns the invoices issued to ClientRFC across all active books, each with a SALDO and
    ''' LIQUIDADO computed from ledger rows, sorted by InvoiceDate. EbookDataBase is used as the
    ''' ledger database only when gGeneralConfig.IdSINFProject is set.
    ''' </summary>
    Public Function GetComprobantesEmitidos33Table(ClientRFC As String, EbookDataBase As String,
                                             TipoOperacion As TipoOperacion,
                                             Optional Filtro As String = "") As DataTable
        Try

            Dim DbSystem As String = String.Empty

            If gGeneralConfig.IdSINFProject Then
                DbSystem = EbookDataBase
            Else
                DbSystem = [GLOBAL].CONFIG.DbSystem
            End If

            Dim sqlQuery As String

            ' The LIKE pattern matches book descriptions that begin with the prefix, and only
            ' active books (estatus 'A') are read. tab_enc is the header table of each book, used
            ' later as the FROM table.
            sqlQuery = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dtBooks As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' -- Conforma una consulta con todos los Libros de Comprobantes
            sqlQuery = ""
            Dim sUnion As String = "UNION"

            Dim totalLibros As Integer = dtBooks.Rows.Count
            Dim libro As Integer = 1

            Dim sFiltroTipoOperacion = ""
            If Not IsNothing(TipoOperacion) Then
                ' Keeps only rows whose OperationType is a num_doc in the eFact_OperType table
                ' with the enum's integer value as TipoOperacion.
                sFiltroTipoOperacion = String.Format(" and OperationType in (select num_doc from {0} where TipoOperacion = {1})", New CLS_MAESTRA().GetHeaderTableName("eFact_OperType"), CInt(TipoOperacion))

            End If

            If Not String.IsNullOrEmpty(Filtro) Then
                ' Filtro is raw SQL placed after the type filter as "<type filter> and <Filtro>".
                ' It is written into the WHERE before GROUP BY, so it filters single invoice rows
                ' and may refer to columns through the alias f.
                sFiltroTipoOperacion = String.Format("{1} and {0}", Filtro, sFiltroTipoOperacion)
            End If

            For Each Book As DataRow In dtBooks.Rows
                Dim cveBook As Integer = CInt(Book("cve_bloq"))
                Dim tabEnc As String = Book("tab_enc").ToString.Trim()

                ' Customers are matched to invoices by RFC alone, with num_doc greater than 0
                ' excluding placeholder rows.
                Dim JoinCliente As String = String.Format(" LEFT OUTER JOIN {0} C ON F.ReceptorRFC=C.RFC AND C.NUM_DOC>0 ", New CLS_MAESTRA().GetHeaderTableName("eClient"))
                ' Ledger rows come from EPOLIZA in the DbSystem database and attach to an invoice
                ' when the customer's account and the invoice folio both match.
                Dim JoinEPoliza As String = String.Format(" LEFT OUTER JOIN [{0}].[DBO].EPOLIZA P ON C.CVECTACONTABLE=P.CVECTACONTABLE AND F.FOLIONUMBER=P.NUMREFERENCIA AND P.NUM_DOC > 0 ", DbSystem)

                ' SALDO is total charges minus total credits over the matched ledger rows. For
                ' example, a charge of 500 and credits of 300 give SALDO 200 and LIQUIDADO 0. An
                ' invoice with no ledger rows gets SALDO 0 through ISNULL, so LIQUIDADO is 1.
                Dim sCampos As String = String.Format(" , ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) AS SALDO, CASE WHEN (ISNULL(SUM(ISNULL(P.CARGO, 0)) - SUM(ISNULL(P.CREDITO, 0)), 0) = 0) THEN CONVERT(bit, 1) ELSE CONVERT(bit, 0) END AS LIQUIDADO ")

                ' Every non-aggregated column in the SELECT must appear here. A column added to
                ' the SELECT must also be added to this list, or the query fails.
                Dim sGroupBy As String = String.Format(" GROUP BY f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, f.UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusRelacion ")

                sqlQuery &= String.Format("select f.CVE_BLOQ,f.NUM_DOC,f.USUARIO,f.ULTIMOUSR,f.Email,f.FolioSeries,f.FolioNumber, ISNULL(f.UUID,'') AS UUID,f.InvoiceDate, f.FechaTimbrado,f.ReceptorRFC,f.ReceptorName,f.SubTotal,f.Descuento,f.IVA,f.Total,f.isSent, f.NoControl, f.NoDeOrden, f.NoRemision, f.isCancelled,f.IsProgramado,f.isPaid,f.PaidOn, f.CVE_BLOQ as BookId, f.OperationBookId, f.OperationId, f.Moneda, f.Paridad, f.Departamento, f.OperationType, f.EstatusRelacion  {4} from {0} f {2} {3} where (f.num_doc>0)and(f.ReceptorRFC='{1}') {6} {5} ", tabEnc, Replace(ClientRFC, "'", "''"), JoinCliente, JoinEPoliza, sCampos, sGroupBy, sFiltroTipoOperacion)
                ' UNION is added after every book except the last. With three books, libro runs 1,
                ' 2, 3, so UNION follows the first and second SELECTs. UNION also drops rows that
                ' are identical across books.
                sqlQuery &= IIf(totalLibros > libro, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                libro += 1
            Next
            If sqlQuery = "" Then Return New DataTable
            ' An ORDER BY after the last SELECT sorts the whole union, not only the last book.
            sqlQuery &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate")
            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns every invoice from all active books whose InvoiceDate falls on the calendar day of
    ''' Fecha, newest first.
    ''' </summary>
    Public Function GetComprobantesEmitidosByFecha(ByVal Fecha As DateTime) As DataTable
        Try

            ' -- Obtiene todos los Libros de Comprobantes
            Dim sqlQuery As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dtBooks As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' -- Conforma una consulta con todos los Libros de Comprobantes
            sqlQuery = ""
            Dim sUnion As String = "UNION"

            Dim totalLibros As Integer = dtBooks.Rows.Count
            Dim libro As Integer = 1

            ' Subtracting each time component moves Fecha to midnight of the same day while
            ' keeping the date.
            Dim StartDate As DateTime = Fecha.AddHours(-(Fecha.Hour))
            StartDate = StartDate.AddMinutes(-(StartDate.Minute))
            StartDate = StartDate.AddSeconds(-(StartDate.Second))
            StartDate = StartDate.AddMilliseconds(-(StartDate.Millisecond))

            Dim EndDate As DateTime = StartDate.AddHours(23)

            EndDate = EndDate.AddMinutes(59)
            EndDate = EndDate.AddSeconds(59)
            ' The end bound is 23:59:59.997 because SQL Server datetime stores milliseconds in
            ' steps of about 3.33. A value of .999 would round up to the next day's midnight,
            ' while .997 is the last value still inside the day.
            EndDate = EndDate.AddMilliseconds(997)


            ' The parts are not zero-padded, so month 3 is written as "3" and a midnight time as
            ' "0:0:0.0".
            Dim FechaInicial As String = StartDate.Year.ToString() & "-" & StartDate.Month.ToString() & "-" & StartDate.Day.ToString() & " " & StartDate.Hour.ToString() & ":" & StartDate.Minute.ToString() & ":" & StartDate.Second.ToString() & "." & StartDate.Millisecond.ToString()
            Dim FechaFinal As String = EndDate.Year.ToString() & "-" & EndDate.Month.ToString() & "-" & EndDate.Day.ToString() & " " & EndDate.Hour.ToString() & ":" & EndDate.Minute.ToString() & ":" & EndDate.Second.ToString() & "." & EndDate.Millisecond.ToString()

            For Each Book As DataRow In dtBooks.Rows
                Dim cveBook As Integer = CInt(Book("cve_bloq"))
                Dim tabEnc As String = Book("tab_enc").ToString.Trim()

                ' BETWEEN includes both bounds, so invoices at exactly midnight and at
                ' 23:59:59.997 are returned.
                sqlQuery &= String.Format("select NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,isPaid, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0) and (InvoiceDate between '{1}' and '{2}')", tabEnc, FechaInicial, FechaFinal)
                sqlQuery &= IIf(totalLibros > libro, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                libro += 1
            Next
            If sqlQuery = "" Then Return New DataTable

            sqlQuery &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate DESC")

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Obtiene todos los Comprobantes Emitidos, independientemente de su estatus
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente As String) As DataTable
        Try

            ' -- Obtiene todos los Libros de Comprobantes
            Dim sqlQuery As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dtBooks As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' -- Conforma una consulta con todos los Libros de Comprobantes
            sqlQuery = ""
            Dim sUnion As String = "UNION"

            Dim totalLibros As Integer = dtBooks.Rows.Count
            Dim libro As Integer = 1

            For Each Book As DataRow In dtBooks.Rows
                Dim cveBook As Integer = CInt(Book("cve_bloq"))
                Dim tabEnc As String = Book("tab_enc").ToString.Trim()

                ' Returns rows from every active book, whatever their date, for the given
                ' ClaveCliente, with the key's quotes doubled before it is spliced in.
                sqlQuery &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (ClaveCliente='{1}')", tabEnc, Replace(ClaveCliente, "'", "''"))
                sqlQuery &= IIf(totalLibros > libro, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                libro += 1
            Next
            If sqlQuery = "" Then Return New DataTable

            sqlQuery &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate DESC")

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads a single monthly book. Its name is the prefix followed by the four-digit year and the
    ''' two-digit month, so Mes 3 produces the suffix "03". The WHERE then also restricts
    ''' InvoiceDate to that year and month.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente As String, Anio As Integer, Mes As Integer) As DataTable
        Try
            ' -- Obtiene todos los Libros de Comprobantes
            Dim strBook As String = m_BookNamePrefix & Anio.ToString() & Mes.ToString().PadLeft(2, "0"c)
            Dim nomTable As String = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(strBook)
            ' A VB array declared with upper bound 3 has four slots, matching placeholders {0} to
            ' {3}. The array is passed to String.Format as its argument list.
            Dim args(3) As String
            args(0) = nomTable
            args(1) = Replace(ClaveCliente, "'", "''")
            args(2) = Anio.ToString()
            args(3) = Mes.ToString()

            Dim sqlQuery As String = String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (NUM_DOC>0) AND (ClaveCliente='{1}') and (YEAR(InvoiceDate)={2} and MONTH(InvoiceDate)={3})", args)

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesEmitidosTable_ByRFCCliente(RFCCliente As String) As DataTable
        Try

            ' -- Obtiene todos los Libros de Comprobantes
            Dim sqlQuery As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dtBooks As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' -- Conforma una consulta con todos los Libros de Comprobantes
            sqlQuery = ""
            Dim sUnion As String = "UNION"

            Dim totalLibros As Integer = dtBooks.Rows.Count
            Dim libro As Integer = 1

            For Each Book As DataRow In dtBooks.Rows
                Dim cveBook As Integer = CInt(Book("cve_bloq"))
                Dim tabEnc As String = Book("tab_enc").ToString.Trim()

                ' Same shape as the ClaveCliente query, but it matches on RECEPTORRFC and still
                ' returns ClaveCliente as a column.
                sqlQuery &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (RECEPTORRFC='{1}')", tabEnc, Replace(RFCCliente, "'", "''"))
                sqlQuery &= IIf(totalLibros > libro, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                libro += 1
            Next
            If sqlQuery = "" Then Return New DataTable

            sqlQuery &= String.Concat(vbCrLf, Space(1), "ORDER BY InvoiceDate DESC")

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Finds invoices with the given folio in every active book. This query has no ORDER BY, and
    ''' its column list omits NoDeOrden and NoRemision.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByFolioNumber(FolioNumber As Integer) As DataTable
        Try

            ' -- Obtiene todos los Libros de Comprobantes
            Dim sqlQuery As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dtBooks As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' -- Conforma una consulta con todos los Libros de Comprobantes
            sqlQuery = ""
            Dim sUnion As String = "UNION"

            Dim totalLibros As Integer = dtBooks.Rows.Count
            Dim libro As Integer = 1

            For Each Book As DataRow In dtBooks.Rows
                Dim cveBook As Integer = CInt(Book("cve_bloq"))
                Dim tabEnc As String = Book("tab_enc").ToString.Trim()

                ' The integer folio is written inside quotes, so SQL Server converts the text when
                ' it compares it with FolioNumber.
                sqlQuery &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0)and(FolioNumber='{1}')", tabEnc, FolioNumber)
                sqlQuery &= IIf(totalLibros > libro, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                libro += 1
            Next
            If sqlQuery = "" Then Return New DataTable

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds a T-SQL template that fills ##DATOS from a caller-supplied SELECT, then copies
    ''' NoControl from each book's header table into the matching rows. It returns every row and
    ''' drops the table.
    ''' </summary>
    Private Function StrongQueryBuilder() As String
        Try

            Dim sb As New Text.StringBuilder

            sb.AppendLine("declare @BookId numeric(18,0)")
            sb.AppendLine("declare @sql nvarchar(1000)")
            sb.AppendLine()

            ' A ## name makes this a global temporary table, so the dynamic statement run later
            ' through sp_executesql can read and update it.
            sb.AppendLine("create table ##DATOS")
            sb.AppendLine("(")
            sb.AppendLine("NUM_DOC numeric(18,0),")
            sb.AppendLine("USUARIO nvarchar(50),")
            sb.AppendLine("ULTIMOUSR nvarchar(50),")
            sb.AppendLine("Email nvarchar(500),")
            sb.AppendLine("FolioSeries nvarchar(50),")
            sb.AppendLine("FolioNumber numeric(18,0),")
            sb.AppendLine("InvoiceDate datetime,")
            sb.AppendLine("ReceptorRFC nvarchar(50),")
            sb.AppendLine("ReceptorName nvarchar(500),")
            sb.AppendLine("SubTotal numeric(18,0),")
            sb.AppendLine("Descuento numeric(18,0),")
            sb.AppendLine("IVA numeric(18,0),")
            sb.AppendLine("Total numeric(18,0),")
            sb.AppendLine("isSent bit,")
            sb.AppendLine("isCancelled bit,")
            sb.AppendLine("BookId numeric(18,0),")
            sb.AppendLine("OperationBookId numeric(18,0),")
            sb.AppendLine("OperationId numeric(18,0),")
            sb.AppendLine("NoControl nvarchar(50)")
            sb.AppendLine(")")
            sb.AppendLine()

            sb.AppendLine("insert ##DATOS(NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent,isCancelled,BookId,OperationBookId,OperationId)")
            ' The caller must replace {0} through String.Format with a SELECT that yields the 18
            ' columns listed in the insert, in that order. NoControl stays null until the cursor
            ' loop fills it. The template contains no other braces, so String.Format replaces only
            ' this placeholder.
            sb.AppendLine("{0}")
            sb.AppendLine()

            sb.AppendLine("declare #CURSOR cursor local")
            sb.AppendLine("for")
            ' Loops once per distinct book id found among the inserted rows.
            sb.AppendLine("select distinct(OperationBookId)")
            sb.AppendLine("from ##DATOS")
            sb.AppendLine("open #CURSOR")
            sb.AppendLine()

            sb.AppendLine("fetch #CURSOR into @BookId")
            sb.AppendLine()
            sb.AppendLine("while (@@fetch_status=0)")
            sb.AppendLine("begin")
            ' A book id of 0 is skipped. A null id is skipped too, because comparing null with >
            ' is not true.
            sb.AppendLine("if(@BookId > 0)")
            sb.AppendLine("begin")
            sb.AppendLine("set @sql = 'update TMP ")
            sb.AppendLine("set TMP.NoControl = BK.NoControl ")
            ' The book's header table name is built as dbENC plus the id. Because of the left
            ' join, rows without a matching num_doc receive a null NoControl.
            sb.AppendLine("from ##DATOS TMP left join dbENC' + convert(nvarchar(10),@BookId) + ' BK on TMP.OperationId=BK.num_doc ")
            sb.AppendLine("where (TMP.OperationBookId='+convert(nvarchar(10),@BookId)+');'")
            sb.AppendLine()
            ' sp_executesql needs an nvarchar statement, so @sql is nvarchar. Its length of 1000
            ' leaves ample room for this update text.
            sb.AppendLine("exec sp_executesql @sql")
            sb.AppendLine("end")
            sb.AppendLine()
            sb.AppendLine("fetch #CURSOR into @BookId")
            sb.AppendLine("end")

            sb.AppendLine("close #CURSOR")
            sb.AppendLine("deallocate #CURSOR")
            sb.AppendLine()

            ' The rows are returned before the drop, so the result set is complete when the global
            ' table is removed.
            sb.AppendLine("select *")
            sb.AppendLine("from ##DATOS")
            sb.AppendLine()
            sb.AppendLine("drop table ##DATOS")

            Return sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For issued invoices, this unions every active monthly book between the two dates. For
    ''' received invoices, it reads the single eFact_ReceivedCFD table. Both cases use the same date
    ''' range.
    ''' </summary>
    Public Function GetComprobantesTable(FechaInicial As DateTime, FechaFinal As DateTime, Direccion As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Dim sqlQuery As String

        Dim dtRes As New DataTable
        ' The loop starts on the first of FechaInicial's month, so the starting month is included
        ' even when FechaInicial falls late in that month.
        Dim fDate As DateTime = New DateTime(FechaInicial.Year, FechaInicial.Month, 1)
        Dim strBooks As String = String.Empty

        Dim dao As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

        Try

            Select Case Direccion
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                    ' A range from mid-November to early January of the next year adds three
                    ' quoted names: the prefix followed by year and 11, 12, then the next year and
                    ' 01.
                    Do While fDate <= FechaFinal
                        strBooks &= String.Format("'{0}{1}{2}',", m_BookNamePrefix, fDate.Year.ToString("0000"), fDate.Month.ToString("00"))
                        fDate = fDate.AddMonths(1)
                    Loop

                    ' The trailing comma is removed here. FechaFinal must be no earlier than the
                    ' first of FechaInicial's month, so that at least one name has been added
                    ' first.
                    strBooks = strBooks.Substring(0, strBooks.Length - 1)
                    ' Book descriptions must equal one of the generated names exactly, and only
                    ' active books are kept.
                    sqlQuery = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (estatus='A') and (des_bloq in ({0}));", strBooks)

                    Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable(sqlQuery, Me.ConnectionString)


                    If Not dtBooks Is Nothing AndAlso dtBooks.Rows.Count > 0 Then

                        Dim nomTable As String
                        sqlQuery = String.Empty
                        For Each row As DataRow In dtBooks.Rows
                            ' The header table name is built directly as dbENC plus cve_bloq
                            ' rather than looked up through GetHeaderTableName.
                            nomTable = String.Format("dbENC{0}", row("cve_bloq").ToString())
                            ' The range is half-open. Using FechaFinal plus one day as an
                            ' exclusive bound takes in every time on the final day, and any time
                            ' part of FechaFinal is ignored by the yyyy-MM-dd format.
                            sqlQuery &= String.Format("select * from {0} where (num_doc>0)and(InvoiceDate >= '{1}' and InvoiceDate < '{2}')", nomTable, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"))
                            sqlQuery &= " union "
                        Next
                        ' Each SELECT is followed by " union ", which is 7 characters, so cutting
                        ' 7 removes only the last one.
                        sqlQuery = sqlQuery.Substring(0, sqlQuery.Length - 7)

                        dtRes = SqlHelper.ExecuteDatatable(sqlQuery, Me.ConnectionString)
                    End If
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    Dim nomTable As String = dao.GetHeaderTableName("eFact_ReceivedCFD")
                    ' Received invoices are stored in one table, so no book loop is needed. The
                    ' same half-open date range applies.
                    sqlQuery = String.Format("select * from {0} where (num_doc>0)and(InvoiceDate >= '{1}' and InvoiceDate < '{2}')", nomTable, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"))
                    dtRes = SqlHelper.ExecuteDatatable(sqlQuery, Me.ConnectionString)
            End Select

            Return dtRes

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the invoices of one named book for a given year and month. It adds each invoice's
    ''' paid-status name and, for received invoices, payment data from the SAT table.
    ''' </summary>
    Public Function GetComprobantesTable(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Try
            ' Obtener el Nombre de la Tabla del Libro y del Estatus Pagado
            Dim dao As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}

            Dim nomTable As String = dao.GetHeaderTableName(Book_Name)
            ' The "Estatus Pagado" table supplies EP.Nombre by joining its NUM_DOC to
            ' CR.EstadoPagado.
            Dim tEstatusPagado As String = dao.GetHeaderTableName("Estatus Pagado")

            Dim tblSAT As Object = String.Empty
            Dim sAlias As String = String.Empty

            Dim select_FechaTimbrado As Object = String.Empty
            Dim renCorrection As Object = String.Empty

            If Book_Name = "eFact_ReceivedCFD" Then
                tblSAT = dao.GetHeaderTableName("eFact_SRecibidas09")
                ' The left join keeps received invoices that have no SAT row with the same UUID;
                ' their FormaDePago and MetodoDePago come back null.
                sAlias = String.Format(" left outer join {0} PR on CR.UUID= PR.UUID", tblSAT)
                select_FechaTimbrado = ",PR.FormaDePago,PR.MetodoDePago "

                Dim tOperTypeBLL As New CLS_TipoComprobanteBAL()
                Dim oTOperType As CLS_TipoComprobanteInfo = tOperTypeBLL.GetTipoComprobanteByDescription("PAGOS RECIBIDOS")
                If oTOperType IsNot Nothing Then
                    ' Received invoices of the "PAGOS RECIBIDOS" operation type are excluded only
                    ' when that type exists. If the lookup returns Nothing, no type is excluded.
                    renCorrection = String.Format(" and CR.OperationType <> {0}", oTOperType.Id)
                End If

            End If

            ' The _MonExt columns divide by Paridad only when it is above 1. For example, Total
            ' 2000 at Paridad 20 gives 100, while local-currency rows get 0. UltimoUsuario falls
            ' back to USUARIO when ULTIMOUSR is null or empty, and Complementos is a constant
            ' false bit.
            Return SqlHelper.ExecuteDatatable(String.Format("select CR.CVE_BLOQ, CR.NUM_DOC, CR.FHA_ALTA, CR.USUARIO,CR.ULTIMOUSR,CR.Email,CR.FolioSeries,CR.FolioNumber, CR.UUID,CR.InvoiceDate, CR.FechaTimbrado,CR.EmisorClave, CR.EmisorRFC, CR.EmisorName, CR.ReceptorRFC,CR.ReceptorName,CR.SubTotal,CR.Descuento,CR.IVA,CR.IvaRetenido,CR.IsrRetenido,CR.Total,CR.isSent,CR.isCancelled,CR.IsCancelledSAT, CR.NoControl,CR.CVE_BLOQ as BookId, CR.Moneda, CR.Paridad, CR.Departamento,CR.IsInZalrevik,CR.IsProgramado,CR.IsPaid,CR.PaidOn,CR.IsCancelledInZalrevik,EP.Nombre,CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],case when CR.paridad>1 then (CR.IVA/CR.Paridad) else 0 end as [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) else 0 end as [Total_MonExt], case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia, (cast(0 as bit)) as Complementos,CR.EstatusSat,CR.FechaActualizacionSat,CR.ListaNegra,CR.AgrupacionId,CR.ValInterna{0} from {1} CR {2}  left outer join {3} EP on CR.EstadoPagado= EP.NUM_DOC where (CR.num_doc>0)and(year(CR.InvoiceDate)={4} and month(CR.InvoiceDate)={5} {6})", select_FechaTimbrado, nomTable, sAlias, tEstatusPagado, Anio.ToString(), Mes.ToString(), renCorrection), Me.ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#End Region

End Class
