' Reads invoice headers that are spread over several books: rows of dbCONF_BLOQ whose des_bloq
' starts with m_BookNamePrefix, each mapped to its own header table by
' CLS_MAESTRA.GetHeaderTableName. Most methods follow the same steps. They select the book rows,
' resolve each book's header table, append one SELECT per table joined by UNION, and run the
' combined text once. Every value and name is placed into the SQL by String.Format.
' ConnectionString is passed on to each CLS_MAESTRA instance so the name lookups reach the same
' database as the final query.
Option Explicit On
Option Infer Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.data.SqlClient
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Returns the full header listing for every active book with the given prefix, merged into one
    ''' table and sorted newest first.
    ''' </summary>
    Public Function GetAllComprobantesTable() As DataTable
        Try
            Dim sSql As String
            Dim dtBooks As DataTable

            sSql = String.Format("select cve_bloq,des_bloq from {0} where (des_bloq like '{1}%') and estatus = 'A'", _
                                 "dbCONF_BLOQ", m_BookNamePrefix)

            ' Only the book key (cve_bloq) is used below. des_bloq is fetched but not read.
            dtBooks = SqlHelper.ExecuteDatatable(sSql, ConnectionString)

            sSql = ""
            Dim sUnion As String
            sUnion = "UNION"
            Dim iTotalBooks As Integer, iBook As Integer
            iTotalBooks = dtBooks.Rows.Count
            iBook = 1

            Dim BookId As Integer, HeaderTableName As String

            Dim oMaestraDAO As New CLS_MAESTRA
            oMaestraDAO.ConnectionString = ConnectionString
            ' Each pass adds one SELECT for one book's header table. The column list is fixed, so
            ' every header table must have all of these columns for the UNION to run.
            For Each drBook As DataRow In dtBooks.Rows 'Para obtener el nombre de la tabla
                BookId = drBook("cve_bloq")
                HeaderTableName = oMaestraDAO.GetHeaderTableName(BookId)
                sSql = sSql & String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID," & _
                                            "InvoiceDate, FechaTimbrado," & _
                                            "ReceptorRFC,ReceptorName," & _
                                            "SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total," & _
                                            "isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, " & _
                                            "Moneda, Paridad, ClaveCliente, Departamento " & _
                                            "FROM {0} WHERE (num_doc>0)", _
                                            HeaderTableName)
                ' UNION goes after every SELECT except the last one. With 3 books, iBook 1 and 2
                ' append it and iBook 3 does not, which gives "A UNION B UNION C". Plain UNION
                ' also drops rows that are identical across books.
                sSql = sSql & IIf(iTotalBooks > iBook, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                iBook = iBook + 1
            Next
            ' ORDER BY applies to the whole union result, not to the last SELECT only. If no book
            ' rows come back, the statement holds only this clause.
            sSql = sSql & vbCrLf & Space(1) & "ORDER BY InvoiceDate DESC"

            Return SqlHelper.ExecuteDatatable(sSql, ConnectionString)
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, but the stack trace now starts at this
            ' method.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lists the UUID and cancellation time of every cancelled header that has a non-empty UUID,
    ''' across all active books with the prefix. The rows are not sorted.
    ''' </summary>
    Public Function GetAllUUIDCancelled() As DataTable
        Try
            Dim sSql As String
            Dim dtBooks As DataTable

            sSql = String.Format("select cve_bloq,des_bloq from {0} where (des_bloq like '{1}%') and estatus = 'A'", _
                                 "dbCONF_BLOQ", m_BookNamePrefix)

            dtBooks = SqlHelper.ExecuteDatatable(sSql, ConnectionString)

            sSql = ""
            Dim sUnion As String
            sUnion = "UNION"
            Dim iTotalBooks As Integer, iBook As Integer
            iTotalBooks = dtBooks.Rows.Count
            iBook = 1

            Dim BookId As Integer, HeaderTableName As String

            Dim oMaestraDAO As New CLS_MAESTRA
            oMaestraDAO.ConnectionString = ConnectionString
            For Each drBook As DataRow In dtBooks.Rows
                BookId = drBook("cve_bloq")
                HeaderTableName = oMaestraDAO.GetHeaderTableName(BookId)
                sSql = sSql & String.Format("select UUID, CancelledOn FROM {0} WHERE (num_doc>0) " & _
                                            " AND IsCancelled = 1 AND UUID IS NOT NULL AND UUID <> '' ", _
                                            HeaderTableName)
                sSql = sSql & IIf(iTotalBooks > iBook, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                iBook = iBook + 1
            Next
            Return SqlHelper.ExecuteDatatable(sSql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns folio series, number and invoice date for headers dated after InitialDate. It
    ''' searches the book for InitialDate's month and every active book whose key is at or above
    ''' that book's key.
    ''' </summary>
    Public Function GetComprobantesbyFecha(ByVal InitialDate As Date) As DataTable
        Try
            Dim sSql As String
            Dim dtBooks As DataTable

            ' The month uses format "##", which has no zero placeholder, so month 3 becomes "3"
            ' and month 11 becomes "11". The book name looked up is therefore prefix + year +
            ' unpadded month.
            sSql = String.Format("select cve_bloq from {0} where (des_bloq = '{1}{2}{3}')", _
                  "dbCONF_BLOQ", m_BookNamePrefix, InitialDate.Year, InitialDate.Month.ToString("##"))
            Dim IniBookId As Integer
            ' The inherited ExecuteScalar returns the key of that single book. The next query
            ' treats it as a lower bound on cve_bloq.
            IniBookId = ExecuteScalar(sSql, Nothing, Nothing)

            sSql = String.Format("select cve_bloq,des_bloq from {0} where (des_bloq like '{1}%') and estatus = 'A' and CVE_BLOQ >= {2}", _
                                 "dbCONF_BLOQ", m_BookNamePrefix, IniBookId)

            dtBooks = SqlHelper.ExecuteDatatable(sSql, ConnectionString)

            sSql = ""
            Dim sUnion As String
            sUnion = "UNION"
            Dim iTotalBooks As Integer, iBook As Integer
            iTotalBooks = dtBooks.Rows.Count
            iBook = 1

            Dim BookId As Integer, HeaderTableName As String

            Dim oMaestraDAO As New CLS_MAESTRA
            oMaestraDAO.ConnectionString = ConnectionString
            For Each drBook As DataRow In dtBooks.Rows
                BookId = drBook("cve_bloq")
                HeaderTableName = oMaestraDAO.GetHeaderTableName(BookId)

                ' The comparison is strict, so invoices stamped exactly at InitialDate are left
                ' out. The date is passed as ISO 8601 text, read the same under any date format.
                sSql = sSql & String.Format("select FolioSeries,FolioNumber,InvoiceDate " & _
                                            "from {0} where (num_doc>0)and({1}>'{2}')", _
                                            HeaderTableName, _
                                            "InvoiceDate", _
                                            InitialDate.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                sSql = sSql & IIf(iTotalBooks > iBook, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                iBook = iBook + 1
            Next

            Return SqlHelper.ExecuteDatatable(sSql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Builds a report for one year and month. It limits the search to the book named prefix + year
    ''' + two-digit month, then also filters rows by the year and month of InvoiceDate.
    ''' </summary>
    Public Function GetComprobantesToReportTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            Dim sSql As String
            Dim dtBooks As DataTable
            ' Format with "0#" pads to at least two digits: 5 gives "05" and 12 stays "12". A
            ' four-digit year is left as it is.
            Dim sYear As String = Format(Anio, "0#")
            Dim sMonth As String = Format(Mes, "0#")
            Dim filter As String = m_BookNamePrefix & sYear & sMonth
            filter = String.Format("where (des_bloq='{0}')", filter)

            sSql = String.Format("select cve_bloq,des_bloq from {0} {1}", "dbCONF_BLOQ", filter)
            ' This method calls the inherited ExecuteDatatable with two Nothing arguments rather
            ' than SqlHelper with ConnectionString, and it does so again for the final query.
            dtBooks = ExecuteDatatable(sSql, Nothing, Nothing)

            sSql = ""
            Dim sUnion As String
            sUnion = "UNION"
            Dim iTotalBooks As Integer, iBook As Integer
            iTotalBooks = dtBooks.Rows.Count
            iBook = 1

            Dim BookId As Integer, HeaderTableName As String

            Dim oMaestraDAO As New CLS_MAESTRA
            oMaestraDAO.ConnectionString = ConnectionString
            For Each drBook As DataRow In dtBooks.Rows
                BookId = drBook("cve_bloq")
                HeaderTableName = oMaestraDAO.GetHeaderTableName(BookId)

                sSql = sSql & String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, " & _
                                            "FechaTimbrado,FolioApprovalYear,FolioApprovalNumber," & _
                                            "InvoiceDate,ReceptorRFC,ReceptorName," & _
                                            "SubTotal,Descuento,IVA,Total,isSent,isCancelled, CancelledOn, NoControl, OperationType," & _
                                            "Pedimento,FhaPedimento,Aduana," & _
                                            "CVE_BLOQ as BookId, Moneda, Paridad, Departamento " & _
                                            "from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", _
                                            HeaderTableName, Anio.ToString, Mes.ToString)
                sSql = sSql & IIf(iTotalBooks > iBook, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                iBook = iBook + 1
            Next
            Return ExecuteDatatable(sSql, Nothing, Nothing)

        Catch ex As Exception
            ' The new exception carries only the method name and the original message. The
            ' original exception is not attached as an inner exception, so its type and stack
            ' trace are lost to callers.
            Dim sMessage As String = String.Format("CLS_ComprobanteDAO.GetComprobantesToReportTable: {0}", ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function


    Public Function GetComprobanteTableSchema() As DataTable
        ' The schema comes from the base class, keyed by the book name prefix.
        Return GetHeaderTableSchema(m_BookNamePrefix)
    End Function

    ''' <summary>
    ''' Lists each active prefixed book with its header (tab_enc) and detail (tab_det) table names.
    ''' The left outer join keeps books that have no dbMaestra row, with nulls in those two columns.
    ''' </summary>
    Public Function GetComprobantesTables() As DataTable
        Dim stsql As New StringBuilder
        Try
            stsql.AppendFormat("select maestra.tab_enc, maestra.tab_det,configuracion.cve_bloq,configuracion.des_bloq from dbCONF_BLOQ configuracion {0}", vbCrLf)
            stsql.AppendFormat("left outer join dbMaestra maestra {0}", vbCrLf)
            stsql.AppendFormat("on configuracion.cve_bloq = maestra.Cve_Bloq {0}", vbCrLf)
            stsql.AppendFormat("where (des_bloq like '{0}%') and estatus = 'A';", m_BookNamePrefix)

            Return ExecuteDatatable(stsql.ToString, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetComprobantesNoEnviadosConcentradorTable(ByVal anio As Integer, ByVal mes As Integer) As DataTable
        ' The concentrator configuration is loaded before the Try block. Its claveSucursal value
        ' is stamped on every returned row.
        Dim oConcentradorBAL As New CLS_ConcentradorBAL
        Dim oconInfo As CLS_ConcentradorInfo = oConcentradorBAL.LoadGeneralConfiguracion()

        Try
            Dim sSql As String
            Dim dtBooks As DataTable
            Dim sYear As String = Format(anio, "0#")
            Dim sMonth As String = Format(mes, "0#")
            Dim filter As String = m_BookNamePrefix & sYear & sMonth
            ' Matches two books: one named exactly the prefix, and one named prefix + year +
            ' two-digit month. {0} takes the bare prefix, while {1} takes the already combined
            ' filter value.
            filter = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, filter)

            sSql = String.Format("select cve_bloq,des_bloq from {0} {1}", "dbCONF_BLOQ", filter)
            dtBooks = SqlHelper.ExecuteDatatable(sSql, ConnectionString)

            sSql = ""
            Dim sUnion As String
            sUnion = "UNION"
            Dim iTotalBooks As Integer, iBook As Integer
            iTotalBooks = dtBooks.Rows.Count
            iBook = 1

            Dim BookId As Integer, HeaderTableName As String

            Dim oMaestraDAO As New CLS_MAESTRA
            oMaestraDAO.ConnectionString = ConnectionString
            For Each drBook As DataRow In dtBooks.Rows
                BookId = drBook("cve_bloq")
                HeaderTableName = oMaestraDAO.GetHeaderTableName(BookId)

                ' Each SELECT adds a constant claveSucursal column in front of all header columns.
                ' It keeps rows whose SendToHub is 0 or null, meaning not yet sent. Because SELECT
                ' * is used, both header tables need the same column layout for UNION to combine
                ' them.
                sSql = sSql & String.Format("select '{0}' [{1}], * from {2} " &
                                            "where (num_doc > 0) and (({3} = 0) or ({3} is null))",
                                            oconInfo.claveSucursal, "claveSucursal".ToString, HeaderTableName, "SendToHub".ToString)
                sSql = sSql & IIf(iTotalBooks > iBook, String.Format("{0} {1} {0}", vbCrLf, sUnion), "")
                iBook = iBook + 1
            Next
            Return SqlHelper.ExecuteDatatable(sSql, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks up one value from a book's header table. It returns column Descripcion from the first
    ''' row with num_doc &gt; 0 whose column Clave equals FiltroValor, or "" when nothing matches.
    ''' </summary>
    Public Function ReplaceByDescripcion(ByVal BookName As String, ByVal Clave As String, ByVal Descripcion As String, ByVal FiltroValor As String) As String
        Dim mDAO As New CLS_MAESTRA
        mDAO.ConnectionString = ConnectionString
        ' This overload resolves the header table from the book name, where the other methods use
        ' a numeric book key.
        Dim HeaderTableName As String = mDAO.GetHeaderTableName(BookName)
        Dim table As DataTable
        ' Only FiltroValor is escaped: a Nothing value becomes "" and single quotes are doubled.
        ' Clave and Descripcion are inserted into the SQL as bare column names, and no ORDER BY is
        ' given, so when several rows match, which one comes first is up to the database.
        table = SqlHelper.ExecuteDatatable(String.Format("select {2} from {0} where num_doc>0 and {1} = '{3}';", HeaderTableName, Clave, Descripcion, If(FiltroValor, "").Replace("'", "''")), ConnectionString)
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            Return table.Rows(0)(Descripcion).ToString
        Else
            Return ""
        End If
    End Function

End Class
