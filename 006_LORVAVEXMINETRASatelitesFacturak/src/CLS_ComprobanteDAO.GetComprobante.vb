' Reads stored invoice records from the database and turns them into CLS_ComprobanteInfo objects.
' The DataRow overload of GetComprobante is the one mapper, and every lookup passes the first
' returned row to it. The lookups by series and operation, by series and folio, and by UUID work
' in two steps. First they ask dbconf_bloq, joined to dbmaestra, for the active books whose
' description starts with eFact_Cfds. Then they build one UNION ALL query over every non-empty
' tab_enc table, selecting the columns from GetComprobanteFieldList(False). The lookup by book id
' and num_doc skips that step and reads the dbENC table for the given book directly.
Imports System.Linq
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Copies the row's columns into a new CLS_ComprobanteInfo. Columns read without an IsDBNull
    ''' guard (num_doc, version, FolioApprovalNumber, InvoiceDate, SubTotal, Total and others) must
    ''' hold values, or the cast throws. Guarded columns keep the property's default when the column
    ''' is null. Only columns tested with Columns.Contains may be missing from the row's table. Any
    ''' other missing column makes the indexer throw, so the row must come from a query that returns
    ''' those names.
    ''' </summary>
    Public Function GetComprobante(Row As DataRow) As CLS_ComprobanteInfo
        Try


            Dim ComprobanteInfo As New CLS_ComprobanteInfo()
            ' num_doc is assigned without an explicit conversion, so it relies on Visual Basic's
            ' implicit conversion to the property's type.
            ComprobanteInfo.Id = Row("num_doc")
            If Not IsDBNull(Row("cve_bloq")) Then
                ComprobanteInfo.ComprobanteBookId = Row("cve_bloq")
            End If
            ' Calling ToString on DBNull gives an empty string, so unguarded text columns such as
            ' version, FolioSeries and Email become "" instead of failing.
            ComprobanteInfo.Version = Row("version").ToString()
            ComprobanteInfo.FolioApprovalNumber = CInt(Row("FolioApprovalNumber"))
            If Not IsDBNull(Row("FolioApprovalYear")) Then
                ComprobanteInfo.FolioApprovalYear = CInt(Row("FolioApprovalYear"))
            End If
            ComprobanteInfo.FolioSeries = Row("FolioSeries").ToString()
            If Not IsDBNull(Row("FolioNumber")) Then
                ComprobanteInfo.FolioNumber = CType(Row("FolioNumber"), String)
            End If
            ComprobanteInfo.CertificateSerialNumber = Row("CertificateSerialNumber").ToString()
            ComprobanteInfo.OriginalString = Row("OriginalString").ToString()
            ComprobanteInfo.DigitalSeal = Row("DigitalSeal").ToString()
            ' The XML is trimmed first, so the leading-character test below sees the first
            ' non-blank character. For example, " ?<a/>" becomes "?<a/>" and then "<a/>".
            ComprobanteInfo.CFDXML = Row("CFDXML").ToString().Trim()

            ' Only one leading "?" is removed: "??<a/>" ends as "?<a/>".
            If ComprobanteInfo.CFDXML.StartsWith("?") Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Remove(0, 1)
            End If
            ComprobanteInfo.InvoiceDate = CType(Row("InvoiceDate"), Date)
            ComprobanteInfo.CreatedOn = CType(Row("fha_alta"), DateTime)
            ComprobanteInfo.OperationType = CType(Row("OperationType"), Integer)
            ComprobanteInfo.SerieId = CType(Row("SerieId"), Integer)
            If Not IsDBNull(Row("OperationBookId")) Then
                ComprobanteInfo.OperationBookId = CInt(Row("OperationBookId"))
            End If
            ComprobanteInfo.OperationId = CType(Row("OperationId"), Integer)
            If Not IsDBNull(Row("IsSent")) Then
                ComprobanteInfo.IsSent = CType(Row("IsSent"), Boolean)
            End If
            ComprobanteInfo.Email = Row("Email").ToString()
            ComprobanteInfo.IsCancelled = CType(Row("IsCancelled"), Boolean)

            ' IIf evaluates both branches, but reading a DBNull cell does not throw. A null column
            ' assigns Nothing, which leaves the property at its type's default value.
            ComprobanteInfo.CancelledOn = IIf(Not IsDBNull(Row("CancelledOn")), Row("CancelledOn"), Nothing)
            If Not IsDBNull(Row("IsCancelledSAT")) Then
                ComprobanteInfo.isCancelledSAT = CBool(Row("IsCancelledSAT"))
            End If
            ' AndAlso short-circuits, so the late-bound comparison with 1900-01-01 runs only on
            ' non-null values that parse as dates. A stored value of exactly 1900-01-01 00:00 is
            ' not greater, so it is skipped and the property keeps its default.
            If Not IsDBNull(Row("CancelledOnSAT")) _
                    AndAlso IsDate(Row("CancelledOnSAT")) _
                    AndAlso Row("CancelledOnSAT") > New System.DateTime(1900, 1, 1) Then
                ComprobanteInfo.CancelledOnSAT = CType(Row("CancelledOnSAT"), Date)
            End If
            ' Null flags fall back to False. Non-null values are passed through IIf as Object and
            ' converted on assignment.
            ComprobanteInfo.IsProgramado = IIf(Not IsDBNull(Row("IsProgramado")), Row("IsProgramado"), False)
            ComprobanteInfo.IsPaid = IIf(Not IsDBNull(Row("IsPaid")), Row("IsPaid"), False)
            ' PaidOn uses the same three guards as CancelledOnSAT, so null, non-date or pre-1901
            ' placeholder values are not copied.
            If Not IsDBNull(Row("PaidOn")) _
                    AndAlso IsDate(Row("PaidOn")) _
                    AndAlso Row("PaidOn") > New System.DateTime(1900, 1, 1) Then
                ComprobanteInfo.PaidOn = CType(Row("PaidOn"), Date)
            End If
            ' The NoControl column feeds NumeroControl. The receptor fields are not trimmed, while
            ' the emisor fields below are.
            ComprobanteInfo.NumeroControl = Row("NoControl").ToString()
            ComprobanteInfo.ReceptorRfc = Row("ReceptorRfc").ToString()
            ComprobanteInfo.ReceptorName = Row("ReceptorName").ToString()
            ' SubTotal, IVA and Total are required numeric columns: CDec throws on DBNull. The
            ' withheld tax columns are optional.
            ComprobanteInfo.SubTotal = CDec(Row("SubTotal"))
            ComprobanteInfo.Iva = CDec(Row("IVA"))
            If Not IsDBNull(Row("IvaRetenido")) Then
                ComprobanteInfo.IvaRetenido = CDec(Row("IvaRetenido"))
            End If
            If Not IsDBNull(Row("IsrRetenido")) Then
                ComprobanteInfo.IsrRetenido = CDec(Row("IsrRetenido"))
            End If
            ComprobanteInfo.Total = CDec(Row("Total"))
            ComprobanteInfo.UUID = Row("UUID").ToString().Trim()
            If Not IsDBNull(Row("FechaTimbrado")) Then
                ComprobanteInfo.FechaTimbrado = CType(Row("FechaTimbrado"), DateTime)
            End If
            ' Besides an empty Moneda, the next statement also maps the value "PESOS" to "MXN".
            ' Any other value, such as "USD", is kept unchanged.
            ComprobanteInfo.EmisorClave = Row("EmisorClave").ToString().Trim()
            ComprobanteInfo.EmisorRFC = Row("EmisorRFC").ToString().Trim()
            ComprobanteInfo.EmisorName = Row("EmisorName").ToString().Trim()
            '20171010 si moneda esta vacio, se requiere agregar MXN a moneda
            ComprobanteInfo.Moneda = IIf(String.IsNullOrEmpty(Row("Moneda").ToString()) OrElse Row("Moneda").ToString() = "PESOS", "MXN", Row("Moneda").ToString())


            If Not IsDBNull(Row("Paridad")) Then
                ComprobanteInfo.Paridad = CDec(Row("Paridad"))
            End If
            If Not IsDBNull(Row("Departamento")) Then
                ComprobanteInfo.Departamento = CType(Row("Departamento"), String)
            End If
            If Not IsDBNull(Row("IsInZalrevik")) Then
                ComprobanteInfo.IsInZalrevik = CBool(Row("IsInZalrevik"))
            End If
            If Not IsDBNull(Row("IsValid")) Then
                ComprobanteInfo.IsValid = CBool(Row("IsValid"))
            End If
            If Not IsDBNull(Row("IsCancelledInZalrevik")) Then
                ComprobanteInfo.IsCancelledInZalrevik = CBool(Row("IsCancelledInZalrevik"))
            End If
            If Not IsDBNull(Row("PDFFile")) Then
                ComprobanteInfo.PDFFile = CType(Row("PDFFile"), String)
            End If
            If Not IsDBNull(Row("ClaveCliente")) Then
                ComprobanteInfo.ClaveCliente = CType(Row("ClaveCliente"), String)
            End If
            If Not IsDBNull(Row("AcuseCancelado")) Then
                ComprobanteInfo.AcuseCancelado = CType(Row("AcuseCancelado"), String)
            End If
            If Not IsDBNull(Row("PSECFDI")) Then
                ComprobanteInfo.PSECFDI = Row("PSECFDI").ToString()
            End If
            If Not IsDBNull(Row("TotalEnLetras")) Then
                ComprobanteInfo.TotalEnLetras = Row("TotalEnLetras").ToString()
            End If
            If Not IsDBNull(Row("CertificadoSAT")) Then
                ComprobanteInfo.CertificadoSAT = Row("CertificadoSAT").ToString()
            End If
            If Not IsDBNull(Row("TimbreDigital")) Then
                ComprobanteInfo.TimbreDigital = Row("TimbreDigital").ToString()
            End If
            ' FechaActualizacionSAT, EstatusSAT, EstatusRelacion, Sucursal and LugarExpedicion may
            ' be absent from the result set. Checking the column first lets rows from tables
            ' without them still map.
            If _
                Row.Table.Columns.Contains("FechaActualizacionSAT") AndAlso Not IsDBNull(Row("FechaActualizacionSAT")) _
            Then
                ComprobanteInfo.FechaActualizacionSAT = CType(Row("FechaActualizacionSAT"), Date)
            End If
            If Row.Table.Columns.Contains("EstatusSAT") AndAlso Not IsDBNull(Row("EstatusSAT")) Then
                ComprobanteInfo.EstatusSAT = CType(Row("EstatusSAT"), String)
            End If
            If Row.Table.Columns.Contains("EstatusRelacion") AndAlso Not IsDBNull(Row("EstatusRelacion")) Then
                ComprobanteInfo.EstatusRelacion = CBool(Row("EstatusRelacion"))
            End If
            If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then
                ComprobanteInfo.Sucursal = CStr(Row("Sucursal"))
            End If
            If Row.Table.Columns.Contains("LugarExpedicion") AndAlso Not IsDBNull(Row("LugarExpedicion")) Then
                ComprobanteInfo.LugarExpedicion = CStr(Row("LugarExpedicion"))
            End If
            ' EstadoPagado has no Columns.Contains check, so the column must exist even when its
            ' value is null.
            If Not IsDBNull(Row("EstadoPagado")) Then
                ComprobanteInfo.EstadoPagado = CInt(Row("EstadoPagado"))
            End If
            If Not IsDBNull(Row("EstatusCancelacion")) Then
                ' The stored integer is converted to the enum without validation. A number with no
                ' matching member still converts without error.
                ComprobanteInfo.EstatusCancelacion = CType(CInt(Row("EstatusCancelacion")),
                                                           CLS_ComprobanteInfo.eEstatusCancelacion)
            End If
            If Not IsDBNull(Row("PSECFDICAN")) Then
                ComprobanteInfo.PSECFDICAN = CInt(Row("PSECFDICAN"))
            End If
            If Not IsDBNull(Row("FolioCancelacion")) Then
                ComprobanteInfo.FolioCancelacion = CType(Row("FolioCancelacion"), String)
            End If
            If Not IsDBNull(Row("IDCliente")) Then
                ComprobanteInfo.IDCliente = CType(Row("IDCliente"), Integer)
            End If
            If Not IsDBNull(Row("AgrupacionId")) Then
                ComprobanteInfo.AgrupacionId = CType(Row("AgrupacionId"), Integer)
            End If
            If Not IsDBNull(Row("OpearationIdRefacturado")) Then
                ComprobanteInfo.OpearationIdRefacturado = CType(Row("OpearationIdRefacturado"), Integer)
            End If

            ' EsCancelable is read the same way as EstatusCancelacion: integer, then enum, with no
            ' range check.
            If Not IsDBNull(Row("EsCancelable")) Then
                ComprobanteInfo.EsCancelable = CType(CInt(Row("EsCancelable")), CLS_ComprobanteInfo.eEsCancelable)
            End If
            ' PeriodicidadSAT, Meses, Anio, Exportacion and FacAtrAdquirente are optional columns,
            ' handled like the block above.
            If Row.Table.Columns.Contains("PeriodicidadSAT") AndAlso Not IsDBNull(Row("PeriodicidadSAT")) Then
                ComprobanteInfo.PeriodicidadSAT = CType(Row("PeriodicidadSAT"), String)
            End If
            If Row.Table.Columns.Contains("Meses") AndAlso Not IsDBNull(Row("Meses")) Then
                ComprobanteInfo.Meses = CStr(Row("Meses"))
            End If
            If Row.Table.Columns.Contains("Anio") AndAlso Not IsDBNull(Row("Anio")) Then
                ComprobanteInfo.Anio = CInt(Row("Anio"))
            End If
            If Row.Table.Columns.Contains("Exportacion") AndAlso Not IsDBNull(Row("Exportacion")) Then
                ComprobanteInfo.Exportacion = CStr(Row("Exportacion"))
            End If
            If Row.Table.Columns.Contains("FacAtrAdquirente") AndAlso Not IsDBNull(Row("FacAtrAdquirente")) Then
                ComprobanteInfo.FacAtrAdquirente = CStr(Row("FacAtrAdquirente"))
            End If

            ' MotivoSAT and FolioSustitucion are not checked with Columns.Contains, so both
            ' columns must be present in the row's table.
            If Not IsDBNull(Row("MotivoSAT")) Then
                ComprobanteInfo.MotivoSAT = CStr(Row("MotivoSAT"))
            End If

            If Not IsDBNull(Row("FolioSustitucion")) Then
                ComprobanteInfo.FolioSustitucion = CStr(Row("FolioSustitucion"))
            End If
            Return ComprobanteInfo

        Catch ex As Exception
            ' The same exception object is rethrown, so callers of the mapper see the original
            ' exception type, such as InvalidCastException or ArgumentException.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the record that matches the given info through GetComprobanteAsTable and maps the
    ''' first row. It then overwrites ComprobanteBookId with the caller's value, replacing whatever
    ''' the row's cve_bloq set. It returns Nothing when the table is Nothing or empty.
    ''' </summary>
    Public Function GetComprobante(ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            Dim ComprobanteTable As DataTable = GetComprobanteAsTable(ComprobanteInfo)
            If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                Dim Row As DataRow = ComprobanteTable.Rows(0)
                Result = GetComprobante(Row)
                Result.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches every active eFact_Cfds book for a record with this series and operation. SerieName
    ''' must not be Nothing and OperationId must be above zero, or the method throws. An empty
    ''' SerieName is allowed: IsNull(FolioSeries,'') = '' also matches rows whose series is null.
    ''' </summary>
    Public Function GetComprobante(SerieName As String, OperationId As Integer) As CLS_ComprobanteInfo
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing AndAlso OperationId > 0 Then
                ' The left outer join returns books that have no dbmaestra entry with a null
                ' tab_enc, and the loop skips those. Books come back in descending cve_bloq order.
                Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString, 90)
                Dim sbQuery As New StringBuilder
                If Not dtBooks Is Nothing AndAlso dtBooks.Rows.Count > 0 Then
                    Const fieldIdSerieName As String = "FolioSeries"
                    Const fieldIdOperationId As String = "OperationId"
                    For Each row As DataRow In dtBooks.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            ' "union all" is written only before the second and later selects.
                            ' With three book tables the text is select, union all, select, union
                            ' all, select.
                            If Not String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                                sbQuery.AppendLine("union all ")
                            End If
                            ' Single quotes in SerieName are doubled, so O'Neil is sent as
                            ' O''Neil. OperationId is an Integer, so only digits reach the text.
                            ' The condition num_doc > 0 drops rows whose num_doc is zero or
                            ' negative.
                            sbQuery.AppendLine(String.Format("select {0} from {1} where IsNull({2},'') = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), fieldIdSerieName, SerieName.Replace("'", "''"), fieldIdOperationId, OperationId))
                        End If
                    Next
                End If
                ' When no book has a table name, no second query is run and the method returns
                ' Nothing.
                If String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                    Return Result
                End If
                Dim ComprobanteTable As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 90)
                If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                    ' If several books hold a match, only the first row of the combined result is
                    ' mapped. The query has no ORDER BY to fix which row that is.
                    Dim Row As DataRow = ComprobanteTable.Rows(0)
                    Result = GetComprobante(Row)
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            ' Every failure, including the parameter check above, is replaced by a plain Exception
            ' whose message starts with the method name. The original exception is not attached as
            ' InnerException.
            Dim exception As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(exception)
            Throw New Exception(exception)
        End Try
        Return Result
    End Function
    ' Para esta función, como intento eficientar la búsqueda, se espeficifica el Operation Book Id, ya que está indexado,
    ' adiciolan a que sólo reporta valores para una sola base.
    Public Function GetComprobanteByBookIdNum_Doc(Num_Doc As [String], BookId As [String]) As CLS_ComprobanteInfo
        ' Reads a single book's table directly instead of discovering all books. It selects every
        ' column, not the GetComprobanteFieldList column list.
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            Dim Query As String = ""
            ' BookId must be non-empty, made only of the digits 0 to 9, and numerically above
            ' zero, so "0", "007a" or "" throw. Num_Doc must pass IsNumeric. The BookId > 0 test
            ' compares a string with a number through late binding.
            If Num_Doc IsNot Nothing AndAlso BookId IsNot Nothing AndAlso BookId.Length > 0 _
                    AndAlso BookId.All(Function(c) c >= "0"c AndAlso c <= "9"c) _
                    AndAlso BookId > 0 AndAlso IsNumeric(Num_Doc) Then
                ' The values are placed into the text unquoted. BookId "12" with Num_Doc "345"
                ' gives "select * from dbENC12 where num_doc = 345 and num_doc > 0".
                Query = [String].Format("select * from dbENC{0} where {1} = {2} and {1} > 0", BookId, "num_doc", Num_Doc)
                Dim ComprobanteTable As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString, 90)
                If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                    Dim Row As DataRow = ComprobanteTable.Rows(0)
                    Result = GetComprobante(Row)
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim exception As [String] = [String].Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(exception)
            Throw New Exception(exception)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Works like the series-and-operation search but limits which books are read. The books are
    ''' capped at the newest MesesConsulta entries whose description sorts at or before the current
    ''' month's key. A MesesConsulta of zero yields no books and a Nothing result.
    ''' </summary>
    Public Function GetComprobante(SerieName As String, OperationId As Integer, MesesConsulta As Integer) As _
        CLS_ComprobanteInfo
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing AndAlso OperationId > 0 Then
                ' The key is eFact_Cfds plus a four-digit year and two-digit month, so month 7
                ' gives "07". Zero-padding keeps the string comparison with des_bloq in calendar
                ' order.
                Dim cveBloq As String = String.Format("eFact_Cfds{0}{1}", Now.Year.ToString("0000"),
                                                Now.Month.ToString("00"))
                Dim dtBooks As DataTable =
                        SqlHelper.ExecuteDatatable(
                            String.Format("select top({0}) b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq <= '{1}' and b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", _
                                          MesesConsulta, cveBloq), ConnectionString, 90)
                Dim sbQuery As New StringBuilder
                If Not dtBooks Is Nothing AndAlso dtBooks.Rows.Count > 0 Then
                    Const fieldIdSerieName As String = "FolioSeries"
                    Const fieldIdOperationId As String = "OperationId"
                    For Each row As DataRow In dtBooks.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                                sbQuery.AppendLine("union all ")
                            End If
                            ' Unlike the all-books overload, FolioSeries is compared without
                            ' IsNull. An empty SerieName therefore does not match rows whose
                            ' series is null.
                            sbQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), fieldIdSerieName, SerieName.Replace("'", "''"), fieldIdOperationId, OperationId))
                        End If
                    Next
                End If
                If String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                    Return Result
                End If
                Dim ComprobanteTable As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 90)
                If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                    Dim Row As DataRow = ComprobanteTable.Rows(0)
                    Result = GetComprobante(Row)
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim exception As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(exception)
            Throw New Exception(exception)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Finds a record by series and folio across all active books. Only SerieName is required, and
    ''' a Nothing FolioNumber is searched as "". These queries call SqlHelper.ExecuteDatatable
    ''' without the third argument the other lookups pass.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(SerieName As String, FolioNumber As String) As CLS_ComprobanteInfo
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing Then
                Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", ConnectionString)
                Dim sbQuery As New StringBuilder
                If Not dtBooks Is Nothing AndAlso dtBooks.Rows.Count > 0 Then
                    Const fieldIdSerieName As String = "FolioSeries"
                    Const fieldIdFolioNumber As String = "FolioNumber"
                    For Each row As DataRow In dtBooks.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                                sbQuery.AppendLine("union all ")
                            End If
                            ' The folio is compared as text after convert(nvarchar(50),
                            ' isnull(FolioNumber,0)). Null folios become "0", so searching folio
                            ' "0" also matches rows with no folio. Quotes in both inputs are
                            ' doubled.
                            sbQuery.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), fieldIdSerieName, SerieName.Replace("'", "''"), fieldIdFolioNumber, If(FolioNumber, "").Replace("'", "''")))
                        End If
                    Next
                End If
                If String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                    Return Result
                End If
                Dim ComprobanteTable As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString)
                If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                    Dim Row As DataRow = ComprobanteTable.Rows(0)
                    ' As in the other searches, only the first matching row across all books is
                    ' returned.
                    Result = GetComprobante(Row)
                End If

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim exception As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
            Console.WriteLine(exception)
            Throw New Exception(exception)
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Finds a record by its UUID across all active books. UUID must not be Nothing, but an empty
    ''' string is accepted and searched as-is.
    ''' </summary>
    Public Function GetComprobanteByUUID(UUID As String) As CLS_ComprobanteInfo
        Dim Result As CLS_ComprobanteInfo = Nothing
        Try
            If UUID IsNot Nothing Then
                Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable(
                    "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc",
                    ConnectionString)
                Dim sbQuery As New StringBuilder
                If Not dtBooks Is Nothing AndAlso dtBooks.Rows.Count > 0 Then
                    For Each row As DataRow In dtBooks.Rows
                        If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                                sbQuery.AppendLine("union all ")
                            End If
                            ' The UUID column is compared with the input exactly as given. The
                            ' input is not trimmed here, while the mapper trims the UUID it reads
                            ' back.
                            sbQuery.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "UUID", UUID.Replace("'", "''")))
                        End If
                    Next
                End If
                If String.IsNullOrEmpty(sbQuery.ToString().Trim()) Then
                    Return Result
                End If
                Dim ComprobanteTable As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString)
                If Not ComprobanteTable Is Nothing AndAlso ComprobanteTable.Rows.Count > 0 Then
                    Dim Row As DataRow = ComprobanteTable.Rows(0)
                    Result = GetComprobante(Row)
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            ' Errors are rewrapped with this method's name, as in the other lookups, so the log
            ' line and the thrown message match.
            Dim exception As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message)
            Console.WriteLine(exception)
            Throw New Exception(exception)
        End Try
        Return Result
    End Function
End Class
