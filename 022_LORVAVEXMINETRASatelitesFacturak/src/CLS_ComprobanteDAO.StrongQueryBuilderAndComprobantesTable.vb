' Reads and updates invoice header rows kept in per-book tables, where the physical table name is
' found at run time. It is found either from the CLS_MAESTRA instance's GetHeaderTableName for a
' book name, or from the dbCONF_BLOQ and dbMaestra catalog rows of active books. Queries are
' composed as text with String.Format, with single quotes doubled in string arguments, and run
' through ExecuteDatatable or SqlHelper. Several readers build one UNION over every active book
' whose description starts with m_BookNamePrefix. The Get methods return only rows with num_doc>0.
' The Update methods return True once the statement runs and False if anything throws.
Option Strict Off
Option Explicit On
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.DataLayerCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.FACTURACION.Core.Foundation.DataLayer
Imports LORVAVEX.Facturacion.v4.Cfd.XmlApocrifo


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns issued invoices of one client for one month, reading only the header table of that
    ''' month's book.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente As String, Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim SQL As String
            ' The month is left-padded to two digits, so Mes 3 yields a book name ending in the
            ' year digits followed by 03, matching the naming used by GetComprobantesTable's
            ' period list.
            Dim BookName As String = m_BookNamePrefix & Anio.ToString & Mes.ToString.PadLeft(2, "0"c)
            Dim TableName As String

            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            TableName = oMaestra.GetHeaderTableName(BookName)

            ' Doubling single quotes keeps a key such as O'Neil inside its SQL literal as O''Neil.
            ' The String array binds to String.Format's ParamArray, so its items fill {0} to {3}
            ' in order.
            Dim Params() As String = {TableName, Replace(ClaveCliente, "'", "''"), Anio.ToString, Mes.ToString}

            ' Besides choosing the monthly table, the query also checks YEAR and MONTH of
            ' InvoiceDate, so rows in that table dated in another month are left out. CVE_BLOQ is
            ' selected twice, the second time aliased as BookId.
            SQL = String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (NUM_DOC>0) AND (ClaveCliente='{1}') and (YEAR(InvoiceDate)={2} and MONTH(InvoiceDate)={3})", Params)
            Return ExecuteDatatable(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches every active book with the prefix for invoices to one receiver RFC, combining their
    ''' header tables into one result sorted newest first.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByRFCCliente(RFCCliente As String) As DataTable
        Try
            Dim SQL As String

            ' Each catalog row gives a book key and its header table name (tab_enc) for an active
            ' ('A') book whose description starts with the prefix.
            SQL = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dt As DataTable
            dt = ExecuteDatatable(SQL, Nothing, Nothing)
            SQL = ""
            Dim Union = "UNION"
            ' Registros and iReg decide where UNION goes: with three books, UNION is appended
            ' after the first and second SELECT (3>1, 3>2) but not after the third (3>3 is false).
            Dim Registros As Integer = dt.Rows.Count
            Dim iReg As Integer = 1
            For Each filaActRecind As DataRow In dt.Rows
                Dim cve_blq As Integer = CType(filaActRecind("cve_bloq"), Integer)
                Dim tab_enc As String = filaActRecind("tab_enc").ToString.Trim
                SQL += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (RECEPTORRFC='{1}')", tab_enc, Replace(RFCCliente, "'", "''"))
                ' UNION, not UNION ALL, so identical rows coming from different tables appear
                ' once.
                SQL += IIf(Registros > iReg, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                iReg += 1
            Next
            ' With no active book the SQL stays empty, and an empty DataTable with no columns is
            ' returned instead of running a blank statement.
            If SQL = "" Then Return New DataTable
            ' The ORDER BY follows the last SELECT and therefore sorts the whole union result by
            ' the InvoiceDate column of the first SELECT.
            SQL += vbCrLf + Space(1) & "ORDER BY InvoiceDate DESC"

            Return ExecuteDatatable(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same book-wide UNION as the RFC search, keyed by folio number. Its column list lacks
    ''' NoDeOrden, NoRemision and ClaveCliente, and the result is not sorted.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByFolioNumber(FolioNumber As Integer) As DataTable
        Try
            Dim SQL As String

            SQL = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
            Dim dt As DataTable
            dt = ExecuteDatatable(SQL, Nothing, Nothing)
            SQL = ""
            Dim Union = "UNION"
            Dim Registros As Integer = dt.Rows.Count
            Dim iReg As Integer = 1
            For Each filaActRecind As DataRow In dt.Rows
                Dim cve_blq As Integer = CType(filaActRecind("cve_bloq"), Integer)
                Dim tab_enc As String = filaActRecind("tab_enc").ToString.Trim
                ' FolioNumber is an Integer, so its text needs no quote doubling and is compared
                ' as a quoted literal.
                SQL += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0)and(FolioNumber='{1}')", tab_enc, FolioNumber)
                SQL += IIf(Registros > iReg, String.Format("{0} {1} {0}", vbCrLf, Union), "")
                iReg += 1
            Next
            If SQL = "" Then Return New DataTable

            Return ExecuteDatatable(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds, but does not run, a T-SQL script template whose {0} must be filled with a SELECT
    ''' matching the insert column list. The script loads ##DATOS, fills NoControl book by book,
    ''' returns every row and drops the table. The script contains no other braces, so String.Format
    ''' on it replaces only {0}.
    ''' </summary>
    Private Function StrongQueryBuilder() As String
        Try
            Dim SQL As New StringBuilder

            SQL.AppendLine("declare @BookId numeric(18,0)")
            ' Holds the dynamic UPDATE text built inside the loop for each book.
            SQL.AppendLine("declare @sql nvarchar(1000)")
            SQL.AppendLine()

            SQL.AppendLine("create table ##DATOS")
            SQL.AppendLine("(")
            SQL.AppendLine("NUM_DOC numeric(18,0),")
            SQL.AppendLine("USUARIO nvarchar(50),")
            SQL.AppendLine("ULTIMOUSR nvarchar(50),")
            SQL.AppendLine("Email nvarchar(500),")
            SQL.AppendLine("FolioSeries nvarchar(50),")
            SQL.AppendLine("FolioNumber numeric(18,0),")
            SQL.AppendLine("InvoiceDate datetime,")
            SQL.AppendLine("ReceptorRFC nvarchar(50),")
            SQL.AppendLine("ReceptorName nvarchar(500),")
            SQL.AppendLine("SubTotal numeric(18,0),")
            SQL.AppendLine("Descuento numeric(18,0),")
            SQL.AppendLine("IVA numeric(18,0),")
            SQL.AppendLine("Total numeric(18,0),")
            SQL.AppendLine("isSent bit,")
            SQL.AppendLine("isCancelled bit,")
            SQL.AppendLine("BookId numeric(18,0),")
            SQL.AppendLine("OperationBookId numeric(18,0),")
            SQL.AppendLine("OperationId numeric(18,0),")
            SQL.AppendLine("NoControl nvarchar(50)")
            SQL.AppendLine(")")
            SQL.AppendLine()
            ' NoControl is left out of the insert list, so every row starts with NULL there until
            ' the loop below sets it.
            SQL.AppendLine("insert ##DATOS(NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent,isCancelled,BookId,OperationBookId,OperationId)")
            SQL.AppendLine("{0}")
            SQL.AppendLine()
            ' Walks each distinct OperationBookId found in the inserted rows.
            SQL.AppendLine("declare #CURSOR cursor local")
            SQL.AppendLine("for")
            SQL.AppendLine("select distinct(OperationBookId)")
            SQL.AppendLine("from ##DATOS")
            SQL.AppendLine("open #CURSOR")
            SQL.AppendLine()
            SQL.AppendLine("fetch #CURSOR into @BookId")
            SQL.AppendLine()
            SQL.AppendLine("while (@@fetch_status=0)")
            SQL.AppendLine("begin")
            ' Skips ids of zero or below. A NULL id also fails the comparison and is skipped.
            SQL.AppendLine("if(@BookId > 0)")
            SQL.AppendLine("begin")
            SQL.AppendLine("set @sql = 'update TMP ")
            SQL.AppendLine("set TMP.NoControl = BK.NoControl ")
            ' The joined table name depends on the id, hence dynamic SQL: id 15 joins dbENC15.
            ' Because of the left join, rows with no matching num_doc get NoControl NULL.
            SQL.AppendLine("from ##DATOS TMP left join dbENC' + convert(nvarchar(10),@BookId) + ' BK on TMP.OperationId=BK.num_doc ")
            SQL.AppendLine("where (TMP.OperationBookId='+convert(nvarchar(10),@BookId)+');'")
            SQL.AppendLine()
            ' ##DATOS is a global temporary table, so the statement run by sp_executesql can see
            ' it.
            SQL.AppendLine("exec sp_executesql @sql")
            SQL.AppendLine("end")
            SQL.AppendLine()
            ' This second fetch moves the cursor forward. Without it @@fetch_status would stay 0
            ' and the loop would not end.
            SQL.AppendLine("fetch #CURSOR into @BookId")
            SQL.AppendLine("end")
            SQL.AppendLine("close #CURSOR")
            SQL.AppendLine("deallocate #CURSOR")
            SQL.AppendLine()
            SQL.AppendLine("select *")
            SQL.AppendLine("from ##DATOS")
            SQL.AppendLine()
            SQL.AppendLine("drop table ##DATOS")

            Return SQL.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns invoices whose InvoiceDate falls between two dates. Issued invoices are gathered
    ''' from each monthly book in the range, received ones from the single received-invoices book.
    ''' </summary>
    Public Function GetComprobantesTable(FechaInicial As Date, FechaFinal As Date, Direccion As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Try
            Dim SQL, bookName As String
            Dim dt As DataTable
            Dim Result As DataTable
            Result = New DataTable
            Dim myDate As New Date
            ' Starting at day 1 of the start month makes the loop also include FechaFinal's month.
            ' Day 20 of one month to day 5 two months later yields three book names.
            myDate = New Date(FechaInicial.Year, FechaInicial.Month, 1)
            Dim periodos As String = String.Empty
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String

            ' A Direccion other than the two handled cases returns the empty DataTable created
            ' above.
            Select Case Direccion
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                    While myDate <= FechaFinal
                        ' Each period is quoted and comma-terminated, and the trailing comma is
                        ' cut just below. If FechaFinal is before the first of the start month,
                        ' periodos stays empty and Substring(0, -1) throws
                        ' ArgumentOutOfRangeException, which is rethrown.
                        periodos = periodos & String.Format("'{0}{1}{2}',", m_BookNamePrefix, myDate.Year.ToString("0000"), myDate.Month.ToString("00"))
                        myDate = myDate.AddMonths(1)
                    End While
                    periodos = periodos.Substring(0, periodos.Length - 1)
                    ' Keeps only active books whose description equals one of the generated period
                    ' names.
                    SQL = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (estatus='A') and (des_bloq in ({0}));", periodos)
                    dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                    ' If no book matches, Result stays the empty DataTable.
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        SQL = String.Empty
                        For Each fila As DataRow In dt.Rows
                            ' Here the header table name is formed as dbENC plus the book key
                            ' rather than through GetHeaderTableName.
                            bookName = String.Format("dbENC{0}", fila("cve_bloq").ToString)
                            ' The upper bound is FechaFinal plus one day, exclusive, so rows timed
                            ' any moment on the last day are included. Both bounds are sent as
                            ' yyyy-MM-dd text.
                            SQL &= String.Format("select * from {0} where (num_doc>0)and(InvoiceDate >= '{1}' and InvoiceDate < '{2}')", bookName, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"))
                            SQL += " union "
                        Next
                        ' Drops the final " union ", which is exactly seven characters.
                        SQL = SQL.Substring(0, SQL.Length - 7)
                        Result = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                    End If
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    ' Received invoices live in the one table registered for the book
                    ' eFact_ReceivedCFD.
                    TableName = oMaestra.GetHeaderTableName("eFact_ReceivedCFD")
                    SQL = String.Format("select * from {0} where (num_doc>0)and(InvoiceDate >= '{1}' and InvoiceDate < '{2}')", TableName, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"))
                    Result = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            End Select

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one month of rows from a book's header table, joined to the table of the book
    ''' "Estatus Pagado" on EstadoPagado = NUM_DOC to add its Nombre column.
    ''' </summary>
    Public Function GetComprobantesTable(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            Dim PaymentTable As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            Dim PaymentStateTable As String
            PaymentStateTable = oMaestra.GetHeaderTableName("Estatus Pagado")
            Dim PaidValues As String = String.Empty
            Dim PaidJoin As String = String.Empty
            Dim DepartamentoWhereCriteria As String = String.Empty
            ' Only for the received-invoices book, the query gains payment columns joined by UUID
            ' from another book's table and may exclude one operation type. For other books the
            ' three fragments stay empty, so the same template still forms valid SQL.
            If Book_Name = "eFact_ReceivedCFD" Then
                PaymentTable = oMaestra.GetHeaderTableName("eFact_SRecibidas09")
                PaidJoin = String.Format(" left outer join {0} PR on CR.UUID= PR.UUID", PaymentTable)
                PaidValues = ",PR.FormaDePago,PR.MetodoDePago "
                Dim oTipoComprobantesBAL As New CLS_TipoComprobanteBAL
                Dim oPagoRecibido As CLS_TipoComprobanteInfo
                oPagoRecibido = oTipoComprobantesBAL.GetTipoComprobanteByDescription("PAGOS RECIBIDOS")
                ' When no type is described as "PAGOS RECIBIDOS", no operation type is excluded.
                If oPagoRecibido IsNot Nothing Then
                    DepartamentoWhereCriteria = String.Format(" and CR.OperationType <> {0}", oPagoRecibido.Id)
                End If
            End If
            ' Foreign-currency columns divide by Paridad only when it exceeds 1, otherwise they
            ' are 0: Total 2000 with Paridad 20 gives Total_MonExt 100. UltimoUsuario falls back
            ' to USUARIO when ULTIMOUSR is NULL or empty, and Complementos is a constant false
            ' bit.
            SQL = String.Format("select CR.CVE_BLOQ, CR.NUM_DOC, CR.FHA_ALTA, CR.USUARIO,CR.ULTIMOUSR,CR.Email,CR.FolioSeries,CR.FolioNumber, CR.UUID,CR.InvoiceDate, CR.FechaTimbrado,CR.EmisorClave, CR.EmisorRFC, CR.EmisorName, CR.ReceptorRFC,CR.ReceptorName,CR.SubTotal,CR.Descuento,CR.IVA,CR.IvaRetenido,CR.IsrRetenido,CR.Total,CR.isSent,CR.isCancelled,CR.IsCancelledSAT, CR.NoControl,CR.CVE_BLOQ as BookId, CR.Moneda, CR.Paridad, CR.Departamento,CR.IsInZalrevik,CR.IsProgramado,CR.IsPaid,CR.PaidOn,CR.IsCancelledInZalrevik,EP.Nombre,CR.Sucursal,case when CR.paridad>1 then (CR.SubTotal/CR.paridad) else 0 end as [SubTotal_MonExt],case when CR.paridad>1 then (CR.IVA/CR.Paridad) else 0 end as [IVA_MonExt],case when CR.paridad>1 then (CR.Total/CR.Paridad) else 0 end as [Total_MonExt], case when isnull(CR.ULTIMOUSR ,'')='' then CR.USUARIO else CR.ULTIMOUSR end as UltimoUsuario,CR.Referencia, (cast(0 as bit)) as Complementos,CR.EstatusSat,CR.FechaActualizacionSat,CR.ListaNegra,CR.AgrupacionId,CR.ValInterna{0} from {1} CR {2}  left outer join {3} EP on CR.EstadoPagado= EP.NUM_DOC where (CR.num_doc>0)and(year(CR.InvoiceDate)={4} and month(CR.InvoiceDate)={5} {6})", PaidValues, TableName, PaidJoin, PaymentStateTable, Anio.ToString(), Mes.ToString, DepartamentoWhereCriteria)
            Dim result As DataTable
            result = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            Return result
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    Public Function GetComprobantesTable2(Book_Name As String, fini As String, ffin As String, usr As String) As DataTable
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            ' The voucher type is cut from the CFDXML text. The pattern TipoDeComprobante=" is 19
            ' characters, so removing its position plus 18 leaves text starting after the opening
            ' quote. SUBSTRING from 0 then keeps the characters before the next quote, so
            ' TipoDeComprobante="I" gives I. Type P rows are excluded and type T gets an empty
            ' MetodoPago. For versions 3.3 and 4.0 the payment value is cut after FORMAPAGO="
            ' instead of METODODEPAGO=", and ends before a quote followed by a space. ValInterna
            ' is inverted on output: NULL or '0' becomes 1, anything else 0.
            SQL = String.Format("SELECT NUM_DOC,FHA_ALTA,SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) AS TypeDescription,FolioSeries,FolioNumber,InvoiceDate,UUID,EmisorRFC,EmisorName,CASE WHEN SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) = 'T' THEN '' ELSE SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN 10 ELSE 13 END)),0, PATINDEX('%"" %',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 OR VERSION=4.0 THEN 10 ELSE 13 END)))) END AS MetodoPago ,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,Moneda,DocSap,MonSap,ImporteSap,CASE WHEN (ISNULL(ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna,EstatusSat,FechaActualizacionSat,FhaInicialXML,EstatusIniSat,ListaNegra,USUARIO,Version,CVE_BLOQ as BookId, Email, EmisorClave, Referencia, IsInZalrevik ,(cast(0 as bit)) as Complementos FROM {0} A where num_doc>0 and InvoiceDate>=CONVERT(DATETIME,'{1}',103) and InvoiceDate<=CONVERT(DATETIME,'{2}',103) and USUARIO = (CASE WHEN '{3}' = 'Todos' THEN USUARIO ELSE '{3}' END) and SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18),0,PATINDEX('%""%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=""%', A.CFDXML) - 18))) <> 'P' ORDER BY InvoiceDate ", TableName, Replace(fini, "'", "''"), Replace(ffin, "'", "''"), Replace(usr, "'", "''"))
            Dim result As DataTable
            result = SqlHelper.ExecuteDatatable(SQL, ConnectionString, 9999)
            Return result
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Toggles ValInterna: 1 becomes 0, and any other value, NULL included, becomes 1. True means
    ''' the statement ran, even if no row matched.
    ''' </summary>
    Public Function UpdateValInterna(Book_Name As String, Id As Integer) As Boolean
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            SQL = String.Format("UPDATE {0} SET ValInterna = (CASE WHEN ValInterna = 1 THEN 0 ELSE 1 END) where num_doc={1}", TableName, Id)
            SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets the three SAP fields on every row with the given UUID. The format indexes put UUID at
    ''' {1} and the SAP values at {2} to {4}.
    ''' </summary>
    Public Function UpdateSAP(Book_Name As String, UUID As String, DocSAP As String, MonSAP As String, ImporteSAP As String) As Boolean
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            SQL = String.Format("UPDATE {0} SET DocSAP = '{2}', MonSAP = '{3}', ImporteSAP = '{4}' where UUID='{1}'", TableName, Replace(UUID, "'", "''"), Replace(DocSAP, "'", "''"), Replace(MonSAP, "'", "''"), Replace(ImporteSAP, "'", "''"))
            SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Replaces the Observaciones text of one row, identified by num_doc.
    ''' </summary>
    Public Function UpdateComentario(Book_Name As String, Id As Integer, Comment As String) As Boolean
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            SQL = String.Format("UPDATE {0} SET Observaciones = '{1}' where num_doc={2}", TableName, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes the Comment argument into the Referencia column of one row, identified by num_doc.
    ''' </summary>
    Public Function UpdateReferencia(Book_Name As String, Id As Integer, Comment As String) As Boolean
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            SQL = String.Format("UPDATE {0} SET Referencia = '{1}' where num_doc={2}", TableName, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns one month of a book's header rows. When a Digital_Documentos table is registered,
    ''' the query text comes from GetSpecialQueryForDigitalizer with the table names, year and month
    ''' in that order.
    ''' </summary>
    Public Function GetComprobantesTableEx(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = ConnectionString
        Try
            Dim SQL As String
            Dim TableName As String
            TableName = oMaestra.GetHeaderTableName(Book_Name)
            Dim TableNameDigital As String
            TableNameDigital = oMaestra.GetHeaderTableName("Digital_Documentos")
            ' VB string equality treats Nothing as equal to String.Empty, so a lookup returning
            ' either one takes the plain query.
            If (TableNameDigital = String.Empty) Then
                SQL = String.Format("select CVE_BLOQ, NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,EmisorClave, EmisorRFC, EmisorName, ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled, NoControl,CVE_BLOQ as BookId, Moneda, Paridad from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", TableName, Anio.ToString(), Mes.ToString)
            Else
                Dim params() As String = {TableName, TableNameDigital, Anio.ToString, Mes.ToString}
                SQL = GetSpecialQueryForDigitalizer(params)
            End If
            Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns every column of a month's issued-invoice rows plus BookId. The "0#" format pads the
    ''' month to two digits, giving the same book name as the PadLeft form above.
    ''' </summary>
    Public Function GetComprobantesEmitidosByMesTable(Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim SQL As String
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = ConnectionString
            Dim TableName As String
            ' Format(Anio, "####") writes the year with no padding, so the name matches the other
            ' builders only for four-digit years.
            TableName = oMaestra.GetHeaderTableName(m_BookNamePrefix & Format(Anio, "####") & Format(Mes, "0#"))
            SQL = String.Format("select *,CVE_BLOQ as BookId from {0} where (num_doc>0);", TableName)
            Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

End Class
