' Looks up invoice header records in the monthly ledger tables and turns the first matching row
' into a CLS_ComprobanteInfo through GetComprobante(DataRow). Most lookups follow one of two
' paths. One path reads the active ledgers whose description matches 'eFact_Cfds…' from
' dbconf_bloq, left-joined to dbmaestra. It builds one select per header table, joins them with
' UNION ALL and runs the result. The other path builds a single ledger name from m_BookNamePrefix
' plus the year and a two-digit month, then resolves that ledger's header table through
' CLS_MAESTRA. Values are spliced into the SQL text with single quotes doubled. Failures are
' rethrown as a new Exception whose message carries the method name as a prefix.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.SECURITY.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.SECURITY.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text
Imports LORVAVEX.Logic
Imports LORVAVEX.Data
Imports LORVAVEX.Utils

Imports ClosedXML.Excel
Imports LORVAVEX.Logic.String

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject



    ''' <summary>
    ''' Searches every active ledger for a record that is not cancelled and matches both NoControl
    ''' and the trimmed series. It returns the first row of the combined result, or Nothing if no
    ''' row matches. Only NoControl is checked up front. A Nothing SerieName makes the Trim call
    ''' throw, and the caller sees that as the wrapped exception.
    ''' </summary>
    Public Function GetComprobanteByNoControl(ByVal SerieName As String, ByVal NoControl As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If NoControl IsNot Nothing Then
                ' The left outer join keeps ledgers that have no dbmaestra entry. Those rows come
                ' back with a null tab_enc, and the loop below skips them. In LIKE, the underscore
                ' matches any single character.
                Dim dt_Libros As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        ' A DBNull tab_enc turns into an empty string through ToString, so this
                        ' test skips both null and empty table names.
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            ' "union all" is added only when the builder already holds a select,
                            ' so it appears between branches and never at the start. For example,
                            ' tables A, B and C produce "select…A union all select…B union all
                            ' select…C".
                            If Not String.IsNullOrEmpty(cmd.ToString().Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            ' Every branch uses the same GetComprobanteFieldList(False) column
                            ' list, which UNION ALL needs so that all branches line up. The
                            ' num_doc > 0 and iscancelled = 0 conditions keep only live documents.
                            cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0 and iscancelled = 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "NoControl", Replace(NoControl, "'", "''"), "FolioSeries", Replace(SerieName.Trim(), "'", "''")))
                        End If
                    Next
                End If
                ' If no active ledger has a header table, no query runs and the method returns
                ' Nothing instead of throwing.
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                ' This throw happens inside the Try, so the caller gets it with the
                ' "CLS_ComprobanteDAO.GetComprobanteByNoControl: " prefix added.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            ' Only ex.Message is carried into the new exception, so the original exception type
            ' and stack trace do not reach the caller.
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByNoControl: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Searches only the ledger for the month of Fecha, matching the series and the folio. Unlike
    ''' the NoControl lookup, cancelled records are not excluded here.
    ''' </summary>
    Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing Then
                ' The ledger name is built from the year and the month padded to two digits. A
                ' Fecha in month 7 of year Y matches exactly 'eFact_CfdsY07'.
                Dim dt_Libros As DataTable = SqlHelper.ExecuteDatatable($"select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{Fecha.Year}{Fecha.Month.ToString.PadLeft(2, "0")}' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            ' isnull(FolioSeries,'') lets an empty SerieName match records whose
                            ' series is NULL. FolioNumber is converted to nvarchar so it can be
                            ' compared with the string argument, and a NULL folio compares as '0'.
                            cmd.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "FolioSeries", Replace(SerieName, "'", "''"), "FolioNumber", Replace(FolioNumber, "'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            ' The log prefix reads GetComprobanteBySerieFolio, the same text used by the overloads
            ' further down.
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Finds the first record with the given series and folio in the ledger for one month. That
    ''' month comes from Fechafacturacion when it is supplied, and otherwise from
    ''' ComprobanteInfo.InvoiceDate.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
        Dim _fecha_fact, _mes_fact As String

        Dim ret As CLS_ComprobanteInfo = Nothing

        Try
            ' An omitted Date parameter equals Nothing, which for Date is DateTime.MinValue. So
            ' this branch runs only when the caller passed a real date.
            If Fechafacturacion <> Nothing Then
                ' Format with "0#" keeps at least two digits, so a four-digit year passes through
                ' unchanged.
                _fecha_fact = Format(Fechafacturacion.Year, "0#")
                ' Pads the month to two digits: month 3 gives "03" and month 11 gives "11". IIf
                ' evaluates both arms and returns Object, which is converted to String on
                ' assignment.
                _mes_fact = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString)
            Else
                _fecha_fact = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                _mes_fact = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            End If

            ' The ledger name is the prefix followed by the year and month. For example, a prefix
            ' P with year Y and month 3 gives "PY03".
            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, _fecha_fact, _mes_fact)

            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}.GetBookId(BookName)
            ' The header table is resolved from the ledger name, and the select below is only
            ' valid for the table name this call returns.
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)


            ' Uses top 1 and has no cancellation filter. A NULL series matches an empty
            ' FolioSeries. If FolioNumber is Nothing, its ToString throws, and the caller sees
            ' that as the wrapped exception.
            Dim SelectCommand As String = String.Format("select top 1 * from {0} where num_doc > 0 and (ISNULL(FolioSeries, '')='{1}') and(FolioNumber='{2}')", TableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"))

            Dim dt_Comprobante As DataTable = SqlHelper.ExecuteDatatable(SelectCommand, ConnectionString)
            If dt_Comprobante IsNot Nothing AndAlso dt_Comprobante.Rows.Count > 0 Then
                Dim foundRows As DataRow = dt_Comprobante.Rows(0)
                ret = GetComprobante(foundRows)
                ' The book id from the caller's object replaces whatever the row mapping put into
                ' ComprobanteBookId.
                ret.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If
            Return ret
        Catch ex As Exception
            ' Unlike the ledger-scanning lookups, this catch wraps the message but does not write
            ' it to the console.
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Finds a record by UUID in the ledger for the month of ComprobanteInfo.InvoiceDate, using the
    ''' same name rules as GetComprobanteBySerieFolio.
    ''' </summary>
    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing

        Try

            Dim _fecha_fact As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim _mes_fact As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)

            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, _fecha_fact, _mes_fact)

            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}.GetBookId(BookName)
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)

            ' ISNULL(UUID,'') means an empty UUID also matches rows whose UUID is NULL. This query
            ' uses select * rather than the shared field list, so GetComprobante(DataRow) receives
            ' every column of the table.
            Dim SelectCommand As String = String.Format("select * from {0} where(num_doc>0)and(ISNULL(UUID, '')='{1}')", TableName, Replace(Convert.ToString(ComprobanteInfo.UUID), "'", "''"))

            Dim dt_Comprobante As DataTable = SqlHelper.ExecuteDatatable(SelectCommand, ConnectionString)

            If dt_Comprobante IsNot Nothing AndAlso dt_Comprobante.Rows.Count > 0 Then

                Dim foundRows As DataRow = dt_Comprobante.Rows(0)
                ret = GetComprobante(foundRows)
                ' As in the serie/folio lookup, the book id always comes from the input object,
                ' not from the found row.
                ret.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return ret
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Searches every active ledger by UUID and includes cancelled invoices. All queries go through
    ''' the given transaction object.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                ' The ledger list is read through the same transaction object as the union query,
                ' so both reads run on that transaction instead of opening a new connection.
                Dim dt_Libros As DataTable = Transaction.ExecuteDatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc")
                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            ' The UUID is the only search key, so a record can be found without
                            ' knowing which month it was issued in.
                            cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    Dim dt As DataTable = Transaction.ExecuteDatable(cmd.ToString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Searches every active ledger for a document whose num_doc equals OpID. It returns the first
    ''' match, or Nothing if there is none.
    ''' </summary>
    Public Function GetComprobantebyOPID(ByVal OpID As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(OpID) Then
                Dim dt_Libros As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            ' OpID is written as a quoted literal and compared against num_doc.
                            ' The extra num_doc > 0 condition leaves out documents whose number is
                            ' zero or negative.
                            cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "num_doc", Replace(OpID, "'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    ' This overload of SqlHelper.ExecuteDatatable takes a third argument, 600. The
                    ' NoControl and Serie/Folio/Fecha lookups call it without that argument.
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString, 600)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobantebyOPID: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Works like the transactional GetComprobante(UUID, Transaction), but both queries go through
    ''' SqlHelper on ConnectionString instead of a transaction.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim dt_Libros As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False),
                                                                                                                  row("tab_enc").ToString().Trim(),
                                                                                                                  "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString, 600)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Searches a single named ledger for a UUID. Both arguments must be non-empty.
    ''' </summary>
    Public Function GetComprobante(ByVal UUID As String, ByVal BookName As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing

        Try
            If Not String.IsNullOrEmpty(UUID) AndAlso Not String.IsNullOrEmpty(BookName) Then
                Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
                ' An empty header table name is reported with the book name in the message, not
                ' passed into the SQL.
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim cmd As New StringBuilder
                    cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), TableName, "UUID", Replace(UUID, "'", "''")))
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                Else
                    ' The message is wrapped by the catch below, so the caller sees
                    ' "CLS_ComprobanteDAO.GetComprobante: No fue posible…".
                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}.", BookName))
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Runs the serie/folio lookup against the database behind RemoteConnStr. Both the ledger id
    ''' and the header table are resolved there, for the ledger of the InvoiceDate month.
    ''' </summary>
    Public Function GetComprobanteBySerieFolioConcentrador(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal LocalConnStr As String, ByVal RemoteConnStr As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing

        Try

            Dim _fecha_fact As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim _mes_fact As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)

            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, _fecha_fact, _mes_fact)

            Dim BookId As Integer = GetBookIdConcentrador(BookName, RemoteConnStr)
            ' Here the header table is resolved from the numeric book id, whereas the other
            ' lookups resolve it from the ledger name.
            Dim TableName As String = GetHeaderTableNameConcentrador(BookId, RemoteConnStr)

            ' On top of series and folio, this query requires SendToHub='False' and a matching
            ' codeProject, so the match is limited to records with that flag value for that
            ' project.
            Dim SelectCommand As String = String.Format("select * from {0} where(num_doc>0)and(ISNULL(FolioSeries, '')='{1}')and(FolioNumber='{2}')and(SendToHub='False')and(codeProject='{3}')", TableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"), Replace(Convert.ToString(ComprobanteInfo.codeProject), "'", "''"))

            ' The query runs on RemoteConnStr, not on the instance's ConnectionString.
            Dim dt_Comprobante As DataTable = SqlHelper.ExecuteDatatable(SelectCommand, RemoteConnStr)
            If dt_Comprobante IsNot Nothing AndAlso dt_Comprobante.Rows.Count > 0 Then
                Dim foundRows As DataRow = dt_Comprobante.Rows(0)
                ret = GetComprobante(foundRows)
                ret.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return ret
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Looks up series, folio and issuer RFC in a ledger the caller names, instead of deriving the
    ''' ledger from the invoice date.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing

        Try
            ' The folio is checked first because the FolioNumber.ToString call below needs a
            ' value.
            If ComprobanteInfo.FolioNumber Is Nothing Then
                Throw New Exception("No recibí el numero de folio de la factura.")
            End If

            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)

            ' Adding EmisorRFC to the filter separates documents from different issuers that share
            ' a series and folio in the same ledger.
            Dim SelectCommand As String = String.Format("select * from {0} where(num_doc>0)and(isnull(FolioSeries,'')='{1}')and(FolioNumber='{2}')and(EmisorRFC='{3}')", TableName, Replace(Convert.ToString(ComprobanteInfo.FolioSeries), "'", "''"), Replace(ComprobanteInfo.FolioNumber.ToString, "'", "''"), Replace(Convert.ToString(ComprobanteInfo.EmisorRFC), "'", "''"))

            ' Runs through the class's own ExecuteDatatable with Nothing for its other two
            ' arguments, rather than through SqlHelper.
            Dim dt_Comprobante As DataTable = ExecuteDatatable(SelectCommand, Nothing, Nothing)

            If dt_Comprobante IsNot Nothing AndAlso dt_Comprobante.Rows.Count > 0 Then
                Dim foundRows As DataRow = dt_Comprobante.Rows(0)
                ret = GetComprobante(foundRows)
                ret.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return ret
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Opens a transaction object on ConnectionString for the lookup. The Using block disposes it
    ''' after the inner call returns or throws.
    ''' </summary>
    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Using Transaction As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Return GetComprobanteByUuidFecha(UUID, Fecha, Transaction)
        End Using
    End Function


    ''' <summary>
    ''' Finds a UUID only in the active ledgers for the month of Fecha, running both queries through
    ''' the transaction passed in.
    ''' </summary>
    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                ' The pattern has no % wildcard, so it matches the single name for that month. The
                ' underscore can still match any one character.
                Dim ConfBloqCmd As String = String.Format("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))

                Dim dt_Libros As DataTable = Transaction.ExecuteDatable(ConfBloqCmd)

                Dim cmd As New System.Text.StringBuilder
                If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
                    For Each row As DataRow In dt_Libros.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                                cmd.AppendLine("union all ")
                            End If
                            ' There is no cancellation filter, so cancelled documents for that
                            ' month are returned as well.
                            cmd.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "UUID", Replace(UUID, "'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                    Dim dt As DataTable = Transaction.ExecuteDatable(cmd.ToString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ret = GetComprobante(dt.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByUuidFecha: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Looks up a UUID in a named ledger, restricted to the issuer RFC. UUID is compared directly,
    ''' so a NULL UUID never matches, not even an empty one.
    ''' </summary>
    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim ret As CLS_ComprobanteInfo = Nothing

        Try
            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)

            ' Nothing values for UUID or EmisorRFC become empty strings through Convert.ToString
            ' before the quotes are doubled.
            Dim SelectCommand As String = String.Format("select * from {0} where(num_doc>0)and(UUID='{1}')and(EmisorRFC='{2}')", TableName, Replace(Convert.ToString(ComprobanteInfo.UUID), "'", "''"), Replace(Convert.ToString(ComprobanteInfo.EmisorRFC), "'", "''"))
            Dim dt_Comprobante As DataTable = ExecuteDatatable(SelectCommand, Nothing, Nothing)

            If dt_Comprobante IsNot Nothing AndAlso dt_Comprobante.Rows.Count > 0 Then
                Dim foundRows As DataRow = dt_Comprobante.Rows(0)
                ret = GetComprobante(foundRows)
                ret.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If

            Return ret
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Returns a flat report of every live document, from all active ledgers, issued on or before
    ''' the cut-off day. The columns are renamed to Fecha, Serie, Folio, EstaCancelado, RFC,
    ''' RazonSocial, Total and UUID. There is no Try block here, so database errors reach the caller
    ''' unwrapped.
    ''' </summary>
    Public Function GetComprobantesHastaLaFecha(ByVal FechaCorte As Date) As DataTable
        ' The same active-ledger query as the lookups, so ledgers without a header table are
        ' skipped in the same way.
        Dim dt_Libros As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
        Dim cmd As New System.Text.StringBuilder
        If dt_Libros IsNot Nothing AndAlso dt_Libros.Rows.Count > 0 Then
            For Each row As DataRow In dt_Libros.Rows
                If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                    If Not String.IsNullOrEmpty(cmd.ToString.Trim) Then
                        cmd.AppendLine("union all ")
                    End If
                    ' dateadd/datediff strips the time of day, so an invoice issued at 23:59 on
                    ' the cut-off day is still included. The cut-off is written in ISO 8601 form
                    ' (yyyy-MM-ddTHH:mm:ss), so it reads the same under any date format.
                    cmd.AppendLine(String.Format("select InvoiceDate as Fecha, FolioSeries as Serie, FolioNumber as Folio, IsCancelled as EstaCancelado, ReceptorRFC as RFC, ReceptorName as RazonSocial, Total, UUID from {0} where dateadd(dd, datediff(dd, 0, invoicedate), 0) <= '{1}' and num_doc > 0", row("tab_enc").ToString().Trim(), FechaCorte.Date.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
                End If
            Next
        End If
        ' The method returns Nothing rather than an empty table when no ledger contributes a
        ' select.
        Dim dt As DataTable = Nothing
        If cmd.ToString.Trim <> String.Empty Then
            dt = SqlHelper.ExecuteDatatable(cmd.ToString, ConnectionString)
        End If

        Return dt
    End Function


End Class
