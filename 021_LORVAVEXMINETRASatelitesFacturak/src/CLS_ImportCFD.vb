' Emails supplier-import validation results to each issuing supplier and removes invalid imported
' vouchers from a grid selection, working through a CLS_ImportCFDBAL instance that holds the
' import table, folder paths and status updates. The two sending methods walk a DataTable of
' imported CFD rows, group them by issuer RFC, fill an email template with per-supplier data and,
' when the shared interface configuration asks for it, attach one validation-receipt PDF per
' voucher before sending through the client SMTP settings. After each send, every voucher in the
' group is stamped through SetVerificationStatus with success or with the reason it could not be
' handled. The deletion overloads flag selected rows as imported and invalid, negate their
' NUM_DOC, move their files into an Eliminados folder, then persist through Update and clear the
' grid selection.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Xml
imports System.Net.Mail
Imports System.Text

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.PROCNASA.DataService

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports DevExpress.XtraPrinting.Drawing
Imports System.Web

#End Region
''' <summary>
''' Thin layer above CLS_ImportCFDBAL that adds email dispatch, PDF receipt generation and
''' grid-driven deletion; every data change passes through the single business-layer instance held
''' in the field below.
''' </summary>
Public Class CLS_ImportCFD
    ''' <summary>
    ''' Created once in the constructor and shared by all methods here, so the deletion overload
    ''' without a table argument depends on whatever ImportCFDXMLTable this instance already holds.
    ''' </summary>
    Dim ImportCFDBAL As CLS_ImportCFDBAL

    ''' <summary>
    ''' The business layer must exist before any method runs because every path reads or writes
    ''' through it.
    ''' </summary>
    Sub New()
        ImportCFDBAL = New CLS_ImportCFDBAL
    End Sub

    ''' <summary>
    ''' Returns how many emails were handed to the mail sender, counting one per supplier group with
    ''' a valid RFC and one per RFC-less row that had an address and a template. Any exception
    ''' aborts the whole run and is rethrown with a prefixed message, so a count is only returned
    ''' when no send failed.
    ''' </summary>
    Public Function SendResultsToSuppliers(ByVal ImportCFDXMLTable As DataTable) As Integer
        Try
            Dim EmailsSent As Integer = 0
            Dim ObjCertificado As New CLS_CertificadoBAL
            ObjCertificado.GetCertificadosTable()
            ' A Nothing table skips all work and the method returns 0.
            If (Not (ImportCFDXMLTable Is Nothing)) Then
                ' Company data is read once and reused for the company-name placeholder in the
                ' body and the sender display name of every email.
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
                ' Resets the flag on every row first, so at the start of a run every row counts as
                ' pending regardless of earlier runs.
                For Each ImportCFDXMLRow As DataRow In ImportCFDXMLTable.Rows
                    ImportCFDXMLRow("IsResultSent") = DBNull.Value
                Next
                ' SMTP settings are read once and shared by every send in this call.
                Dim ClientConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.Businesslayer.CLS_ClientConfiguration().GetConfig
                Dim SupplierBAL As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                For Each ImportCFDXMLRow As DataRow In ImportCFDXMLTable.Rows
                    ' Only rows whose IsResultSent is still DBNull are processed; after the reset
                    ' above, a row is skipped only if it received a value during this loop.
                    If (IsDBNull(ImportCFDXMLRow("IsResultSent"))) Then
                        Dim EmisorRFC As String = ImportCFDXMLRow("EmisorRFC").ToString().Trim()
                        Dim EmisorRazonSocial As String = ImportCFDXMLRow("EmisorRazonSocial").ToString().Trim()
                        Dim Serie As String = ImportCFDXMLRow("Serie").ToString().Trim()
                        Dim Folio As String = ImportCFDXMLRow("Folio").ToString().Trim()
                        ' Crea una expresion regular y obtiene el primer grupo
                        Dim TipoComprobante As String = System.Text.RegularExpressions.Regex.Match(ImportCFDXMLRow("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").Groups(1).Value
                        ' Fetched inside the loop, once per row, before the substitutions below
                        ' rewrite Body and Subject in place.
                        Dim EmailTemplate As eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = New eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate("ResultSupplierEmail")
                        ' A non-empty RFC sends one grouped email for all vouchers of that issuer;
                        ' an empty RFC drops to the branch that reports an unreadable XML
                        ' structure for this single file.
                        If (Not String.IsNullOrEmpty(EmisorRFC)) Then
                            ' Single quotes are doubled so the RFC is a valid DataTable.Select
                            ' literal, for example O'X becomes 'O''X'; only current rows are
                            ' returned, and they are the same DataRow objects as in the table,
                            ' which the ReportErrors lookup further down depends on.
                            Dim NewCFDVoucherRows As DataRow() = (ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", EmisorRFC.Replace("'", "''")), "", DataViewRowState.CurrentRows))
                            ' The address of the first matching row is used for the whole RFC
                            ' group, so the other rows' EmisorEmail values are not consulted.
                            Dim Email As String = NewCFDVoucherRows(0)("EmisorEmail").ToString().Trim()
                            ' A template counts as found only when it is not Nothing and has a
                            ' positive Id; otherwise every voucher of the group gets a failure
                            ' status and no email is sent.
                            If (EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0) Then
                                    If (Not String.IsNullOrEmpty(Email)) Then
                                        Dim Emails As String() = Split(Email, ";", , CompareMethod.Binary)
                                        Dim ListEmails As List(Of String) = New List(Of String)
                                        If ((Emails Is Nothing) = False AndAlso Emails.Length > 0) Then
                                            For Each EmailAccount As String In Emails
                                                ListEmails.Add(EmailAccount)
                                            Next
                                            Dim EndUserSupplier As eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier = New eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier
                                            Dim ContactUserInfo As eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                            ' EmisorClave is tested with DBNull mapped to an empty
                                            ' string, so both a null and an empty key leave
                                            ' ContactUserInfo as Nothing and the credential
                                            ' placeholders are blanked below.
                                            If (Not (System.String.IsNullOrEmpty(If(IsDBNull(ImportCFDXMLRow("EmisorClave")), "", ImportCFDXMLRow("EmisorClave"))))) Then
                                                ContactUserInfo = EndUserSupplier.GetContactInfoByClaveSupplier(ImportCFDXMLRow("EmisorClave").ToString().Trim())
                                            Else
                                                ContactUserInfo = Nothing
                                            End If

                                            ' The result table is inserted before the other
                                            ' placeholders are replaced, so placeholder text
                                            ' appearing inside the HTML produced by
                                            ' CreateHTMLResultBody is substituted by the later
                                            ' calls as well.
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@ResultTable}", ImportCFDBAL.CreateHTMLResultBody(NewCFDVoucherRows)).Replace("{@CompanyName}", CompaniaInfo.RazonSocial)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@EmisorRFC}", EmisorRFC)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@EmisorRazonSocial}", EmisorRazonSocial)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioNumber}", Folio)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioSerie}", Serie)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@TypeVoucher}", TipoComprobante)
                                            ' A null Complemento is shown as N/A; any other value
                                            ' is written as its string form.
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@ComplementoCP}", If(IsDBNull(ImportCFDXMLRow("Complemento")) = True, "N/A", ImportCFDXMLRow("Complemento").ToString()))

                                            ' Only the folio number and series are substituted in
                                            ' the subject; other placeholders in it stay as
                                            ' written.
                                            EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioNumber}", Folio)
                                            EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioSerie}", Serie)

                                            ' With no contact record the user name and password
                                            ' placeholders are replaced by empty strings so no
                                            ' literal placeholder reaches the recipient.
                                            If (IsNothing(ContactUserInfo) = False) Then
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", ContactUserInfo.UserName)
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", ContactUserInfo.Password)
                                            Else
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", "")
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", "")
                                            End If
                                            ' Collects the full paths of the PDFs that were
                                            ' created, used both as attachments and for the
                                            ' cleanup after sending.
                                            Dim ListReportFiles As List(Of String) = New List(Of String)
                                            '14/07/2021 Ticket 27975-Respuestas InterFacturas--Agregar este Reporte Archivo Acuse.

                                            Dim ReportErrors As New Dictionary(Of DataRow, String)
                                            ' Scans the whole table again rather than
                                            ' NewCFDVoucherRows, comparing trimmed RFC values, so
                                            ' a row matches here by trimmed text even if Select
                                            ' compared the untrimmed column.
                                            For Each CFDTableRow As DataRow In ImportCFDXMLTable.Rows
                                                If EmisorRFC = CFDTableRow("EmisorRFC").ToString().Trim() Then
                                                    ' The interface configuration is loaded on first use
                                                    ' and kept in a module-level field, so later rows
                                                    ' and later calls reuse the same settings.
                                                    If (MOD_General.gInterfaseBetaConfig Is Nothing) Then
                                                        MOD_General.gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
                                                    End If
                                                    ' When AttachResultFile is off, no PDFs are made,
                                                    ' the list stays empty and the email goes out
                                                    ' without attachments.
                                                    If MOD_General.gInterfaseBetaConfig.AttachResultFile Then
                                                        Try
                                                            ' Inside the per-row Try, so an XML parse failure or
                                                            ' missing columns are recorded for this voucher and
                                                            ' the loop continues with the next row.
                                                            Dim dtDatosXml As DataTable = ImportCFDBAL.GetXmlData(CFDTableRow("CFDXMLString").ToString())
                                                            Dim BAL As New eBook.BusinessLayer.CLS_ReportBAL
                                                            ' The report is looked up by name, and its Id is
                                                            ' used below to locate the report definition file.
                                                            Dim BookReport As eBook.EntityObjects.CLS_ReportInfo = BAL.GetReport("GetResultFileValidation")
                                                            Dim Parameters As New Hashtable
                                                            Parameters.Add("@RFCEMISOR", EmisorRFC)
                                                            Parameters.Add("@UUID", CFDTableRow("UUID").ToString())
                                                            ' Certificate, subtotal and tax come from the first
                                                            ' row of the parsed XML data; an empty result makes
                                                            ' Rows(0) throw, which lands in the Catch below.
                                                            Parameters.Add("@CERTIFICADO", dtDatosXml.Rows(0).Item("Certificado").ToString())
                                                            Parameters.Add("@SUBTOTAL", dtDatosXml.Rows(0).Item("Subtotal"))
                                                            Parameters.Add("@IVA", dtDatosXml.Rows(0).Item("IVA"))

                                                            ' Uses the process working directory, so output
                                                            ' lands wherever the application was started from;
                                                            ' the folder is created when missing.
                                                            Dim Directorypath As String = String.Format("{0}\Rpt", Environment.CurrentDirectory)
                                                            If Not System.IO.Directory.Exists(Directorypath) Then
                                                                System.IO.Directory.CreateDirectory(Directorypath)
                                                            End If
                                                            ' Resolves the report definition for the found
                                                            ' report inside the Rpt folder.
                                                            Dim PathReportName = BAL.GetRPTFilePath(Directorypath, BookReport.Id)
                                                            ' One PDF per voucher named after its UUID, for
                                                            ' example AcuseValidacion_ABC.PDF for UUID ABC, so
                                                            ' two rows with the same UUID would write to the
                                                            ' same file.
                                                            Dim FileReportName = String.Format("AcuseValidacion_{0}.PDF", CFDTableRow("UUID").ToString())
                                                            Dim UNCFileReportName = String.Format("{0}\{1}", Directorypath, FileReportName)
                                                            ' The Using block disposes the report document once
                                                            ' the export to PDF is finished, before the file is
                                                            ' attached.
                                                            Using rptDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(PathReportName, Parameters, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                                                                rptDocument.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, UNCFileReportName)
                                                            End Using
                                                            ' Added only after a successful export, so a failed
                                                            ' row contributes an error entry instead of a path.
                                                            ListReportFiles.Add(UNCFileReportName)
                                                        Catch ex As Exception
                                                            ' Indexer assignment overwrites any earlier message
                                                            ' for the same row.
                                                            ReportErrors(CFDTableRow) = ex.Message
                                                        End Try
                                                    End If
                                                End If
                                            Next

                                            Dim Config = ClientConfig
                                            ' Sends once per group; the attachment argument is the
                                            ' list when at least one PDF exists and Nothing
                                            ' otherwise. The SMTP login is passed as the sender
                                            ' address and the display name is the trade name
                                            ' followed by " - Recepcion de Facturas.".
                                            If (ListReportFiles.Count > 0) Then
                                                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(Config.SmtpServer, Config.SmtpPort, Config.SmtpLogin, Config.SmtpPass, Config.SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                                  ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, ListReportFiles, Config.SmtpSSL)
                                            Else
                                                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(Config.SmtpServer, Config.SmtpPort, Config.SmtpLogin, Config.SmtpPass, Config.SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                                  ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing, Config.SmtpSSL)
                                            End If
                                            Config = Nothing
                                            ' Deletes the temporary PDFs after sending; any error
                                            ' is swallowed, and because the loop sits inside the
                                            ' Try, the first failed delete stops the removal of
                                            ' the remaining files.
                                            Try
                                                For Each ReportFile As String In ListReportFiles
                                                    File.Delete(ReportFile)
                                                Next
                                            Catch ex As Exception
                                            End Try


                                            ' Every voucher of the group is stamped SentResponse:
                                            ' rows whose receipt failed get False with the error
                                            ' text, all others get True.
                                            For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                                If ReportErrors.ContainsKey(NewCFDVoucher) Then
                                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, String.Format("Envio de resultados: No se pudo generar el acuse: {0}", ReportErrors(NewCFDVoucher)))
                                                Else
                                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, True, "Envio de resultados: Enviado correctamente a proveedor.")
                                                End If
                                            Next
                                            ' Counted once per group after the send call returned
                                            ' without throwing.
                                            EmailsSent += 1
                                        End If
                                    Else
                                        ' An empty address for the group marks every voucher of
                                        ' the RFC as not sent with a missing-email message.
                                        For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                            ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, "Envio de resultados: El proveedor no tiene configurado un correo electrónico.")
                                        Next
                                    End If
                            Else
                                ' A missing or unsaved template marks every voucher of the RFC as
                                ' not sent.
                                For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, "Envio de resultados: No se encontró la plantilla de correo para envio de respuesta.")
                                Next
                            End If
                        Else
                            ' Without an RFC the row's own address is used, since there is no
                            ' group to look up.
                            Dim Email As String = ImportCFDXMLRow("EmisorEmail").ToString().Trim()
                            ' Address and a valid template are both required; if either is absent
                            ' nothing is sent and, unlike the RFC branch, no status is written for
                            ' the row.
                            If (Not (System.String.IsNullOrEmpty(Email)) AndAlso EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0) Then
                                Dim Emails As String() = Split(Email, ";", , CompareMethod.Binary)
                                Dim ListEmails As List(Of String) = New List(Of String)
                                If ((Emails Is Nothing) = False AndAlso Emails.Length > 0) Then
                                    For Each EmailAccount As String In Emails
                                        ListEmails.Add(EmailAccount)
                                    Next
                                    Dim EndUserSupplier As eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier = New eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier
                                    Dim ContactUserInfo As eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                    ' DBNull.ToString gives an empty string, so a null key also
                                    ' leaves ContactUserInfo as Nothing here.
                                    If (Not String.IsNullOrEmpty(ImportCFDXMLRow("EmisorClave").ToString().Trim())) Then
                                        ContactUserInfo = EndUserSupplier.GetContactInfoByClaveSupplier(ImportCFDXMLRow("EmisorClave").ToString().Trim())
                                    Else
                                        ContactUserInfo = Nothing
                                    End If
                                    ' The result table placeholder becomes the file name followed
                                    ' by the invalid-structure text, because there is no parsed
                                    ' voucher data to tabulate.
                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@ResultTable}", String.Format("{0} Estructura Invalida del XML", ImportCFDXMLRow("FileName"))).Replace("{@CompanyName}", CompaniaInfo.RazonSocial)
                                    If (IsNothing(ContactUserInfo) = False) Then
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", ContactUserInfo.UserName)
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", ContactUserInfo.Password)
                                    Else
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", "")
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", "")
                                    End If

                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioNumber}", Folio)
                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioSerie}", Serie)

                                    EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioNumber}", Folio)
                                    EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioSerie}", Serie)

                                    ' Sent without attachments, because no receipt can be produced
                                    ' for a file whose XML could not be read.
                                    With ClientConfig
                                        PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                          ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                    End With
                                    ' Counts the single-file email toward the returned total.
                                    EmailsSent += 1
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Reached only when no exception escaped, including when the table was Nothing.
            Return EmailsSent
        Catch Ex As Exception
            ' Writes the message to the console and rethrows a new Exception carrying only the
            ' prefixed text.
            Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.SendResponseToProviders: {0}", Ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' Same grouping, templating, receipt and status flow as SendResultsToSuppliers, returning the
    ''' number of emails sent; the differences are in where the voucher XML is parsed and how
    ''' Complemento is written into the body.
    ''' </summary>
    Public Function EnviaAcuseAProveedores(ByVal ImportCFDXMLTable As DataTable) As Integer
        Try
            Dim EmailsSent As Integer = 0
            Dim ObjCertificado As New CLS_CertificadoBAL
            ObjCertificado.GetCertificadosTable()
            If (Not (ImportCFDXMLTable Is Nothing)) Then
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
                For Each ImportCFDXMLRow As DataRow In ImportCFDXMLTable.Rows
                    ImportCFDXMLRow("IsResultSent") = DBNull.Value
                Next
                Dim ClientConfig As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.Businesslayer.CLS_ClientConfiguration().GetConfig
                Dim SupplierBAL As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                For Each ImportCFDXMLRow As DataRow In ImportCFDXMLTable.Rows
                    If (IsDBNull(ImportCFDXMLRow("IsResultSent"))) Then
                        Dim EmisorRFC As String = ImportCFDXMLRow("EmisorRFC").ToString().Trim()
                        Dim EmisorRazonSocial As String = ImportCFDXMLRow("EmisorRazonSocial").ToString().Trim()
                        Dim Serie As String = ImportCFDXMLRow("Serie").ToString().Trim()
                        Dim Folio As String = ImportCFDXMLRow("Folio").ToString().Trim()
                        ' Crea una expresion regular y obtiene el primer grupo
                        Dim TipoComprobante As String = System.Text.RegularExpressions.Regex.Match(ImportCFDXMLRow("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").Groups(1).Value
                        Dim EmailTemplate As eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = New eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate("ResultSupplierEmail")
                        If (Not String.IsNullOrEmpty(EmisorRFC)) Then
                            ' Same escaped RFC filter as in the result-sending method; the
                            ' returned rows are the table's own DataRow objects and are later used
                            ' as ReportErrors keys.
                            Dim NewCFDVoucherRows As DataRow() = (ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", EmisorRFC.Replace("'", "''")), "", DataViewRowState.CurrentRows))
                            Dim Email As String = NewCFDVoucherRows(0)("EmisorEmail").ToString().Trim()
                            If (EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0) Then
                                    If (Not String.IsNullOrEmpty(Email)) Then
                                        Dim Emails As String() = Split(Email, ";", , CompareMethod.Binary)
                                        Dim ListEmails As List(Of String) = New List(Of String)
                                        If ((Emails Is Nothing) = False AndAlso Emails.Length > 0) Then
                                            For Each EmailAccount As String In Emails
                                                ListEmails.Add(EmailAccount)
                                            Next
                                            Dim EndUserSupplier As eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier = New eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier
                                            Dim ContactUserInfo As eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                            ' A null or empty EmisorClave leaves the credential
                                            ' placeholders blank instead of calling the contact
                                            ' lookup.
                                            If (Not (System.String.IsNullOrEmpty(If(IsDBNull(ImportCFDXMLRow("EmisorClave")), "", ImportCFDXMLRow("EmisorClave"))))) Then
                                                ContactUserInfo = EndUserSupplier.GetContactInfoByClaveSupplier(ImportCFDXMLRow("EmisorClave").ToString().Trim())
                                            Else
                                                ContactUserInfo = Nothing
                                            End If

                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@ResultTable}", ImportCFDBAL.CreateHTMLResultBody(NewCFDVoucherRows)).Replace("{@CompanyName}", CompaniaInfo.RazonSocial)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@EmisorRFC}", EmisorRFC)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@EmisorRazonSocial}", EmisorRazonSocial)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioNumber}", Folio)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioSerie}", Serie)
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@TypeVoucher}", TipoComprobante)
                                            ' Here the Complemento value is passed without an
                                            ' explicit string conversion, while a null still
                                            ' becomes N/A.
                                            EmailTemplate.Body = EmailTemplate.Body.Replace("{@ComplementoCP}", If(IsDBNull(ImportCFDXMLRow("Complemento")), "N/A", ImportCFDXMLRow("Complemento")))

                                            EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioNumber}", Folio)
                                            EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioSerie}", Serie)

                                            If (IsNothing(ContactUserInfo) = False) Then
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", ContactUserInfo.UserName)
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", ContactUserInfo.Password)
                                            Else
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", "")
                                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", "")
                                            End If
                                            Dim ListReportFiles As List(Of String) = New List(Of String)
                                            '14/07/2021 Ticket 27975-Respuestas InterFacturas--Agregar este Reporte Archivo Acuse.
                                            Dim ReportErrors As New Dictionary(Of DataRow, String)
                                            For Each CFDTableRow As DataRow In ImportCFDXMLTable.Rows
                                                If EmisorRFC = CFDTableRow("EmisorRFC").ToString().Trim() Then
                                                    ' Parsed before the AttachResultFile check and
                                                    ' outside the per-row Try, so it runs even when no
                                                    ' PDF will be made, and a parse exception reaches
                                                    ' the outer Catch and ends the whole run instead of
                                                    ' being recorded in ReportErrors.
                                                    Dim dtDatosXml As DataTable = ImportCFDBAL.GetXmlData(CFDTableRow("CFDXMLString").ToString())
                                                    If MOD_General.gInterfaseBetaConfig Is Nothing Then

                                                        MOD_General.gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()


                                                    End If
                                                    ' Same lazily cached configuration flag decides
                                                    ' whether a receipt PDF is generated for this row.
                                                    If MOD_General.gInterfaseBetaConfig.AttachResultFile Then
                                                        Try
                                                            Dim BAL As New eBook.BusinessLayer.CLS_ReportBAL
                                                            Dim BookReport As eBook.EntityObjects.CLS_ReportInfo = BAL.GetReport("GetResultFileValidation")
                                                            Dim Parameters As New Hashtable
                                                            Parameters.Add("@RFCEMISOR", EmisorRFC)
                                                            Parameters.Add("@UUID", CFDTableRow("UUID").ToString())
                                                            Parameters.Add("@CERTIFICADO", dtDatosXml.Rows(0).Item("Certificado").ToString())
                                                            Parameters.Add("@SUBTOTAL", dtDatosXml.Rows(0).Item("Subtotal"))
                                                            Parameters.Add("@IVA", dtDatosXml.Rows(0).Item("IVA"))

                                                            Dim Directorypath As String = String.Format("{0}\Rpt", Environment.CurrentDirectory)
                                                            If Not System.IO.Directory.Exists(Directorypath) Then
                                                                System.IO.Directory.CreateDirectory(Directorypath)
                                                            End If
                                                            ' The report definition path is resolved inside the
                                                            ' Rpt folder from the report Id, as in the
                                                            ' result-sending method.
                                                            Dim PathReportName = BAL.GetRPTFilePath(Directorypath, BookReport.Id)
                                                            Dim FileReportName = String.Format("AcuseValidacion_{0}.PDF", CFDTableRow("UUID").ToString())
                                                            Dim UNCFileReportName = String.Format("{0}\{1}", Directorypath, FileReportName)
                                                            Using rptDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(PathReportName, Parameters, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                                                                rptDocument.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, UNCFileReportName)
                                                            End Using
                                                            ListReportFiles.Add(UNCFileReportName)
                                                        Catch ex As Exception
                                                            ReportErrors(CFDTableRow) = ex.Message
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                            Dim Config = ClientConfig
                                            ' Attaches the receipts only when at least one PDF was
                                            ' exported; otherwise the email still goes out with
                                            ' Nothing for attachments.
                                            If (ListReportFiles.Count > 0) Then
                                                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(Config.SmtpServer, Config.SmtpPort, Config.SmtpLogin, Config.SmtpPass, Config.SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                                  ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, ListReportFiles, Config.SmtpSSL)
                                            Else
                                                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(Config.SmtpServer, Config.SmtpPort, Config.SmtpLogin, Config.SmtpPass, Config.SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                                  ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing, Config.SmtpSSL)
                                            End If
                                            Config = Nothing
                                            ' Cleanup errors are ignored, and the first failed
                                            ' delete skips the remaining files.
                                            Try
                                                For Each ReportFile As String In ListReportFiles
                                                    File.Delete(ReportFile)
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            ' Status per voucher mirrors the result-sending
                                            ' method: failed receipts are marked False with their
                                            ' message, the rest True.
                                            For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                                If ReportErrors.ContainsKey(NewCFDVoucher) Then
                                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, String.Format("Envio de resultados: No se pudo generar el acuse: {0}", ReportErrors(NewCFDVoucher)))
                                                Else
                                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, True, "Envio de resultados: Enviado correctamente a proveedor.")
                                                End If
                                            Next
                                            EmailsSent += 1
                                        End If
                                    Else
                                        For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                            ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, "Envio de resultados: El proveedor no tiene configurado un correo electrónico.")
                                        Next
                                    End If
                            Else
                                For Each NewCFDVoucher As DataRow In NewCFDVoucherRows
                                    ImportCFDBAL.SetVerificationStatus(NewCFDVoucher, ImportInvalidVoucherState.SentResponse, False, "Envio de resultados: No se encontró la plantilla de correo para envio de respuesta.")
                                Next
                            End If
                        Else
                            Dim Email As String = ImportCFDXMLRow("EmisorEmail").ToString().Trim()
                            If (Not (System.String.IsNullOrEmpty(Email)) AndAlso EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0) Then
                                Dim Emails As String() = Split(Email, ";", , CompareMethod.Binary)
                                Dim ListEmails As List(Of String) = New List(Of String)
                                If ((Emails Is Nothing) = False AndAlso Emails.Length > 0) Then
                                    For Each EmailAccount As String In Emails
                                        ListEmails.Add(EmailAccount)
                                    Next
                                    Dim EndUserSupplier As eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier = New eBOOK.BusinessLayer.DefaultBooks.EndUserSupplier
                                    Dim ContactUserInfo As eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                    If (Not String.IsNullOrEmpty(ImportCFDXMLRow("EmisorClave").ToString().Trim())) Then
                                        ContactUserInfo = EndUserSupplier.GetContactInfoByClaveSupplier(ImportCFDXMLRow("EmisorClave").ToString().Trim())
                                    Else
                                        ContactUserInfo = Nothing
                                    End If

                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@ResultTable}", String.Format("{0} Estructura Invalida del XML", ImportCFDXMLRow("FileName"))).Replace("{@CompanyName}", CompaniaInfo.RazonSocial)
                                    If (IsNothing(ContactUserInfo) = False) Then
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", ContactUserInfo.UserName)
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", ContactUserInfo.Password)
                                    Else
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@UserName}", "")
                                        EmailTemplate.Body = EmailTemplate.Body.Replace("{@Password}", "")
                                    End If

                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioNumber}", Folio)
                                    EmailTemplate.Body = EmailTemplate.Body.Replace("{@FolioSerie}", Serie)

                                    EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioNumber}", Folio)
                                    EmailTemplate.Subject = EmailTemplate.Subject.Replace("{@FolioSerie}", Serie)

                                    With ClientConfig
                                        PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepcion de Facturas.", CompaniaInfo.NombreComercial),
                                                                                          ListEmails, EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                    End With
                                    EmailsSent += 1
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            Return EmailsSent
        Catch Ex As Exception
            ' The prefix text is the same as in the result-sending method, so a console line alone
            ' does not tell the two callers apart.
            Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.SendResponseToProviders: {0}", Ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function


    ''' <summary>
    ''' Soft-deletes the rows ticked in the grid from the given table, returning how many rows were
    ''' selected; with an empty table, or when nothing is selected and a notice is shown, the
    ''' function ends without a Return and yields the Integer default 0.
    ''' </summary>
    Function DeleteInvalidSelection(ByVal ImportCFDXMLTable As DataTable,
                                   ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection,
                                   ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl) As Integer

        ' A Nothing or empty table skips everything, and the selection is not inspected.
        If (ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0) Then

            ' Captured before ClearSelection runs, since clearing resets the selection count.
            Dim DeletedCount As Integer = TempGridCheckMarksSelection.SelectedCount
            ' SelectedCount is read here before the Nothing check below, so that check only guards
            ' the deletion block.
            If (TempGridCheckMarksSelection.SelectedCount = 0) Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para eliminar.", "Aviso")
            Else
                If (TempGridCheckMarksSelection IsNot Nothing) Then
                    ' Iterates by selection index from 0 to SelectedCount - 1; each selected item
                    ' is cast to a DataRowView, so the grid must be bound to a DataView of rows.
                    For j As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim TempSelectedRowView As DataRowView = DirectCast(TempGridCheckMarksSelection.GetSelectedRow(j), DataRowView)
                        ' Selected rows without a NUM_DOC are skipped, because there is no key to
                        ' look up.
                        If (IsDBNull(TempSelectedRowView.Item("NUM_DOC")) = False) Then
                            ' NUM_DOC is formatted unquoted, so the filter compares numerically;
                            ' for NUM_DOC 15 the expression is NUM_DOC = 15 and every row with
                            ' that number is affected.
                            Dim drs As System.Data.DataRow() = ImportCFDXMLTable.Select(String.Format("NUM_DOC = {0}", TempSelectedRowView.Item("NUM_DOC")))
                            For Each ImportedDR As DataRow In drs
                                'Encontrar el CFD en el XMLTable (ImportCFDXMLTable) y actualizar el estado Importado
                                ImportedDR("Imported") = True
                                ' Negates the number to mark the row as deleted while keeping its
                                ' value, for example 15 becomes -15; selecting the same row again
                                ' in a later call would find it by -15 and turn it back to 15.
                                ImportedDR("NUM_DOC") = Convert.ToInt32(ImportedDR("NUM_DOC")) * -1
                                ImportedDR("IsValid") = False
                                ' Moves the file using the path stored before it is rewritten
                                ' below.
                                ImportCFDBAL.MoveToDeleteFolder(ImportedDR("CFDFileName").ToString().Trim())
                                Dim NewFileName = Path.Combine(ImportCFDBAL.ProcessedDirectory, String.Format("{0}\Eliminados\{1}", ImportCFDBAL.CFDDirection.ToString(), ImportedDR("FileName").ToString()))
                                ' Points CFDFileName to the new location under the processed
                                ' folder; with ProcessedDirectory C:\P, a direction printing as In
                                ' and FileName a.xml, the path becomes C:\P\In\Eliminados\a.xml.
                                ImportedDR("CFDFileName") = Path.Combine(ImportCFDBAL.ProcessedDirectory, String.Format("{0}\Eliminados\{1}", ImportCFDBAL.CFDDirection.ToString(), ImportedDR("FileName").ToString()))
                            Next
                        End If
                    Next
                    ' Persists all flag, number and path changes in a single call after the whole
                    ' selection has been processed.
                    ImportCFDBAL.Update()
                    ' Clears the ticks so the deleted rows are no longer selected in the grid.
                    TempGridCheckMarksSelection.ClearSelection()
                End If
                ' Returns the selection count taken before clearing, which counts selected grid
                ' rows, not the number of table rows changed.
                Return DeletedCount
            End If
        End If
    End Function

    ''' <summary>
    ''' Same soft-delete as the overload above, but it reads and filters the table held by the
    ''' business-layer instance rather than a table passed in.
    ''' </summary>
    Function DeleteInvalidSelection(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection,
                                   ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl) As Integer

        ' Skips all work, returning the Integer default 0, when the held table is Nothing or has
        ' no rows.
        If (ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0) Then

            Dim DeletedCount As Integer = TempGridCheckMarksSelection.SelectedCount
            If (TempGridCheckMarksSelection.SelectedCount = 0) Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para eliminar.", "Aviso")
            Else
                If (TempGridCheckMarksSelection IsNot Nothing) Then
                    For j As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim TempSelectedRowView As DataRowView = DirectCast(TempGridCheckMarksSelection.GetSelectedRow(j), DataRowView)
                        If (IsDBNull(TempSelectedRowView.Item("NUM_DOC")) = False) Then
                            ' Filters the held table with the same unquoted numeric expression, so
                            ' matching rows are that table's own DataRow objects and Update below
                            ' persists them.
                            Dim drs As System.Data.DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select(String.Format("NUM_DOC = {0}", TempSelectedRowView.Item("NUM_DOC")))
                            For Each ImportedDR As DataRow In drs
                                'Encontrar el CFD en el XMLTable (ImportCFDXMLTable) y actualizar el estado Importado
                                ImportedDR("Imported") = True
                                ImportedDR("NUM_DOC") = Convert.ToInt32(ImportedDR("NUM_DOC")) * -1
                                ImportedDR("IsValid") = False
                                ' The file is moved before CFDFileName is rewritten to the
                                ' Eliminados path, as in the other overload.
                                ImportCFDBAL.MoveToDeleteFolder(ImportedDR("CFDFileName").ToString().Trim())
                                Dim NewFileName = Path.Combine(ImportCFDBAL.ProcessedDirectory, String.Format("{0}\Eliminados\{1}", ImportCFDBAL.CFDDirection.ToString(), ImportedDR("FileName").ToString()))
                                ImportedDR("CFDFileName") = Path.Combine(ImportCFDBAL.ProcessedDirectory, String.Format("{0}\Eliminados\{1}", ImportCFDBAL.CFDDirection.ToString(), ImportedDR("FileName").ToString()))
                            Next
                        End If
                    Next
                    ' Saves every changed row in one call once all selected numbers have been
                    ' handled.
                    ImportCFDBAL.Update()
                    TempGridCheckMarksSelection.ClearSelection()
                End If
                ' Returns the selection count captured before ClearSelection.
                Return DeletedCount
            End If
        End If
    End Function

End Class
