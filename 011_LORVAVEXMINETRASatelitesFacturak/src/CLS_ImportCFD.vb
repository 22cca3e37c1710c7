' Emails each supplier the validation results for the CFD XML invoices it issued, and marks
' checked invalid invoices as deleted. The two sending methods walk a DataTable of imported rows
' and group them by issuer RFC. For each group they fill a stored email template's placeholders,
' can render a validation PDF per invoice through a Crystal report, send over the client's SMTP
' settings, and record a verification status on each row. The two DeleteInvalidSelection overloads
' take the checked rows of a DevExpress grid selection, flag the matching table rows, move their
' files to an Eliminados folder and save once. All four methods share the one class-level
' ImportCFDBAL instance, and the second delete overload works on that instance's own table instead
' of a passed one.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Email
Imports LORVAVEX.PROCNASA.DataAccessLayer.CLS_DataAccessLayer

Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Public Class CLS_ImportCFD

    ''' <summary>
    ''' The one business-layer instance every method here uses. The send methods call it to build
    ''' the HTML result table, parse invoice XML and write row statuses. The delete methods call it
    ''' to move files, build the Eliminados path and save with Update. The second
    ''' DeleteInvalidSelection overload also reads its ImportCFDXMLTable, so that table has to be
    ''' loaded on this instance before that call.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBAL = New CLS_ImportCFDBAL

    ''' <summary>
    ''' Returns how many SendEmailMessage calls were made. Rows that only receive a failure status
    ''' add nothing to the count.
    ''' </summary>
    Public Function SendResultsToSuppliers(ByVal ImportCFDXMLTable As DataTable) As Integer

        ' Any exception below ends the whole run, including a bad cast of a row value, a failed
        ' parse outside the PDF Try or a failed send. The Catch at the end rewraps it so the
        ' caller sees one prefixed message.
        Try
            Dim _Result As Integer = 0
            Dim _CertificadoBAL As New CLS_CertificadoBAL
            Dim _Certificados As DataTable = _CertificadoBAL.GetCertificadosTable


            ' A Nothing table skips all work, and the method returns 0.
            If ImportCFDXMLTable IsNot Nothing Then
                Dim _CompaniaBAL As New BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim _Company As CLS_CompaniaInfo = _CompaniaBAL.GetCompaniaInfo
                ' Resets IsResultSent on every row so that each row starts out eligible in the
                ' main loop. This method never writes that column again, so a row is skipped below
                ' only if IsResultSent gets a value some other way during the loop.
                For Each rowAux As DataRow In ImportCFDXMLTable.Rows
                    rowAux("IsResultSent") = DBNull.Value
                Next

                ' The SMTP server, port, login, password and SSL flag for every send below come
                ' from this one configuration read. The login is also passed as the sender
                ' address.
                Dim _clientConfigBusiness = New CLS_ClientConfiguration
                Dim _clientConfig = _clientConfigBusiness.GetConfig


                Dim _SupplierBAL As New CLS_SupplierBAL

                For Each _mainRow As DataRow In ImportCFDXMLTable.Rows

                    If IsDBNull(_mainRow("IsResultSent")) Then

                        ' CType on a DBNull value throws InvalidCastException. EmisorRFC,
                        ' EmisorRazonSocial, Serie, Folio and CFDXMLString must therefore hold
                        ' strings, possibly empty, on every row; a null in any of them aborts the
                        ' method through the outer Catch.
                        Dim _EmisorRFC As String = CType(_mainRow("EmisorRFC"), String).Trim
                        Dim _EmisorRazonSocial As String = CType(_mainRow("EmisorRazonSocial"), String).Trim
                        Dim _Serie As String = CType(_mainRow("Serie"), String).Trim
                        Dim _Folio As String = CType(_mainRow("Folio"), String).Trim
                        Dim _XML As String = CType(_mainRow("CFDXMLString"), String).Trim
                        Dim strTipo As String
                        ' Captures exactly one word character from the TipoDeComprobante
                        ' attribute, so TipoDeComprobante="I" gives I. When the attribute is
                        ' missing or its value is longer than one character, the match fails and
                        ' Groups(1).Value is an empty string, which then fills {@TypeVoucher}.
                        strTipo = (System.Text.RegularExpressions.Regex.Match(_XML, "TipoDeComprobante=""" & "(\w)" & """") _
                                         .Groups(1).Value)


                        ' The template is loaded again for each main row because the placeholder
                        ' replacements below overwrite its Body and Subject in place.
                        Dim _EmailTemplateBAL = New InternalBooks.CLS_EmailTemplate
                        Dim _EmailTemplate As CLS_EmailTemplateInfo = _EmailTemplateBAL.GetEmailTemplate("ResultSupplierEmail")


                        ' A non-empty RFC takes the grouped path, where every row of that issuer
                        ' is reported in one email. An empty RFC goes to the single-row
                        ' invalid-structure email further down.
                        If Not String.IsNullOrEmpty(_EmisorRFC) Then
                            ' Selects all current rows whose EmisorRFC equals the trimmed RFC. The
                            ' main row is in this set when its stored RFC has no surrounding
                            ' spaces.
                            Dim _Results = ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", _EmisorRFC), "", DataViewRowState.CurrentRows)
                            ' The recipient address comes from the first selected row, so all
                            ' invoices of one issuer go to that row's EmisorEmail. If the
                            ' selection comes back empty, indexing the first row throws and the
                            ' outer Catch ends the run.
                            Dim _BillToEmail As String = _Results(0)("EmisorEmail").ToString.Trim

                            ' The order of these checks decides the status text: a missing
                            ' template (Nothing or Id not above 0) is reported before a missing
                            ' email. Either case marks every row of the group as not sent, and
                            ' nothing is mailed.
                            If _EmailTemplate IsNot Nothing AndAlso _EmailTemplate.Id > 0 Then
                                If Not String.IsNullOrEmpty(_BillToEmail) Then

                                    Dim _Emails As String() = Split(_BillToEmail, ";")
                                    Dim _SenderList As New List(Of String)

                                    If _Emails IsNot Nothing AndAlso _Emails.Length > 0 Then
                                        For Each _MAil In _Emails

                                            _SenderList.Add(_MAil)
                                        Next

                                        Dim _Supplier As New EndUserSupplier
                                        Dim _contactUser As New CLS_ContactUserInfo

                                        ' A DBNull or empty EmisorClave leaves no contact, so the
                                        ' credential placeholders are blanked. A non-empty value
                                        ' must parse as an Integer, and CType on a non-numeric
                                        ' string throws InvalidCastException, ending the method
                                        ' through the outer Catch.
                                        If Not String.IsNullOrEmpty(If(IsDBNull((_mainRow("EmisorClave"))), "", _mainRow("EmisorClave"))) Then
                                            _contactUser = _Supplier.GetContactInfoByClaveSupplier(CType(_mainRow("EmisorClave").ToString.Trim, Integer))
                                        Else
                                            _contactUser = Nothing
                                        End If

                                        ' {@ResultTable} receives HTML built from the whole issuer
                                        ' group. The folio, serie, type and complement
                                        ' placeholders below come from the main row only. Each
                                        ' Replace swaps every occurrence of the literal,
                                        ' case-sensitive token.
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ResultTable}", ImportCFDBAL.CreateHTMLResultBody(_Results)).Replace("{@CompanyName}", _Company.RazonSocial)

                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@EmisorRFC}", _EmisorRFC)

                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@EmisorRazonSocial}", _EmisorRazonSocial)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioNumber}", _Folio)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioSerie}", _Serie)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@TypeVoucher}", strTipo)

                                        ' A null Complemento appears as N/A in the body.
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ComplementoCP}", If(IsDBNull(_mainRow("Complemento")), "N/A", _mainRow("Complemento").ToString))


                                        ' Only folio and serie are replaced in the subject. Any
                                        ' other placeholder written into a subject template stays
                                        ' as literal text.
                                        _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioNumber}", _Folio)
                                        _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioSerie}", _Serie)

                                        ' When a contact was found, its user name and password go
                                        ' into the body as plain text.
                                        If Not IsNothing(_contactUser) Then
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", _contactUser.UserName)
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", _contactUser.Password)
                                        Else
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", "")
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", "")
                                        End If

                                        '___Creando reporte de validacion

                                        Dim ListAcuseValidacion As New List(Of String)
                                        ' Maps each row whose validation PDF failed to the
                                        ' exception message. The status loop after sending uses it
                                        ' to give that row a failure status while the rest of the
                                        ' group is marked as sent.
                                        Dim ErroresAcuse As New Dictionary(Of DataRow, String)

                                        ' Walks the whole table again, matching rows on trimmed
                                        ' EmisorRFC, and builds at most one PDF for each matching
                                        ' invoice.
                                        For Each _row As DataRow In ImportCFDXMLTable.Rows

                                            If _EmisorRFC = _row("EmisorRFC").ToString.Trim Then

                                                ' The configuration is loaded once into the shared
                                                ' global and reused on later rows and later calls.
                                                ' Only its AttachResultFile flag is read here.
                                                If gInterfaseBetaConfig Is Nothing Then
                                                    gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
                                                End If

                                                ' When AttachResultFile is off, no PDFs are built
                                                ' and ErroresAcuse stays empty. The email then goes
                                                ' out without attachments, and every row in the
                                                ' group is marked as sent.
                                                If gInterfaseBetaConfig.AttachResultFile Then

                                                    ' When one report fails to build, that invoice just
                                                    ' has no PDF and is marked as not sent. The supplier
                                                    ' email still goes out with whatever attachments did
                                                    ' succeed.
                                                    Try
                                                        ' GetXmlData is called inside the Try, so an
                                                        ' unparsable XML only costs that invoice its PDF.
                                                        ' The first row of the returned table supplies the
                                                        ' certificate, subtotal and IVA parameters; a table
                                                        ' with no rows throws here and is recorded the same
                                                        ' way.
                                                        Dim _tmp = ImportCFDBAL.GetXmlData(_row("CFDXMLString").ToString)

                                                        Dim _ReportBAL As New CLS_ReportBAL()
                                                        ' The report definition is looked up by name, and
                                                        ' its Id is used to find the .rpt file.
                                                        Dim _BusinessObject As CLS_ReportInfo = _ReportBAL.GetReport("GetResultFileValidation")
                                                        Dim _ReportParamHT As Hashtable
                                                        _ReportParamHT = New Hashtable
                                                        _ReportParamHT.Add("@RFCEMISOR", _EmisorRFC)
                                                        _ReportParamHT.Add("@UUID", _row("UUID").ToString)
                                                        _ReportParamHT.Add("@CERTIFICADO", _tmp.Rows(0)("Certificado").ToString)
                                                        _ReportParamHT.Add("@SUBTOTAL", _tmp.Rows(0)("Subtotal"))
                                                        _ReportParamHT.Add("@IVA", _tmp.Rows(0)("IVA"))

                                                        ' PDFs are written under an Rpt folder in the
                                                        ' process's current directory, which is created on
                                                        ' first use. They are deleted again after the email
                                                        ' is sent.
                                                        Dim _OutPut As String = $"{Environment.CurrentDirectory}\Rpt"
                                                        If Not IO.Directory.Exists(_OutPut) Then
                                                            IO.Directory.CreateDirectory(_OutPut)
                                                        End If

                                                        ' GetRPTFilePath takes the output folder and the
                                                        ' report Id and returns the .rpt path that LoadRPT
                                                        ' opens with the parameters and the system
                                                        ' connection string.
                                                        Dim _RptFileName As Object = _ReportBAL.GetRPTFilePath(_OutPut, _BusinessObject.Id)
                                                        ' For example, a UUID of ABC-123 gives
                                                        ' AcuseValidacion_ABC-123.PDF in the Rpt folder.
                                                        Dim _PDFFileName As String = $"AcuseValidacion_{_row("UUID").ToString}.PDF"
                                                        Dim _PDFRptFileName As String = $"{_OutPut}\{_PDFFileName}"

                                                        ' Using disposes the loaded report document even
                                                        ' when ExportToDisk throws. The path is added to the
                                                        ' attachment list only after a successful export.
                                                        Using rptdoc As ReportDocument = CLS_Report.LoadRPT(_RptFileName, _ReportParamHT, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                                                            rptdoc.ExportToDisk(ExportFormatType.PortableDocFormat, _PDFRptFileName)
                                                        End Using
                                                        ListAcuseValidacion.Add(_PDFRptFileName)
                                                    Catch ex As Exception
                                                        ErroresAcuse(_row) = ex.Message
                                                    End Try

                                                End If

                                            End If

                                        Next

                                        With _clientConfig

                                            ' With at least one PDF the list is attached;
                                            ' otherwise Nothing is passed and the mail goes out
                                            ' with no attachments.
                                            If ListAcuseValidacion.Count > 0 Then
                                                SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, ListAcuseValidacion, .SmtpSSL)
                                            Else
                                                SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                            End If

                                            ' Deletion errors are swallowed. Because the Try wraps
                                            ' the whole loop, the first failure also leaves the
                                            ' remaining PDFs on disk.
                                            Try
                                                For Each _File As String In ListAcuseValidacion
                                                    IO.File.Delete(_File)
                                                Next
                                            Catch ex As Exception

                                            End Try

                                            ' Marks every invoice of this supplier as sent once
                                            ' the email call returns, except those whose
                                            ' acknowledgement PDF failed. The status covers the
                                            ' whole supplier group, not just _mainRow.
                                            For Each _rowAux As DataRow In _Results
                                                If ErroresAcuse.ContainsKey(_rowAux) Then
                                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: No se pudo generar el acuse: {ErroresAcuse(_rowAux)}")
                                                Else
                                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, True, $"Envio de resultados: {"Enviado correctamente a proveedor"}.")
                                                End If
                                            Next

                                            ' Counted once per send call, after the statuses of
                                            ' the group have been written.
                                            _Result += 1

                                        End With

                                    End If
                                Else
                                    ' The template was found but the first group row has no
                                    ' EmisorEmail. Nothing is sent, and every row of the issuer
                                    ' gets a failure status.
                                    For Each _rowAux As DataRow In _Results
                                        ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: {"El proveedor no tiene configurado un correo electrónico"}.")
                                    Next
                                End If
                            Else
                                ' No usable template was found. Nothing is sent, and every row of
                                ' the issuer gets a failure status.
                                For Each _rowAux As DataRow In _Results
                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: {"No se encontró la plantilla de correo para envio de respuesta"}.")
                                Next
                            End If

                        Else
                            ' Rows without an issuer RFC are reported as having an invalid XML
                            ' structure, using the row's own EmisorEmail. This path builds no PDF
                            ' and writes no verification status.
                            Dim _BillToEmail As String = _mainRow("EmisorEmail").ToString.Trim

                            ' Both an address and a valid template are needed. Otherwise the row
                            ' is skipped without a message and nothing is counted.
                            If Not String.IsNullOrEmpty(_BillToEmail) AndAlso _EmailTemplate IsNot Nothing AndAlso _EmailTemplate.Id > 0 Then

                                Dim _Emails As String() = Split(_BillToEmail, ";")
                                Dim _SenderList As New List(Of String)

                                If _Emails IsNot Nothing AndAlso _Emails.Length > 0 Then
                                    For Each _MAil In _Emails

                                        _SenderList.Add(_MAil)
                                    Next

                                    Dim _Supplier As New EndUserSupplier
                                    Dim _contactUser As New CLS_ContactUserInfo

                                    ' DBNull.ToString yields an empty string, so here a null
                                    ' EmisorClave is treated like an empty one.
                                    If Not String.IsNullOrEmpty(_mainRow("EmisorClave").ToString.Trim) Then
                                        _contactUser = _Supplier.GetContactInfoByClaveSupplier(CType(_mainRow("EmisorClave").ToString.Trim, Integer))
                                    Else
                                        _contactUser = Nothing
                                    End If


                                    ' {@ResultTable} gets the file name followed by a fixed
                                    ' invalid-structure text, such as "f1.xml Estructura Invalida
                                    ' del XML". {@EmisorRFC}, {@EmisorRazonSocial}, {@TypeVoucher}
                                    ' and {@ComplementoCP} are not replaced on this path and stay
                                    ' in the body as written.
                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ResultTable}", $"{_mainRow("FileName")} Estructura Invalida del XML").Replace("{@CompanyName}", _Company.RazonSocial)


                                    If Not IsNothing(_contactUser) Then
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", _contactUser.UserName)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", _contactUser.Password)
                                    Else
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", "")
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", "")
                                    End If

                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioNumber}", _Folio)
                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioSerie}", _Serie)
                                    _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioNumber}", _Folio)
                                    _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioSerie}", _Serie)

                                    With _clientConfig

                                        ' Sent without attachments, using the same SMTP settings
                                        ' and sender name as the grouped path.
                                        SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, Nothing, .SmtpSSL)

                                        _Result += 1

                                    End With

                                End If

                            End If

                        End If

                    End If

                Next

            End If
            ' Returns 0 when the table is Nothing or when no row reaches a send call.
            Return _Result

        Catch ex As Exception
            ' The new exception carries only the prefixed message and not the original as its
            ' inner exception, so its stack trace starts here. The same text is also written to
            ' the console.
            Dim _Message As String = $"CLS_ImportCFDBAL.SendResponseToProviders: {ex.Message}"
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function


    ''' <summary>
    ''' Runs the same grouping, template filling, PDF building, sending and status marking as
    ''' SendResultsToSuppliers, and returns the same send count. The two differ in where the XML is
    ''' parsed and in how Complemento is converted, both noted below. Keep the two methods in step
    ''' when changing either.
    ''' </summary>
    Public Function EnviaAcuseAProveedores(ByVal ImportCFDXMLTable As DataTable) As Integer

        Try
            Dim _Result As Integer = 0
            Dim _CertificadoBAL As New CLS_CertificadoBAL
            Dim _Certificados As DataTable = _CertificadoBAL.GetCertificadosTable


            If ImportCFDXMLTable IsNot Nothing Then
                Dim _CompaniaBAL As New BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim _Company As CLS_CompaniaInfo = _CompaniaBAL.GetCompaniaInfo
                For Each rowAux As DataRow In ImportCFDXMLTable.Rows
                    rowAux("IsResultSent") = DBNull.Value
                Next

                Dim _clientConfigBusiness = New CLS_ClientConfiguration
                Dim _clientConfig = _clientConfigBusiness.GetConfig


                Dim _SupplierBAL As New CLS_SupplierBAL

                For Each _mainRow As DataRow In ImportCFDXMLTable.Rows

                    If IsDBNull(_mainRow("IsResultSent")) Then

                        Dim _EmisorRFC As String = CType(_mainRow("EmisorRFC"), String).Trim
                        Dim _EmisorRazonSocial As String = CType(_mainRow("EmisorRazonSocial"), String).Trim
                        Dim _Serie As String = CType(_mainRow("Serie"), String).Trim
                        Dim _Folio As String = CType(_mainRow("Folio"), String).Trim
                        Dim _XML As String = CType(_mainRow("CFDXMLString"), String).Trim
                        Dim strTipo As String
                        strTipo = (System.Text.RegularExpressions.Regex.Match(_XML, "TipoDeComprobante=""" & "(\w)" & """") _
                                         .Groups(1).Value)


                        Dim _EmailTemplateBAL = New InternalBooks.CLS_EmailTemplate
                        Dim _EmailTemplate As CLS_EmailTemplateInfo = _EmailTemplateBAL.GetEmailTemplate("ResultSupplierEmail")


                        If Not String.IsNullOrEmpty(_EmisorRFC) Then
                            ' Same issuer selection as in SendResultsToSuppliers; the recipient
                            ' comes from the first selected row.
                            Dim _Results = ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", _EmisorRFC), "", DataViewRowState.CurrentRows)
                            Dim _BillToEmail As String = _Results(0)("EmisorEmail").ToString.Trim

                            If _EmailTemplate IsNot Nothing AndAlso _EmailTemplate.Id > 0 Then
                                If Not String.IsNullOrEmpty(_BillToEmail) Then

                                    Dim _Emails As String() = Split(_BillToEmail, ";")
                                    Dim _SenderList As New List(Of String)

                                    If _Emails IsNot Nothing AndAlso _Emails.Length > 0 Then
                                        For Each _MAil In _Emails

                                            _SenderList.Add(_MAil)
                                        Next

                                        Dim _Supplier As New EndUserSupplier
                                        Dim _contactUser As New CLS_ContactUserInfo

                                        If Not String.IsNullOrEmpty(If(IsDBNull((_mainRow("EmisorClave"))), "", _mainRow("EmisorClave"))) Then
                                            _contactUser = _Supplier.GetContactInfoByClaveSupplier(CType(_mainRow("EmisorClave").ToString.Trim, Integer))
                                        Else
                                            _contactUser = Nothing
                                        End If

                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ResultTable}", ImportCFDBAL.CreateHTMLResultBody(_Results)).Replace("{@CompanyName}", _Company.RazonSocial)

                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@EmisorRFC}", _EmisorRFC)

                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@EmisorRazonSocial}", _EmisorRazonSocial)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioNumber}", _Folio)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioSerie}", _Serie)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@TypeVoucher}", strTipo)

                                        ' Unlike the other method, a non-null Complemento is
                                        ' passed without ToString and relies on implicit
                                        ' conversion to String in Replace.
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ComplementoCP}", If(IsDBNull(_mainRow("Complemento")), "N/A", _mainRow("Complemento")))


                                        _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioNumber}", _Folio)
                                        _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioSerie}", _Serie)

                                        If Not IsNothing(_contactUser) Then
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", _contactUser.UserName)
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", _contactUser.Password)
                                        Else
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", "")
                                            _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", "")
                                        End If

                                        '___Creando reporte de validacion

                                        Dim _tmp As DataTable

                                        Dim ListAcuseValidacion As New List(Of String)
                                        Dim ErroresAcuse As New Dictionary(Of DataRow, String)

                                        For Each _row As DataRow In ImportCFDXMLTable.Rows

                                            If _EmisorRFC = _row("EmisorRFC").ToString.Trim Then

                                                ' GetXmlData runs here, outside the Try and before
                                                ' the AttachResultFile check. It is therefore called
                                                ' for every matching row even when no PDF is wanted.
                                                ' A parse failure escapes to the outer Catch and
                                                ' ends the whole run instead of being recorded in
                                                ' ErroresAcuse.
                                                _tmp = ImportCFDBAL.GetXmlData(_row("CFDXMLString").ToString)

                                                If gInterfaseBetaConfig Is Nothing Then
                                                    gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
                                                End If

                                                ' When the report parameters read its first row,
                                                ' _tmp holds the XML data parsed just above for the
                                                ' current row.
                                                If gInterfaseBetaConfig.AttachResultFile Then

                                                    Try

                                                        Dim _ReportBAL As New CLS_ReportBAL()
                                                        Dim _BusinessObject As CLS_ReportInfo = _ReportBAL.GetReport("GetResultFileValidation")
                                                        Dim _ReportParamHT As Hashtable
                                                        _ReportParamHT = New Hashtable
                                                        _ReportParamHT.Add("@RFCEMISOR", _EmisorRFC)
                                                        _ReportParamHT.Add("@UUID", _row("UUID").ToString)
                                                        _ReportParamHT.Add("@CERTIFICADO", _tmp.Rows(0)("Certificado").ToString)
                                                        _ReportParamHT.Add("@SUBTOTAL", _tmp.Rows(0)("Subtotal"))
                                                        _ReportParamHT.Add("@IVA", _tmp.Rows(0)("IVA"))

                                                        ' Same Rpt folder under the current directory as the
                                                        ' other method, so PDFs for the same UUID share a
                                                        ' path across both methods.
                                                        Dim _OutPut As String = $"{Environment.CurrentDirectory}\Rpt"
                                                        If Not IO.Directory.Exists(_OutPut) Then
                                                            IO.Directory.CreateDirectory(_OutPut)
                                                        End If

                                                        Dim _RptFileName As Object = _ReportBAL.GetRPTFilePath(_OutPut, _BusinessObject.Id)
                                                        Dim _PDFFileName As String = $"AcuseValidacion_{_row("UUID").ToString}.PDF"
                                                        Dim _PDFRptFileName As String = $"{_OutPut}\{_PDFFileName}"

                                                        Using rptdoc As ReportDocument = CLS_Report.LoadRPT(_RptFileName, _ReportParamHT, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                                                            rptdoc.ExportToDisk(ExportFormatType.PortableDocFormat, _PDFRptFileName)
                                                        End Using
                                                        ListAcuseValidacion.Add(_PDFRptFileName)
                                                    Catch ex As Exception
                                                        ' Only report lookup, loading and export failures
                                                        ' land here. They mark that invoice as failed while
                                                        ' the group's email still goes out.
                                                        ErroresAcuse(_row) = ex.Message
                                                    End Try

                                                End If

                                            End If

                                        Next

                                        With _clientConfig

                                            If ListAcuseValidacion.Count > 0 Then
                                                SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, ListAcuseValidacion, .SmtpSSL)
                                            Else
                                                SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                            End If

                                            Try
                                                For Each _File As String In ListAcuseValidacion
                                                    IO.File.Delete(_File)
                                                Next
                                            Catch ex As Exception

                                            End Try

                                            ' As in the other method, every row in the issuer
                                            ' group gets ResultSent. Rows with a failed PDF get it
                                            ' with False and the error text.
                                            For Each _rowAux As DataRow In _Results
                                                If ErroresAcuse.ContainsKey(_rowAux) Then
                                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: No se pudo generar el acuse: {ErroresAcuse(_rowAux)}")
                                                Else
                                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, True, $"Envio de resultados: {"Enviado correctamente a proveedor"}.")
                                                End If
                                            Next

                                            _Result += 1

                                        End With

                                    End If
                                Else
                                    For Each _rowAux As DataRow In _Results
                                        ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: {"El proveedor no tiene configurado un correo electrónico"}.")
                                    Next
                                End If
                            Else
                                For Each _rowAux As DataRow In _Results
                                    ImportCFDBAL.SetVerificationStatus(_rowAux, VerificationStatus.ResultSent, False, $"Envio de resultados: {"No se encontró la plantilla de correo para envio de respuesta"}.")
                                Next
                            End If

                        Else
                            ' RFC-less rows get the invalid-structure email exactly as in
                            ' SendResultsToSuppliers, with no attachment and no status written.
                            Dim _BillToEmail As String = _mainRow("EmisorEmail").ToString.Trim

                            If Not String.IsNullOrEmpty(_BillToEmail) AndAlso _EmailTemplate IsNot Nothing AndAlso _EmailTemplate.Id > 0 Then

                                Dim _Emails As String() = Split(_BillToEmail, ";")
                                Dim _SenderList As New List(Of String)

                                If _Emails IsNot Nothing AndAlso _Emails.Length > 0 Then
                                    For Each _MAil In _Emails

                                        _SenderList.Add(_MAil)
                                    Next

                                    Dim _Supplier As New EndUserSupplier
                                    Dim _contactUser As New CLS_ContactUserInfo

                                    If Not String.IsNullOrEmpty(_mainRow("EmisorClave").ToString.Trim) Then
                                        _contactUser = _Supplier.GetContactInfoByClaveSupplier(CType(_mainRow("EmisorClave").ToString.Trim, Integer))
                                    Else
                                        _contactUser = Nothing
                                    End If


                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@ResultTable}", $"{_mainRow("FileName")} Estructura Invalida del XML").Replace("{@CompanyName}", _Company.RazonSocial)


                                    If Not IsNothing(_contactUser) Then
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", _contactUser.UserName)
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", _contactUser.Password)
                                    Else
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@UserName}", "")
                                        _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@Password}", "")
                                    End If

                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioNumber}", _Folio)
                                    _EmailTemplate.Body = _EmailTemplate.Body.Replace("{@FolioSerie}", _Serie)
                                    _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioNumber}", _Folio)
                                    _EmailTemplate.Subject = _EmailTemplate.Subject.Replace("{@FolioSerie}", _Serie)

                                    With _clientConfig

                                        SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, $"{_Company.NombreComercial} - {"Recepcion de Facturas"}.", _SenderList, _EmailTemplate.Subject, _EmailTemplate.Body, False, True, Nothing, .SmtpSSL)

                                        _Result += 1

                                    End With

                                End If

                            End If

                        End If

                    End If

                Next

            End If
            Return _Result

        Catch ex As Exception
            ' Rewraps with the same prefixed message text as the handler in
            ' SendResultsToSuppliers.
            Dim _Message As String = $"CLS_ImportCFDBAL.SendResponseToProviders: {ex.Message}"
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function


    ''' <summary>
    ''' Marks the rows behind the checked grid rows of the given table as deleted, moves their files
    ''' to the Eliminados folder and saves through ImportCFDBAL.Update. Returns the checked count.
    ''' When the table is Nothing or empty, or nothing is checked, it ends without a Return and
    ''' gives the Integer default 0.
    ''' </summary>
    Public Function DeleteInvalidSelection(ByVal ImportCFDXMLTable As DataTable, ByVal TempGridCheckMarksSelection As GridCheckMarksSelection, ByVal XtraProgressControl1 As XtraProgressControl) As Integer

        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
            ' Captured before ClearSelection so that the return value matches the user's checks.
            Dim selected As Integer = TempGridCheckMarksSelection.SelectedCount

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para eliminar.", "Aviso")
            Else
                If TempGridCheckMarksSelection IsNot Nothing Then
                    ' GetSelectedRow(i) gives the DataRowView of each checked row. A row with a
                    ' null NUM_DOC is passed over.
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim _rowView As DataRowView = TempGridCheckMarksSelection.GetSelectedRow(i)

                        If Not IsDBNull(_rowView("NUM_DOC")) Then
                            ' The filter is built as a numeric comparison, so NUM_DOC must be
                            ' numeric. Every row sharing that document number is handled together;
                            ' for example, NUM_DOC 42 selects all rows with 42.
                            Dim _rows() As DataRow = ImportCFDXMLTable.Select(String.Format("NUM_DOC = {0}", _rowView("NUM_DOC")))

                            For Each _rowAux As DataRow In _rows
                                _rowAux("Imported") = True

                                ' Flips the sign, so 42 becomes -42, and the row no longer matches
                                ' its original document number in later filters.
                                _rowAux("NUM_DOC") = Convert.ToInt32(_rowAux("NUM_DOC")) * -1


                                _rowAux("IsValid") = False

                                ' The file is moved before CFDFileName is overwritten, because
                                ' MoveToDeleteFolder is given the current path.
                                ImportCFDBAL.MoveToDeleteFolder(_rowAux("CFDFileName").ToString.Trim)

                                Dim destination As String = Path.Combine(ImportCFDBAL.ProcessedDirectory, $"{ImportCFDBAL.CFDDirection.ToString}\Eliminados\{_rowAux("FileName").ToString}")
                                ' The stored path now points to ProcessedDirectory, then the
                                ' CFDDirection name, then Eliminados, then FileName. For example,
                                ' with FileName f1.xml the path ends in Eliminados\f1.xml.
                                _rowAux("CFDFileName") =
                                        Path.Combine(ImportCFDBAL.ProcessedDirectory, $"{ImportCFDBAL.CFDDirection.ToString}\Eliminados\{_rowAux("FileName").ToString}")

                            Next
                        End If
                    Next
                    ' One Update call after the loop saves all the flag, number and path changes
                    ' of the batch. The checks are then cleared so the grid shows no selection.
                    ImportCFDBAL.Update()
                    TempGridCheckMarksSelection.ClearSelection()
                End If
                Return selected
            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but reads and changes the table held by ImportCFDBAL
    ''' instead of a passed one. It only does work after that table has been loaded and has rows.
    ''' </summary>
    Public Function DeleteInvalidSelection(ByVal TempGridCheckMarksSelection As GridCheckMarksSelection, ByVal XtraProgressControl1 As XtraProgressControl) As Integer

        If ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then
            Dim selected As Integer = TempGridCheckMarksSelection.SelectedCount

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para eliminar.", "Aviso")
            Else
                If TempGridCheckMarksSelection IsNot Nothing Then
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim _rowView As DataRowView = TempGridCheckMarksSelection.GetSelectedRow(i)

                        If Not IsDBNull(_rowView("NUM_DOC")) Then
                            ' The filter runs on ImportCFDBAL's own table, so the grid's checked
                            ' rows must come from that same data for the NUM_DOC values to match.
                            Dim _rows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select(String.Format("NUM_DOC = {0}", _rowView("NUM_DOC")))

                            For Each _rowAux As DataRow In _rows
                                _rowAux("Imported") = True

                                _rowAux("NUM_DOC") = Convert.ToInt32(_rowAux("NUM_DOC")) * -1


                                _rowAux("IsValid") = False

                                ' As above, the file is moved from its current path before
                                ' CFDFileName is rewritten to the Eliminados location.
                                ImportCFDBAL.MoveToDeleteFolder(_rowAux("CFDFileName").ToString.Trim)

                                Dim destination As String = Path.Combine(ImportCFDBAL.ProcessedDirectory, $"{ImportCFDBAL.CFDDirection.ToString}\Eliminados\{_rowAux("FileName").ToString}")
                                _rowAux("CFDFileName") =
                                        Path.Combine(ImportCFDBAL.ProcessedDirectory, $"{ImportCFDBAL.CFDDirection.ToString}\Eliminados\{_rowAux("FileName").ToString}")

                            Next
                        End If
                    Next
                    ' Saves the batch through the same ImportCFDBAL whose table was just changed.
                    ImportCFDBAL.Update()
                    TempGridCheckMarksSelection.ClearSelection()
                End If
                ' Returns the count captured before ClearSelection; every other path returns 0.
                Return selected
            End If
        Else

        End If
    End Function



End Class
