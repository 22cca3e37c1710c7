' Finds invoice header records stored in per-month book tables and maps the first matching row to
' a CLS_ComprobanteInfo through GetComprobante(DataRow). There are two lookup paths. The scanning
' methods read the active books from dbconf_bloq joined to dbmaestra, build one SELECT per header
' table and join them with UNION ALL. The book-specific methods compute or receive a single book
' name and resolve its header table, mostly through CLS_MAESTRA. Every query requires num_doc > 0,
' string values go into the SQL text as literals with single quotes doubled, and most methods
' rethrow any failure as a new exception prefixed with a class-and-method label.
Imports LORVAVEX.MINETRA.CoreFoundation.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Core.SystemGlobals
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Importacion
Imports LORVAVEX.PROCNASA.Core
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Scans every active eFact_Cfds book for a non-cancelled invoice whose NoControl and
    ''' FolioSeries both match, returning the first row found or Nothing. Only NoControl is checked
    ''' for Nothing, so a Nothing SerieName fails at Trim and surfaces as the wrapped exception.
    ''' SerieName is trimmed but NoControl is not, so any surrounding spaces in NoControl must also
    ''' be in the stored value.
    ''' </summary>
    Public Function GetComprobanteByNoControl(ByVal SerieName As String, ByVal NoControl As String) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If NoControl IsNot Nothing Then
                ' Lists each active book whose description starts with eFact_Cfds, together with
                ' its header table. The left outer join keeps books that have no dbmaestra entry;
                ' for those, tab_enc comes back null. In LIKE the underscore also matches any one
                ' character.
                Dim sConsulta As String = "select b.des_bloq, m.tab_enc " & _
                                          "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                          "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " & _
                                          "order by b.cve_bloq desc"
                Dim dtTablasEncabezado As DataTable = SqlHelper.ExecuteDatatable(sConsulta, Me.ConnectionString)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        ' DBNull.ToString yields an empty string, so books without a header table
                        ' are skipped instead of producing a SELECT with no table name.
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            ' The separator goes before every branch except the first, so three
                            ' tables give SELECT, union all, SELECT, union all, SELECT. Each
                            ' branch takes its column list from GetComprobanteFieldList(False),
                            ' and UNION ALL needs all branches to yield the same number of
                            ' columns.
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            ' Doubling quotes turns a value such as A'B into A''B, which keeps it
                            ' inside the literal. Among the queries here, only this one filters on
                            ' iscancelled = 0, so cancelled invoices are never returned by this
                            ' lookup.
                            sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0 and iscancelled = 0", _
                                                            GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "NoControl", Replace(NoControl, "'", "''"), "FolioSeries", Replace(SerieName.Trim, "'", "''")))
                        End If
                    Next
                End If

                ' If no active book has a header table, the builder stays empty. In that case the
                ' second query is not run and Nothing is returned.
                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        ' Only the first row is mapped; any further matches from other books are
                        ' ignored.
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                ' The handler below catches this throw too, so callers see it with the method
                ' prefix added.
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            ' The new exception carries only the caught exception's message text, after it has
            ' been written to the console.
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByNoControl: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Looks in the single book for the month of Fecha for a row matching FolioSeries and
    ''' FolioNumber, and does not exclude cancelled invoices. Only SerieName is checked for Nothing.
    ''' Errors are labelled GetComprobanteBySerieFolio rather than with this method's name, which
    ''' matters when searching logs.
    ''' </summary>
    Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing Then
                ' Builds the exact book description from Fecha. Month 7 is padded to "07", so any
                ' day of July selects eFact_Cfds followed by the four-digit year and 07. Equality
                ' normally finds at most one book, but the union loop below still handles several.
                Dim sConsulta As String = String.Format("select b.des_bloq, m.tab_enc " & _
                                                        "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                                        "where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' " & _
                                                        "order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                Dim dtTablasEncabezado As DataTable = SqlHelper.ExecuteDatatable(sConsulta, Me.ConnectionString)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            ' isnull(FolioSeries, '') lets an empty SerieName match rows whose
                            ' series is null. FolioNumber is converted to nvarchar with null
                            ' treated as 0, so the comparison is textual: a FolioNumber of "0"
                            ' matches null folios, and "00012" does not match a stored numeric 12.
                            sQuery.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", _
                                                            GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "FolioSeries", Replace(SerieName, "'", "''"), "FolioNumber", Replace(FolioNumber, "'", "''")))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Looks up one invoice by series and folio in the book for the month of Fechafacturacion, or
    ''' of ComprobanteInfo.InvoiceDate when that argument is omitted. The returned object gets
    ''' ComprobanteBookId from the input, not from the row; when nothing matches, Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
        Try
            Dim Consulta As String
            Dim Comprobante As CLS_ComprobanteInfo = Nothing
            Dim dtComprobante As DataTable
            Dim rdComprobante As DataRow

            Dim sAnio As String
            Dim sMes As String

            ' An omitted Date parameter holds Nothing, which for Date is Date.MinValue, so this
            ' comparison detects the omitted case. Explicitly passing Date.MinValue also falls
            ' back to InvoiceDate.
            If Fechafacturacion <> Nothing Then
                ' The "0#" format pads to at least two digits, so a four-digit year stays
                ' unchanged. The month is padded by hand: month 3 becomes "03" and month 11 stays
                ' "11".
                sAnio = Format(Fechafacturacion.Year, "0#")
                sMes = CType(IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString), String)
            Else
                sAnio = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                sMes = CType(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString), String)
            End If

            ' The same composed name is passed to both CLS_Conf_Bloq and CLS_MAESTRA, so it has to
            ' match the name under which the month's book is registered.
            Dim sBookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, sAnio, sMes)

            Dim objConf As New CLS_Conf_Bloq
            objConf.ConnectionString = ConnectionString
            Dim iBookId As Int32 = objConf.GetBookId(sBookName)

            Dim objMaestra As New CLS_MAESTRA
            objMaestra.ConnectionString = ConnectionString
            ' The resolved header table name goes into the query text unquoted, as the table to
            ' select from.
            Dim sHeaderTableName As String = objMaestra.GetHeaderTableName(sBookName)

            ' top 1 limits the read to one row. FolioNumber is converted with ToString, so a
            ' Nothing FolioNumber fails here and is reported through the wrapped exception.
            ' FolioSeries goes through Convert.ToString, which does not throw on Nothing.
            Consulta = String.Format("select top 1 * from {0} where num_doc > 0 and (ISNULL(FolioSeries, '')='{1}') and(FolioNumber='{2}')", sHeaderTableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"))
            dtComprobante = SqlHelper.ExecuteDatatable(Consulta, Me.ConnectionString)

            If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                rdComprobante = dtComprobante.Rows.Item(0)
                Comprobante = GetComprobante(rdComprobante)
                Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return Comprobante

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Follows the same single-book path as GetComprobanteBySerieFolio, always taking the month
    ''' from InvoiceDate and matching on UUID. There is no top 1, but only the first row is mapped.
    ''' Because of the ISNULL, an empty input UUID matches stored rows whose UUID is null.
    ''' </summary>
    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Try
            Dim Consulta As String
            Dim Comprobante As CLS_ComprobanteInfo = Nothing
            Dim dtComprobante As DataTable
            Dim rdComprobante As DataRow

            Dim sAnio As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim sMes As String = CType(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString), String)

            Dim sBookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, sAnio, sMes)

            Dim objConf As New CLS_Conf_Bloq
            objConf.ConnectionString = ConnectionString
            Dim iBookId As Int32 = objConf.GetBookId(sBookName)

            Dim objMaestra As New CLS_MAESTRA
            objMaestra.ConnectionString = ConnectionString
            Dim sHeaderTableName As String = objMaestra.GetHeaderTableName(sBookName)

            Consulta = String.Format("select * from {0} where(num_doc>0)and(ISNULL(UUID, '')='{1}')", sHeaderTableName, Replace(Convert.ToString(ComprobanteInfo.UUID), "'", "''"))
            dtComprobante = SqlHelper.ExecuteDatatable(Consulta, Me.ConnectionString)

            If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                rdComprobante = dtComprobante.Rows.Item(0)
                Comprobante = GetComprobante(rdComprobante)
                Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return Comprobante

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Searches every active eFact_Cfds book for the UUID, for callers that do not know the invoice
    ''' month. An empty or Nothing UUID raises the wrapped parameter error instead of being searched
    ''' for.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim sConsulta As String = "select b.des_bloq, m.tab_enc " & _
                                          "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                          "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " & _
                                          "order by b.cve_bloq desc"
                Dim dtTablasEncabezado As DataTable = SqlHelper.ExecuteDatatable(sConsulta, Me.ConnectionString)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            ' UUID is compared with plain equality, so rows whose stored UUID is
                            ' null never match. GetComprobanteByUUID uses the ISNULL form instead.
                            sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString, 600)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Finds an invoice by num_doc across every active book. OpID is placed in the query as a
    ''' quoted literal and compared with num_doc. Because num_doc &gt; 0 is also required, an OpID
    ''' of 0 or below never matches.
    ''' </summary>
    Public Function GetComprobantebyOPID(ByVal OpID As String) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(OpID) Then
                Dim sConsulta As String = "select b.des_bloq, m.tab_enc " & _
                                          "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                          "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " & _
                                          "order by b.cve_bloq desc"
                Dim dtTablasEncabezado As DataTable = SqlHelper.ExecuteDatatable(sConsulta, Me.ConnectionString)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "num_doc", Replace(OpID, "'", "''")))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString, 600)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobantebyOPID: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Performs the same all-book UUID search as the single-argument overload. Here both the book
    ''' list and the data query run through the supplied CLS_SqlCommandWithTransaction, not through
    ''' SqlHelper with ConnectionString. A Nothing Transaction fails at the first query and is
    ''' reported through the wrapped exception.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim sConsulta As String = "select b.des_bloq, m.tab_enc " & _
                                          "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                          "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " & _
                                          "order by b.cve_bloq desc"
                Dim dtTablasEncabezado As DataTable = Transaction.ExecuteDatable(sConsulta)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = Transaction.ExecuteDatable(sQuery.ToString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Looks for the UUID in one named book only, so both arguments must be non-empty. The header
    ''' table comes from CLS_MAESTRA using this class's ConnectionString.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String, ByVal BookName As String) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) AndAlso Not String.IsNullOrEmpty(BookName) Then
                Dim oMaestra As New CLS_MAESTRA
                oMaestra.ConnectionString = Me.ConnectionString
                Dim sHeaderTable As String = oMaestra.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(sHeaderTable) Then
                    Dim sQuery As New StringBuilder
                    sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), sHeaderTable, "UUID", Replace(UUID, "'", "''")))
                    Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                Else
                    ' A book with no header table raises its own message, which the handler below
                    ' then prefixes with the method label.
                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}.", BookName))
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Runs the series-and-folio lookup against a remote database: the book id, the header table
    ''' and the invoice query all use RemoteConnStr through the MOD_Funciones helpers. Only rows
    ''' with SendToHub equal to 'False' and the same codeProject as the input are considered. Errors
    ''' carry the GetComprobanteBySerieFolio label.
    ''' </summary>
    Public Function GetComprobanteBySerieFolioConcentrador(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal LocalConnStr As String, ByVal RemoteConnStr As String) As CLS_ComprobanteInfo
        Try
            Dim Consulta As String
            Dim Comprobante As CLS_ComprobanteInfo = Nothing
            Dim dtComprobante As DataTable
            Dim rdComprobante As DataRow

            Dim sAnio As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim sMes As String = CType(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString), String)

            Dim sBookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, sAnio, sMes)

            Dim iBookID As Integer = MOD_Funciones.GetBookIdConcentrador(sBookName, RemoteConnStr)
            ' Here the header table is resolved from the book id, while the local methods resolve
            ' it from the book name.
            Dim sHeaderTableName As String = MOD_Funciones.GetHeaderTableNameConcentrador(iBookID, RemoteConnStr)


            Consulta = String.Format("select * from {0} where(num_doc>0)and(ISNULL(FolioSeries, '')='{1}')and(FolioNumber='{2}')and(SendToHub='False')and(codeProject='{3}')", sHeaderTableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"), Replace(Convert.ToString(ComprobanteInfo.codeProject), "'", "''"))
            dtComprobante = SqlHelper.ExecuteDatatable(Consulta, RemoteConnStr)

            If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                rdComprobante = dtComprobante.Rows.Item(0)
                Comprobante = GetComprobante(rdComprobante)
                Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return Comprobante

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Looks up an invoice by series, folio and issuer RFC in the book named by the caller. A
    ''' Nothing FolioNumber is rejected before any query runs and then wrapped like every other
    ''' error.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            If ComprobanteInfo.FolioNumber Is Nothing Then
                Throw New Exception("No recibí el numero de folio de la factura.")
            Else
                Dim dtComprobante As DataTable
                Dim rdComprobante As DataRow
                Dim nBookId As Int32
                Dim sTableName As String

                Dim objConf As New CLS_Conf_Bloq
                objConf.ConnectionString = ConnectionString
                nBookId = objConf.GetBookId(Book_Name)

                Dim objMaestra As New CLS_MAESTRA
                objMaestra.ConnectionString = ConnectionString
                sTableName = objMaestra.GetHeaderTableName(Book_Name)

                ' Adding EmisorRFC separates invoices from different issuers that share a series
                ' and folio in the same book.
                Dim Consulta As String = String.Format("select * from {0} where(num_doc>0)and(isnull(FolioSeries,'')='{1}')and(FolioNumber='{2}')and(EmisorRFC='{3}')", sTableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"), Replace(Convert.ToString(ComprobanteInfo.EmisorRFC), "'", "''"))
                ' This runs through the ExecuteDatatable that the class inherits, not through
                ' SqlHelper.
                dtComprobante = ExecuteDatatable(Consulta, Nothing, Nothing)

                If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                    rdComprobante = dtComprobante.Rows.Item(0)
                    Comprobante = GetComprobante(rdComprobante)
                    Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
            End If

            Return Comprobante

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Creates a CLS_SqlCommandWithTransaction on ConnectionString for a single lookup. The Using
    ''' block disposes it when the call returns or throws.
    ''' </summary>
    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Using SqlCmd As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Return Me.GetComprobanteByUuidFecha(UUID, Fecha, SqlCmd)
        End Using
    End Function

    ''' <summary>
    ''' Searches only the book for the month of Fecha, through the supplied command object, matching
    ''' UUID with plain equality. An empty UUID raises the wrapped parameter error.
    ''' </summary>
    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim oComprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                ' With no % in the pattern, LIKE matches only eFact_Cfds followed by the
                ' four-digit year and the two-digit month. The underscore still matches any one
                ' character.
                Dim sConsulta As String = String.Format("select b.des_bloq, m.tab_enc " & _
                                                        "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                                        "where b.des_bloq like 'eFact_Cfds{0}{1}' and b.estatus = 'A' " & _
                                                        "order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                Dim dtTablasEncabezado As DataTable = Transaction.ExecuteDatable(sConsulta)
                Dim sQuery As New StringBuilder
                If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
                    For Each Fila As DataRow In dtTablasEncabezado.Rows
                        If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                            sQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), Fila("tab_enc").ToString.Trim(), "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then
                    Dim dtComprobantes As DataTable = Transaction.ExecuteDatable(sQuery.ToString)
                    If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                        oComprobante = Me.GetComprobante(dtComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(String.Format("No recibí los parámetros necesarios para ejecutar esta función"))
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByUuidFecha: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
        Return oComprobante
    End Function

    ''' <summary>
    ''' Looks up an invoice by UUID and issuer RFC in a book named by the caller, using the
    ''' inherited ExecuteDatatable. Unlike the single-argument GetComprobanteByUUID, it compares
    ''' UUID without ISNULL, so a null stored UUID never matches.
    ''' </summary>
    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            Dim dtComprobante As DataTable
            Dim rdComprobante As DataRow
            Dim nBookId As Int32
            Dim sTableName As String

            Dim objConf As New CLS_Conf_Bloq
            objConf.ConnectionString = ConnectionString
            nBookId = objConf.GetBookId(Book_Name)

            Dim objMaestra As New CLS_MAESTRA
            objMaestra.ConnectionString = ConnectionString
            sTableName = objMaestra.GetHeaderTableName(Book_Name)

            Dim Consulta As String = String.Format("select * from {0} where(num_doc>0)and(UUID='{1}')and(EmisorRFC='{2}')", sTableName, Replace(Convert.ToString(ComprobanteInfo.UUID), "'", "''"), Replace(Convert.ToString(ComprobanteInfo.EmisorRFC), "'", "''"))

            dtComprobante = ExecuteDatatable(Consulta, Nothing, Nothing)

            If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                rdComprobante = dtComprobante.Rows.Item(0)
                Comprobante = GetComprobante(rdComprobante)
                Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return Comprobante

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists the invoices from every active book dated on or before FechaCorte's day as one
    ''' DataTable with renamed columns. There is no exception handling here, so failures reach the
    ''' caller unwrapped.
    ''' </summary>
    Public Function GetComprobantesHastaLaFecha(ByVal FechaCorte As Date) As DataTable
        Dim sConsulta As String = "select b.des_bloq, m.tab_enc " & _
                                  "from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " & _
                                  "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " & _
                                  "order by b.cve_bloq desc"
        Dim dtTablasEncabezado As DataTable = SqlHelper.ExecuteDatatable(sConsulta, Me.ConnectionString)
        Dim sQuery As New StringBuilder()
        If dtTablasEncabezado IsNot Nothing AndAlso dtTablasEncabezado.Rows.Count > 0 Then
            For Each Fila As DataRow In dtTablasEncabezado.Rows
                If Not String.IsNullOrEmpty(Fila("tab_enc").ToString) Then
                    If Not String.IsNullOrEmpty(sQuery.ToString.Trim) Then sQuery.AppendLine("union all ")
                    ' The Fecha, Serie, Folio, EstaCancelado, RFC, RazonSocial, Total and UUID
                    ' aliases are the column names callers of this table read. Cancelled invoices
                    ' are included and only flagged in EstaCancelado. dateadd(dd, datediff(dd, 0,
                    ' invoicedate), 0) drops the time of day, so invoices issued at any hour of
                    ' the cutoff day are included. The cutoff is sent as an ISO 8601 literal
                    ' (yyyy-MM-ddTHH:mm:ss), which SQL Server reads the same under any DATEFORMAT.
                    sQuery.AppendLine(String.Format("select InvoiceDate as Fecha, FolioSeries as Serie, FolioNumber as Folio, IsCancelled as EstaCancelado, ReceptorRFC as RFC, ReceptorName as RazonSocial, Total, UUID from {0} where dateadd(dd, datediff(dd, 0, invoicedate), 0) <= '{1}' and num_doc > 0", Fila("tab_enc").ToString.Trim(), FechaCorte.Date.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
                End If
            Next
        End If

        ' When no book has a header table, the method returns Nothing rather than an empty
        ' DataTable, so callers must check for Nothing.
        Dim dt As DataTable = Nothing
        If Not sQuery.ToString.Trim = String.Empty Then
            dt = SqlHelper.ExecuteDatatable(sQuery.ToString, Me.ConnectionString)
        End If
        Return dt
    End Function

End Class
