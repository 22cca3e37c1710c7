' Maps invoice header rows from the database into CLS_ComprobanteInfo objects, and finds a single
' header by serie and operation, by serie and folio, by UUID, or by book and document number. The
' DataRow overload of GetComprobante is the only mapper, and each lookup ends by passing the first
' row it gets into it. Most lookups first read the active books named like eFact_Cfds from
' dbconf_bloq and take each book's header table from dbmaestra. They then join one select per
' table with union all, so a single query searches all of those books. The lookups that take plain
' values return Nothing when nothing matches, and rethrow any failure as a new exception whose
' message carries a class and method prefix, after writing that message to the console.
Imports System.Data.SqlClient
Imports System.Text

Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports LORVAVEX.PROCNASA.Logic
Imports LORVAVEX.PROCNASA.Core

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region " constructors "

#End Region

#Region " Get Comprobante"

    ''' <summary>
    ''' Copies one header row into a new CLS_ComprobanteInfo. Columns read without a check must
    ''' exist in the row's table, or the DataRow indexer throws. Columns guarded only by IsDBNull
    ''' must exist too but may be null, and a null leaves the property at its default. Columns also
    ''' guarded by Columns.Contains may be absent from the table altogether, so result sets without
    ''' them still map.
    ''' </summary>
    Public Function GetComprobante(ByVal Row As DataRow) As CLS_ComprobanteInfo
        Try
            Dim Comprobante As New CLS_ComprobanteInfo
            With Comprobante
                ' num_doc is converted with no null check, so a null document number makes CInt
                ' throw and the whole mapping fails.
                .Id = CInt(Row("num_doc"))
                If Not IsDBNull(Row("cve_bloq")) Then
                    .ComprobanteBookId = CInt(Row("cve_bloq"))
                End If
                .Version = Row("version").ToString()
                .FolioApprovalNumber = Row("FolioApprovalNumber")
                If Not IsDBNull(Row("FolioApprovalYear")) Then
                    .FolioApprovalYear = Row("FolioApprovalYear")
                End If
                .FolioSeries = Row("FolioSeries").ToString()
                If Not IsDBNull(Row("FolioNumber")) Then
                    .FolioNumber = Row("FolioNumber")
                End If
                .CertificateSerialNumber = Row("CertificateSerialNumber").ToString()
                .OriginalString = Row("OriginalString").ToString()
                .DigitalSeal = Row("DigitalSeal").ToString()
                ' The XML is trimmed first, so a single leading "?" is detected even after
                ' whitespace. Only that one character is removed: "?<x/>" becomes "<x/>", while
                ' "??<x/>" keeps one "?".
                .CFDXML = Row("CFDXML").ToString().Trim()
                If .CFDXML.StartsWith("?") Then
                    .CFDXML = .CFDXML.Remove(0, 1)
                End If
                .InvoiceDate = Row("InvoiceDate")
                .CreatedOn = Row("fha_alta")
                .OperationType = Row("OperationType")
                .SerieId = Row("SerieId")
                If Not IsDBNull(Row("OperationBookId")) Then
                    .OperationBookId = Row("OperationBookId")
                End If
                .OperationId = Row("OperationId")
                If Not IsDBNull(Row("IsSent")) Then
                    .IsSent = Row("IsSent")
                End If
                .Email = Row("Email").ToString()
                .IsCancelled = Row("IsCancelled")
                ' A null CancelledOn is stored as Nothing. Both IIf branches are evaluated, which
                ' is harmless here because reading the column never throws.
                .CancelledOn = IIf(Not IsDBNull(Row("CancelledOn")), Row("CancelledOn"), Nothing)
                If Not IsDBNull(Row("IsCancelledSAT")) Then
                    .isCancelledSAT = Row("IsCancelledSAT")
                End If
                ' A cancellation date is kept only if the value is not null, parses as a date and
                ' is later than the code's 1900 floor. Anything at or before that floor leaves
                ' CancelledOnSAT unset.
                If Not IsDBNull(Row("CancelledOnSAT")) AndAlso IsDate(Row("CancelledOnSAT")) AndAlso Row("CancelledOnSAT") > New Date(1900, 1, 1) Then
                    .CancelledOnSAT = Row("CancelledOnSAT")
                End If
                ' Null flags are stored as False, so IsProgramado and IsPaid always receive a
                ' Boolean value.
                .IsProgramado = IIf(Not IsDBNull(Row("IsProgramado")), Row("IsProgramado"), False)
                .IsPaid = IIf(Not IsDBNull(Row("IsPaid")), Row("IsPaid"), False)
                ' PaidOn uses the same three checks as CancelledOnSAT: not null, a real date, and
                ' later than the 1900 floor.
                If Not IsDBNull(Row("PaidOn")) AndAlso IsDate(Row("PaidOn")) AndAlso Row("PaidOn") > New Date(1900, 1, 1) Then
                    .PaidOn = Row("PaidOn")
                End If
                .NumeroControl = Row("NoControl").ToString()
                .ReceptorRfc = Row("ReceptorRfc").ToString()
                .ReceptorName = Row("ReceptorName").ToString()
                .SubTotal = Row("SubTotal")
                .Iva = Row("IVA")
                If Not IsDBNull(Row("IvaRetenido")) Then
                    .IvaRetenido = Row("IvaRetenido")
                End If
                If Not IsDBNull(Row("IsrRetenido")) Then
                    .IsrRetenido = Row("IsrRetenido")
                End If
                .Total = Row("Total")
                .UUID = Row("UUID").ToString().Trim()
                If Not IsDBNull(Row("FechaTimbrado")) Then
                    .FechaTimbrado = Row("FechaTimbrado")
                End If
                .EmisorClave = Row("EmisorClave").ToString().Trim()
                .EmisorRFC = Row("EmisorRFC").ToString().Trim()
                .EmisorName = Row("EmisorName").ToString().Trim()
                ' Normalises the currency. An empty or null Moneda, or the text "PESOS", becomes
                ' "MXN", and any other value is kept as it is, so "USD" stays "USD". The
                ' comparison is case sensitive, so "pesos" is kept unchanged.
                .Moneda = IIf(String.IsNullOrEmpty(Row("Moneda").ToString()) OrElse Row("Moneda").ToString() = "PESOS", "MXN", Row("Moneda").ToString())
                If Not IsDBNull(Row("Paridad")) Then
                    .Paridad = Row("Paridad")
                End If
                If Not IsDBNull(Row("Departamento")) Then
                    .Departamento = Row("Departamento")
                End If
                If Not IsDBNull(Row("IsInZalrevik")) Then
                    .IsInZalrevik = Row("IsInZalrevik")
                End If
                If Not IsDBNull(Row("IsValid")) Then
                    .IsValid = Row("IsValid")
                End If
                If Not IsDBNull(Row("IsCancelledInZalrevik")) Then
                    .IsCancelledInZalrevik = Row("IsCancelledInZalrevik")
                End If
                If Not IsDBNull(Row("PDFFile")) Then
                    .PDFFile = Row("PDFFile")
                End If
                If Not IsDBNull(Row("ClaveCliente")) Then
                    .ClaveCliente = Row("ClaveCliente")
                End If
                If Not IsDBNull(Row("AcuseCancelado")) Then
                    .AcuseCancelado = Row("AcuseCancelado")
                End If
                If Not IsDBNull(Row("PSECFDI")) Then
                    .PSECFDI = Row("PSECFDI").ToString()
                End If
                If Not IsDBNull(Row("TotalEnLetras")) Then
                    .TotalEnLetras = Row("TotalEnLetras").ToString()
                End If
                If Not IsDBNull(Row("CertificadoSAT")) Then
                    .CertificadoSAT = Row("CertificadoSAT").ToString()
                End If
                If Not IsDBNull(Row("TimbreDigital")) Then
                    .TimbreDigital = Row("TimbreDigital").ToString()
                End If
                ' These optional columns are read only when the result set carries them, so
                ' queries whose field list leaves them out still map without error.
                If Row.Table.Columns.Contains("FechaActualizacionSAT") AndAlso Not IsDBNull(Row("FechaActualizacionSAT")) Then
                    .FechaActualizacionSAT = Row("FechaActualizacionSAT")
                End If
                If Row.Table.Columns.Contains("EstatusSAT") AndAlso Not IsDBNull(Row("EstatusSAT")) Then
                    .EstatusSAT = Row("EstatusSAT")
                End If
                If Row.Table.Columns.Contains("EstatusRelacion") AndAlso Not IsDBNull(Row("EstatusRelacion")) Then
                    .EstatusRelacion = Row("EstatusRelacion")
                End If
                If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then
                    .Sucursal = Row("Sucursal")
                End If
                If Row.Table.Columns.Contains("LugarExpedicion") AndAlso Not IsDBNull(Row("LugarExpedicion")) Then
                    .LugarExpedicion = Row("LugarExpedicion")
                End If
                If Not IsDBNull(Row("EstadoPagado")) Then
                    .EstadoPagado = Row("EstadoPagado")
                End If
                If Not IsDBNull(Row("EstatusCancelacion")) Then
                    ' The stored number is cast directly to the enum. A value with no matching
                    ' member is still assigned and is not rejected.
                    .EstatusCancelacion = CType(Row("EstatusCancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion)
                End If
                If Not IsDBNull(Row("PSECFDICAN")) Then
                    .PSECFDICAN = Row("PSECFDICAN")
                End If
                If Not IsDBNull(Row("FolioCancelacion")) Then
                    .FolioCancelacion = Row("FolioCancelacion")
                End If
                If Not IsDBNull(Row("IDCliente")) Then
                    .IDCliente = Row("IDCliente")
                End If
                If Not IsDBNull(Row("AgrupacionId")) Then
                    .AgrupacionId = Row("AgrupacionId")
                End If
                If Not IsDBNull(Row("OpearationIdRefacturado")) Then
                    .OpearationIdRefacturado = Row("OpearationIdRefacturado")
                End If
                If Not IsDBNull(Row("EsCancelable")) Then
                    ' EsCancelable is cast to its enum in the same way, with no check that the
                    ' value is a defined member.
                    .EsCancelable = CType(Row("EsCancelable"), CLS_ComprobanteInfo.eEsCancelable)
                End If
                If Row.Table.Columns.Contains("PeriodicidadSAT") AndAlso Not IsDBNull(Row("PeriodicidadSAT")) Then
                    .PeriodicidadSAT = Row("PeriodicidadSAT")
                End If
                If Row.Table.Columns.Contains("Meses") AndAlso Not IsDBNull(Row("Meses")) Then
                    .Meses = Row("Meses")
                End If
                If Row.Table.Columns.Contains("Anio") AndAlso Not IsDBNull(Row("Anio")) Then
                    .Anio = Row("Anio")
                End If
                If Row.Table.Columns.Contains("Exportacion") AndAlso Not IsDBNull(Row("Exportacion")) Then
                    .Exportacion = Row("Exportacion")
                End If
                If Row.Table.Columns.Contains("FacAtrAdquirente") AndAlso Not IsDBNull(Row("FacAtrAdquirente")) Then
                    .FacAtrAdquirente = Row("FacAtrAdquirente")
                End If
                If Not IsDBNull(Row("MotivoSAT")) Then
                    .MotivoSAT = Row("MotivoSAT")
                End If
                If Not IsDBNull(Row("FolioSustitucion")) Then
                    .FolioSustitucion = Row("FolioSustitucion")
                End If
            End With
            Return Comprobante
        Catch ex As Exception
            ' Any cast or missing-column error reaches the caller as the same exception object,
            ' without the console message the lookups write.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up the header matching the given info through GetComprobanteAsTable and maps only its
    ''' first row. Returns Nothing when the table is Nothing or empty.
    ''' </summary>
    Public Function GetComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try

            Dim tblComprobante As DataTable = GetComprobanteAsTable(ComprobanteInfo)
            If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                Dim Row As DataRow = tblComprobante.Rows(0)
                Comprobante = GetComprobante(Row)
                ' Overwrites the book id mapped from cve_bloq with the caller's ComprobanteBookId,
                ' so the returned object always reports the caller's book.
                Comprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If
            Return Comprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds the header with the given serie and operation id across every active eFact_Cfds book.
    ''' A Nothing serie or an operation id of zero or less is rejected through the exception path.
    ''' </summary>
    Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not SerieName Is Nothing AndAlso OperationId > 0 Then

                ' The left join keeps books that have no dbmaestra entry. Their tab_enc comes back
                ' null, ToString gives "", and the loop below skips them. Books are listed from
                ' the highest cve_bloq down.
                Dim sqlBooks As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " _
                                       & "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " _
                                       & "order by b.cve_bloq desc"
                Dim tblBooks As DataTable = ExecuteDatatable(sqlBooks, ConnectionString, 90)
                Dim sql As New System.Text.StringBuilder
                If Not tblBooks Is Nothing AndAlso tblBooks.Rows.Count > 0 Then
                    For Each Row As DataRow In tblBooks.Rows
                        If Not String.IsNullOrEmpty(Row("tab_enc").ToString()) Then
                            ' "union all" is written only once the builder already holds a select,
                            ' so the query never starts with it. For example, three usable books
                            ' give select, union all, select, union all, select.
                            If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                sql.AppendLine("union all ")
                            End If
                            ' IsNull(FolioSeries,'') makes an empty SerieName also match rows
                            ' whose FolioSeries is null. Quotes in the serie are doubled, and the
                            ' integer operation id is compared as quoted text. The num_doc > 0
                            ' filter drops rows with a non-positive document number.
                            sql.AppendLine(String.Format("select {0} from {1} where IsNull({2},'') = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), Row("tab_enc").ToString().Trim(), "FolioSeries", SerieName.Replace("'", "''"), "OperationId", OperationId))
                        End If
                    Next
                End If
                ' When no book has a header table the builder stays empty. No query runs and
                ' Nothing is returned.
                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                    Dim tblComprobante As DataTable = ExecuteDatatable(sql.ToString(), ConnectionString, 90)
                    If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                        ' Only the first returned row is mapped, and matches from other books are
                        ' ignored.
                        Comprobante = GetComprobante(tblComprobante.Rows(0))
                    End If
                End If

            Else
                ' Missing parameters also pass through the Catch below, so the caller receives
                ' this text behind the method prefix.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If

        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Comprobante
    End Function

    ''' <summary>
    ''' Reads a header directly from table dbENC plus BookId, so BookId "12" reads dbENC12. No book
    ''' list is consulted.
    ''' </summary>
    Public Function GetComprobanteByBookIdNum_Doc(ByVal Num_Doc As String, ByVal BookId As String) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            ' BookId is a String compared with 0, so it is converted to a number first. A
            ' non-numeric BookId throws there and is rewrapped by the Catch.
            If (Not Num_Doc Is Nothing) AndAlso BookId > 0 Then
                Dim sql As String
                ' Num_Doc goes through CDec and is written with the invariant culture, so the
                ' number always reaches the SQL text with a period as its decimal separator,
                ' whatever the current culture. A value that does not parse as a decimal throws
                ' here.
                sql = String.Format("select * from dbENC{0} where {1} = {2} and {1} > 0", BookId, "num_doc", CDec(Num_Doc).ToString(Globalization.CultureInfo.InvariantCulture))
                Dim tblComprobante As DataTable = ExecuteDatatable(sql, ConnectionString, 90)
                If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                    Comprobante = GetComprobante(tblComprobante.Rows(0))
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Comprobante
    End Function


    ''' <summary>
    ''' Works like the two-argument overload, but searches at most MesesConsulta books whose names
    ''' sort at or below the book for the current month.
    ''' </summary>
    Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not SerieName Is Nothing AndAlso OperationId > 0 Then

                ' Builds the current month's book name as a four-digit year followed by a
                ' two-digit month, so month 7 is written as 07. The zero padding makes the string
                ' comparison on des_bloq follow calendar order for names with this prefix.
                Dim BookNow As String = String.Format("eFact_Cfds{0}{1}", Now.Year().ToString("0000"), Now.Month().ToString("00"))
                ' top(MesesConsulta) limits how many books are searched, taking the highest
                ' cve_bloq first. With MesesConsulta at 0 no books are listed, no query runs and
                ' Nothing is returned.
                Dim sqlBooks As String = String.Format("select top({0}) b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " _
                                                     & "where b.des_bloq <= '{1}' and b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " _
                                                     & "order by b.cve_bloq desc", MesesConsulta, BookNow)
                Dim tblBooks As DataTable = ExecuteDatatable(sqlBooks, ConnectionString, 90)
                Dim sql As New System.Text.StringBuilder
                If Not tblBooks Is Nothing AndAlso tblBooks.Rows.Count > 0 Then
                    For Each Row As DataRow In tblBooks.Rows
                        If Not String.IsNullOrEmpty(Row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                sql.AppendLine("union all ")
                            End If
                            ' Unlike the two-argument overload, FolioSeries is compared without
                            ' IsNull, so rows with a null serie never match, even when SerieName
                            ' is empty.
                            sql.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), Row("tab_enc").ToString().Trim(), "FolioSeries", SerieName.Replace("'", "''"), "OperationId", OperationId))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                    Dim tblComprobante As DataTable = ExecuteDatatable(sql.ToString(), ConnectionString, 90)
                    If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                        Comprobante = GetComprobante(tblComprobante.Rows(0))
                    End If
                End If

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If

        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Comprobante
    End Function

    ''' <summary>
    ''' Finds a header by serie and folio text across every active eFact_Cfds book. Only SerieName
    ''' is required, and a Nothing FolioNumber is searched as an empty string.
    ''' </summary>
    Public Function GetComprobanteBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not SerieName Is Nothing Then

                Dim sqlBooks As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " _
                                       & "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " _
                                       & "order by b.cve_bloq desc"
                ' This call and the header query below pass no third argument to ExecuteDatatable,
                ' unlike the lookups that pass 90.
                Dim tblBooks As DataTable = ExecuteDatatable(sqlBooks, ConnectionString)
                Dim sql As New System.Text.StringBuilder
                If Not tblBooks Is Nothing AndAlso tblBooks.Rows.Count > 0 Then
                    For Each Row As DataRow In tblBooks.Rows
                        If Not String.IsNullOrEmpty(Row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                sql.AppendLine("union all ")
                            End If
                            ' The folio is compared as text after IsNull(FolioNumber,0), so a
                            ' folio of "0" also matches rows with a null FolioNumber. A stored
                            ' folio of 15 becomes '15', so "015" would not match it. The serie
                            ' gets the same IsNull-to-empty treatment as in the first lookup.
                            sql.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), Row("tab_enc").ToString().Trim(), "FolioSeries", SerieName.Replace("'", "''"), "FolioNumber", If(FolioNumber, String.Empty).Replace("'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                    Dim tblComprobante As DataTable = ExecuteDatatable(sql.ToString(), ConnectionString)
                    If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                        Comprobante = GetComprobante(tblComprobante.Rows(0))
                    End If
                End If

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If

        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Comprobante
    End Function

    ''' <summary>
    ''' Finds a header by an exact UUID match across every active eFact_Cfds book. Only a Nothing
    ''' UUID is rejected.
    ''' </summary>
    Public Function GetComprobanteByUUID(ByVal UUID As String) As CLS_ComprobanteInfo
        Dim Comprobante As CLS_ComprobanteInfo = Nothing
        Try
            If Not UUID Is Nothing Then

                Dim sqlBooks As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) " _
                                       & "where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' " _
                                       & "order by b.cve_bloq desc"
                Dim tblBooks As DataTable = ExecuteDatatable(sqlBooks, ConnectionString)
                Dim sql As New System.Text.StringBuilder
                If Not tblBooks Is Nothing AndAlso tblBooks.Rows.Count > 0 Then
                    For Each Row As DataRow In tblBooks.Rows
                        If Not String.IsNullOrEmpty(Row("tab_enc").ToString()) Then
                            If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                sql.AppendLine("union all ")
                            End If
                            ' The UUID is compared as given, with quotes doubled, and is not
                            ' trimmed here, although the mapper trims the stored value when it
                            ' reads the row.
                            sql.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), Row("tab_enc").ToString().Trim(), "UUID", UUID.Replace("'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                    Dim tblComprobante As DataTable = ExecuteDatatable(sql.ToString(), ConnectionString)
                    If Not tblComprobante Is Nothing AndAlso tblComprobante.Rows.Count > 0 Then
                        ' When several books hold the same UUID, only the first row returned is
                        ' mapped.
                        Comprobante = GetComprobante(tblComprobante.Rows(0))
                    End If
                End If

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If

        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Comprobante
    End Function


#End Region


End Class
