' Builds a voucher's printable PDF from a published Crystal Reports template, then prints it,
' mails it with its XML, records the send status and copies both files into an ERP folder tree.
' SendByMail3 and PrintAndSendByMail follow the same sequence: look up the series and mail
' template, check the SMTP server, write the XML with SaveToFile, load the report and bind the
' data set, fill the QR code parameters, and export the PDF next to the XML. SendByMail3 works in
' a per-series output folder, uses rules to pick the template and printer, and gets database
' credentials from GetConnectionStringParams. PrintAndSendByMail works in the temp directory, can
' name files from a configured pattern, can mail through a web service, and can store the PDF as
' an attachment. Both overwrite the class-level m_ComprobanteDAO and throw when the template, SMTP
' server, series book or report data is missing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.IO
Imports LORVAVEX.DAO
Imports LORVAVEX.EVRERA.DataAccessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing

Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Returns the value from CLS_Email.SendEmailMessage. It returns 0 when SendMail is False,
        ''' when automatic mailing is off, or when sending fails, because send errors are logged to
        ''' the event log and not rethrown. All other failures close and dispose the report, then
        ''' propagate to the caller. Unlike PrintAndSendByMail, every helper object gets this
        ''' instance's ConnectionString.
        ''' </summary>
        Public Function SendByMail3(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralCfg As CLS_EstuderConfigurationInfo, Optional ByVal SendMail As Boolean = True) As Integer
            Dim rpt As New ReportDocument()
            Dim ExportOpts As DiskFileDestinationOptions = Nothing
            Dim data As DataSet
            Dim filename As String
            Dim reportname As String
            Dim strMailTo() As String
            Dim strAttachments() As String
            Dim MessageSent As Integer
            Dim SerieBAL As CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo
            Dim MailTemplateInfo As CLS_MailTemplateInfo
            Dim MailTemplateBAL As CLS_MailTemplateBAL
            Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
            Dim MailRulerBAL As New CLS_EmailRulerBAL() With {.ConnectionString = ConnectionString}
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim sSerieBook As String
            Dim printerName As String

            Dim PrintRuleInfo As CLS_RuleInfo

            Try
                MessageSent = 0
                ' The shared DAO field is replaced on each call, so any member that reads
                ' m_ComprobanteDAO afterwards uses one bound to this instance's ConnectionString.
                m_ComprobanteDAO = New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}
                MailTemplateBAL = New CLS_MailTemplateBAL() With {.ConnectionString = ConnectionString}
                TipoComprobanteBAL = New CLS_TipoComprobanteBAL() With {.ConnectionString = ConnectionString}
                SerieBAL = New CLS_SerieBAL() With {.ConnectionString = ConnectionString}
                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ' This one data set feeds the mail rule, the print rule, the report and the
                ' subject and body variables, so all of them see the same values.
                data = GetReportDataSource(ComprobanteInfo, SerieInfo)
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                ' A rule-based template takes priority. The template for the voucher's operation
                ' type is only the fallback, and if both are Nothing the method throws at the
                ' final Else.
                MailTemplateInfo = MailRulerBAL.GetMailTemplateRuler(ComprobanteInfo, SerieInfo, data)
                If MailTemplateInfo Is Nothing Then MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                If Not MailTemplateInfo Is Nothing Then

                    Dim oESTUDERCLIENT As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                    ' A caller may pass Nothing to have the client configuration loaded here. The
                    ' SMTP settings below come from whichever object results.
                    If GeneralCfg Is Nothing Then GeneralCfg = oESTUDERCLIENT.GetConfig()
                    If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                        ' A series with no positive BookId is rejected before any file is written.
                        If SerieInfo.BookId > 0 Then
                            ' Builds output + "_" + four-digit year + two-digit month + "\_" +
                            ' series + "\". For example, a month of 3 and a year of 987 with
                            ' series "A" give "_098703\_A\" after the output directory. The series
                            ' is not trimmed here, but it is trimmed in the file name.
                            sSerieBook = String.Format("{0}_{1}{2}\_{3}\",
                                                    mod_path_(gSystemConfig.OutputDirectory),
                                                    Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                                                    Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                                                   SerieInfo.Serie)
                            ' The base file name has no extension. Later steps add ".xml" and
                            ' ".pdf", so the PDF, the attachments and the ERP copies all share
                            ' this stem, e.g. "...\_A\A15" for folio 15.
                            filename = String.Format("{0}{1}{2}", sSerieBook, SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)
                            If Not Directory.Exists(sSerieBook) Then Directory.CreateDirectory(sSerieBook)



                            If Not ComprobanteInfo Is Nothing Then
                                ' The XML is written before the report is rendered, so it exists
                                ' even if the export later fails.
                                SaveToFile(ComprobanteInfo, filename)
                            Else
                                Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
                            End If

                            If data IsNot Nothing AndAlso data.Tables.Count > 0 Then

                                ' The print rule can supply both the report template and the
                                ' printer. When it has no template, the template published for the
                                ' voucher itself is used.
                                PrintRuleInfo = GetComprobantePrintRuleEx(ComprobanteInfo, SerieInfo, data)
                                If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.PrintTemplate IsNot Nothing Then
                                    Dim printTemplateBAL As New CLS_PrintTemplateBAL()
                                    ' TempDirectory is concatenated as is, so it must already end
                                    ' with a path separator for the report path to resolve.
                                    reportname = gSystemConfig.TempDirectory + printTemplateBAL.LookForRPTPublished(PrintRuleInfo.PrintTemplate)
                                Else
                                    reportname = gSystemConfig.TempDirectory + LookForRPTPublished(ComprobanteInfo)
                                End If

                                ' Load must come before SetDataSource, because binding applies to
                                ' the loaded report definition.
                                rpt.Load(reportname)
                                rpt.SetDataSource(data)

                                ' The parsed parts are used by position: server, database, user,
                                ' password.
                                Dim Params() As String = GetConnectionStringParams(ConnectionString)

                                ' Guards the connection parameters before they are indexed into
                                ' the QR code connection object.
                                If (Params Is Nothing Or Params.Count < 1) Then Throw New Exception("No encontré la conexión a la base de datos.")

                                Dim ComprobanteBal As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}
                                ' This overload receives an explicit database connection built
                                ' from the parsed connection string, in the order the four parsed
                                ' parts are returned.
                                ComprobanteBal.LoadQRCodeParameters(rpt, ComprobanteInfo,
                                                                    New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo() With {
                                                                        .Server = Params(0),
                                                                        .Database = Params(1),
                                                                        .UserName = Params(2),
                                                                        .Password = Params(3)
                                                                       }
                                                            )


                                ' The PDF goes next to the XML with the same stem, so the
                                ' attachment list and ERP copies can find both files by appending
                                ' extensions.
                                ExportOpts = New DiskFileDestinationOptions()
                                ExportOpts.DiskFileName = String.Format("{0}.pdf", filename)

                                rpt.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                rpt.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                rpt.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                rpt.ExportOptions.DestinationOptions = ExportOpts
                                rpt.Export()
                                ' Clearing the reference means the Finally block has nothing left
                                ' to release for the export options.
                                ExportOpts = Nothing
                                ' Exit Try leaves right after export. The Finally block still
                                ' disposes the report, and the method returns 0 without printing,
                                ' mailing, updating the status or making the ERP copy.
                                If Not SendMail Then
                                    Exit Try
                                End If
                                ' Recipients are separated by semicolons in the voucher's Email
                                ' field.
                                strMailTo = ComprobanteInfo.Email.Split(";")
                                Dim lstAttachments As New List(Of String)
                                ' The template flags choose the attachments independently. With
                                ' both flags off, the mail is sent with no attachments.
                                If MailTemplateInfo.SendXmlFile Then lstAttachments.Add(String.Format("{0}.xml", filename))
                                If MailTemplateInfo.SendPdfFile Then lstAttachments.Add(String.Format("{0}.pdf", filename))

                                strAttachments = lstAttachments.ToArray

                                ' Vouchers of type Ingreso use the invoice printer settings. Every
                                ' other type uses the note printer settings.
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                    If gSystemConfig.AutomaticSendToPrinterFactura Then
                                        If gSystemConfig.PrinterNameFacturas.Trim() <> String.Empty Then
                                            ' A special voucher goes to the auxiliary invoice
                                            ' printer. IIf evaluates both arguments, so both
                                            ' configured names must be non-Nothing for Trim to
                                            ' succeed.
                                            printerName = IIf(Not ComprobanteInfo.IsEspecial, gSystemConfig.PrinterNameFacturas.Trim(), gSystemConfig.PrinterNameFacturasAux.Trim())
                                            'Revisamos si hay una regla de impresión
                                            If Not PrintRuleInfo Is Nothing AndAlso PrintRuleInfo.PrinterName.Trim <> String.Empty Then
                                                'Si tenemos una regla de impresión la configuración o establecida por el usuario se reemplaza
                                                printerName = PrintRuleInfo.PrinterName
                                                ' The winning rule is stored on the voucher, so
                                                ' later steps can see which rule chose the printer.
                                                ComprobanteInfo.PrintRule = PrintRuleInfo
                                            End If
                                            rpt.PrintOptions.PrinterName = printerName
                                        End If
                                        ' This runs even when no printer name is configured. In
                                        ' that case the report keeps whatever printer it already
                                        ' has. Impresiones sets the number of copies, uncollated.
                                        rpt.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                    End If
                                Else
                                    ' The note branch works like the invoice branch but has no
                                    ' auxiliary printer for special vouchers.
                                    If gSystemConfig.AutomaticSendToPrinterNota Then
                                        If gSystemConfig.PrinterNameNotas.Trim() <> String.Empty Then
                                            printerName = gSystemConfig.PrinterNameNotas.Trim()
                                            If Not PrintRuleInfo Is Nothing AndAlso PrintRuleInfo.PrinterName.Trim <> String.Empty Then
                                                printerName = PrintRuleInfo.PrinterName
                                                ComprobanteInfo.PrintRule = PrintRuleInfo
                                            End If
                                            rpt.PrintOptions.PrinterName = printerName
                                        End If
                                        rpt.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                    End If
                                End If

                                ' The template object is modified in place. Its subject and body
                                ' placeholders are filled from the same data set as the report.
                                MailTemplateInfo.Subject = ReplaceVariables(data, MailTemplateInfo.Subject)
                                MailTemplateInfo.Body = ReplaceVariables(data, MailTemplateInfo.Body)
                                ' This one configuration flag controls mailing for every voucher
                                ' type, not only invoices.
                                If gSystemConfig.AutomaticSendToMailFactura Then
                                    Try
                                        MessageSent = CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                            GeneralCfg.SmtpPort,
                                                            GeneralCfg.SmtpLogin,
                                                            GeneralCfg.SmtpPass,
                                                            MailTemplateInfo.Email,
                                                            MailTemplateInfo.DisplayName,
                                                            strMailTo,
                                                            MailTemplateInfo.Subject,
                                                            MailTemplateInfo.Body,
                                                           False, True, strAttachments, GeneralCfg.SmtpSSL)
                                        ' IsSent is set only after SendEmailMessage returns
                                        ' without error. SetStatusEnvio then persists it. On
                                        ' failure, the catch logs the series, folio and
                                        ' recipients, and the method carries on.
                                        ComprobanteInfo.IsSent = True
                                        SetStatusEnvio(ComprobanteInfo)

                                    Catch ex As Exception
                                        CLS_EventLog.WriteToEventLog(String.Format("Error en envío:  CFD serie/folio: {0}{1} Cuentas: {2} Error: {3}",
                                                                    ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.Email, ex.Message), "Interfase", EventLogEntryType.[Error], "Application")
                                    End Try
                                End If
                                Try
                                Catch exTalonario As Exception
                                End Try
                                Try

                                    ' The ERP folder is output\ERP\YYYY + "Mes" + MM\control
                                    ' number_seriesfolio\. For example, control number 7, series
                                    ' "A", folio 15 and month 3 of year 987 give
                                    ' "ERP\0987Mes03\7_A15\".
                                    Dim erpFolder As String = mod_path_(gSystemConfig.OutputDirectory) & "ERP\" & Format(Year(ComprobanteInfo.InvoiceDate), "00##") _
                                            & "Mes" & Format(Month(ComprobanteInfo.InvoiceDate), "0#") _
                                            & "\" & ComprobanteInfo.NumeroControl & "_" & SerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber.ToString.Trim() & "\"

                                    If Not Directory.Exists(erpFolder) Then Directory.CreateDirectory(erpFolder)
                                    erpFolder = erpFolder & SerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber
                                    ' Both files are copied as series plus folio, with their
                                    ' extensions, into that folder. Any error in this block is
                                    ' swallowed, so a failed copy never fails the send.
                                    FileCopy(String.Format("{0}.xml", filename), erpFolder.Trim() & ".xml")
                                    FileCopy(String.Format("{0}.pdf", filename), erpFolder.Trim() & ".pdf")

                                Catch exputoEnvio As Exception
                                End Try


                            Else
                                Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                            End If
                        Else
                            Throw New Exception("No encontré el id del book de la serie utilizada.")
                        End If  'If SerieInfo.BookId > 0 Then
                    Else
                        Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")
                    End If  'If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                Else
                    Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If 'If Not MailTemplateInfo Is Nothing Then

            Catch ex As Exception
                ' The report is closed and disposed before rethrowing. The Finally block runs
                ' again afterwards for the same object.
                If Not rpt Is Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
                Throw ex
            Finally
                If Not rpt Is Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
                If Not ExportOpts Is Nothing Then
                    ExportOpts = Nothing
                End If
            End Try

            Return MessageSent
        End Function
        ''' <summary>
        ''' Works in the temp directory. Print chooses between opening the PDF with its associated
        ''' program and printing through Crystal; Send controls mailing. The result is 1 only when
        ''' the ERP copy step completes. Every other path that does not throw ends the function
        ''' without a Return and yields the Integer default of 0, so the mail result in MessageSent
        ''' is not what the caller receives.
        ''' </summary>
        Public Function PrintAndSendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Print As Boolean = True, Optional ByVal Send As Boolean = True) As Integer
            Dim rpt As New ReportDocument()
            Dim ExportOpts As DiskFileDestinationOptions = Nothing
            Dim data As DataSet
            Dim filename As String
            Dim tempDirectory As String
            Dim strMailTo() As String
            Dim strAttachments() As String
            Dim reportname As String
            Dim MessageSent As Integer
            Dim SerieBAL As CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo
            Dim MailTemplateInfo As CLS_MailTemplateInfo
            Dim MailTemplateBAL As CLS_MailTemplateBAL
            Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
            ' Its configuration supplies the ERP output directory, which is used here in place of
            ' the system output directory.
            Dim galbedexBal As New CLS_GalbedexOnQBAL
            Dim qrCodeBal As CLS_QRCodeBAL

            Try
                MessageSent = 0
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                MailTemplateBAL = New CLS_MailTemplateBAL()
                TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                ' The template here depends only on the operation type. No rule-based lookup is
                ' done in this method.
                MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                If Not MailTemplateInfo Is Nothing Then

                    Dim oESTUDERCLIENT As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                    ' Configuration is always loaded here, because this method takes no
                    ' configuration argument.
                    Dim GeneralCfg As CLS_EstuderConfigurationInfo = oESTUDERCLIENT.GetConfig()
                    If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                        SerieBAL = New CLS_SerieBAL()
                        SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                        If SerieInfo.BookId > 0 Then

                            ' The temp directory is the working folder for the XML and PDF in both
                            ' naming branches below.
                            tempDirectory = mod_path_(gSystemConfig.TempDirectory)
                            ' A non-blank configured name pattern is expanded from the voucher
                            ' data. Otherwise a name is built from the series, folio, invoice
                            ' month and the current time.
                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                                data = GetComprobanteDataSource(ComprobanteInfo)
                                Dim dtHead As System.Data.DataTable = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                                If dtHead IsNot Nothing Then

                                    ' The operation header table is added only if no table of that
                                    ' name exists, so ReplaceVariables can resolve header fields
                                    ' in the name pattern without a duplicate table.
                                    If Not data.Tables.Contains("Book_Header") Then data.Tables.Add(dtHead)
                                End If
                                ' DeleteCharactersFromFile is applied to the expanded pattern
                                ' before it is joined to the temp directory, so the name comes
                                ' from the cleaned result.
                                filename = String.Format("{0}{1}", tempDirectory, DeleteCharactersFromFile(ReplaceVariables(data, gGeneralConfig.FormatOutputName)))
                            Else
                                ' Builds temp + series + folio + "_" + four-digit year + two-digit
                                ' month, then today's day, hour, minute, second and millisecond
                                ' without padding. For example, series "A", folio 15, month 3 of
                                ' year 987 give "A15_098703" followed by those time digits.
                                filename = String.Format("{0}{1}{2}_" & Format(Year(ComprobanteInfo.InvoiceDate), "00##").ToString _
                                       & Format(Month(ComprobanteInfo.InvoiceDate), "0#").ToString _
                                       & Date.Today.Day _
                                       & TimeOfDay.Hour _
                                       & TimeOfDay.Minute _
                                       & TimeOfDay.Second _
                                        & TimeOfDay.Millisecond _
                                       , tempDirectory, SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)
                            End If
                            ' The directory is created after the name is chosen and before
                            ' SaveToFile writes into it.
                            If Not Directory.Exists(tempDirectory) Then Directory.CreateDirectory(tempDirectory)

                            If Not ComprobanteInfo Is Nothing Then
                                SaveToFile(ComprobanteInfo, filename)
                            Else
                                Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
                            End If
                            ' The data set used for naming is replaced by the report data source,
                            ' which the report, template variables and credential lookup use from
                            ' here on.
                            data = GetReportDataSource(ComprobanteInfo, SerieInfo)
                            If Not data Is Nothing AndAlso data.Tables.Count > 0 Then
                                ' This rule returns only a print template. No printer override is
                                ' taken from it in this method.
                                Dim printRule As CLS_PrintTemplateInfo = GetComprobantePrintRule(ComprobanteInfo, SerieInfo, data)
                                If printRule IsNot Nothing Then
                                    Dim printTemplateBAL As New CLS_PrintTemplateBAL()
                                    reportname = mod_path_(gSystemConfig.TempDirectory) & printTemplateBAL.LookForRPTPublished(printRule)
                                Else
                                    reportname = mod_path_(gSystemConfig.TempDirectory) & LookForRPTPublished(ComprobanteInfo)
                                End If

                                rpt.Load(reportname)
                                rpt.SetDataSource(data)

                                ' QR Code Parameters
                                Dim ComprobanteBal As New CLS_ComprobanteBAL()
                                ' This overload gets no explicit database connection, unlike the
                                ' one in SendByMail3.
                                ComprobanteBal.LoadQRCodeParameters(rpt, ComprobanteInfo)
                                ExportOpts = New DiskFileDestinationOptions()
                                ExportOpts.DiskFileName = String.Format("{0}.pdf", filename)
                                rpt.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                ' Only the last assignment to ExportFormatType takes effect, so
                                ' the export is a PDF.
                                rpt.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                                rpt.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                rpt.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                rpt.ExportOptions.DestinationOptions = ExportOpts
                                ' If the export fails, the XML already written by SaveToFile is
                                ' deleted before the error is rethrown, so no lone XML is left in
                                ' the temp folder.
                                Try
                                    rpt.Export()
                                Catch ex As Exception
                                    If File.Exists(filename & ".xml") Then File.Delete(filename & ".xml")
                                    Throw
                                End Try

                                ExportOpts = Nothing
                                qrCodeBal = New CLS_QRCodeBAL() With {.ConnectionString = ConnectionString}
                                ' The voucher's QR code record is removed once the PDF has been
                                ' exported.
                                qrCodeBal.DeleteQRCode(ComprobanteInfo)
                                strMailTo = ComprobanteInfo.Email.Split(";")
                                ' PDF and XML are always attached here, whatever the template's
                                ' SendXmlFile and SendPdfFile flags say.
                                strAttachments = New String() {String.Format("{0}.pdf", filename), String.Format("{0}.xml", filename)}

                                MailTemplateInfo.Subject = ReplaceVariables(data, MailTemplateInfo.Subject)
                                MailTemplateInfo.Body = ReplaceVariables(data, MailTemplateInfo.Body)
                                ' The report data must contain a Book_Header table. When its first
                                ' row has a numeric ClaveCliente and a contact is found, the
                                ' credential placeholders get that contact's values. In every
                                ' other case they are replaced with empty text so they never reach
                                ' the recipient.
                                If data.Tables("Book_Header").Rows.Count > 0 Then
                                    If IsNumeric(data.Tables("Book_Header").Rows(0)("ClaveCliente")) Then
                                        Dim endUserBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                                        Dim endUserInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                        endUserInfo = endUserBal.GetContactInfoByClaveCliente(CInt(data.Tables("Book_Header").Rows(0)("ClaveCliente")))
                                        If Not IsNothing(endUserInfo) Then
                                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", endUserInfo.UserName)
                                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", endUserInfo.Password)
                                        Else
                                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", "")
                                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", "")
                                        End If
                                    Else
                                        MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", "")
                                        MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", "")
                                    End If
                                Else
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@UserName}", "")
                                    MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("{@Password}", "")
                                End If
                                ' A voucher with an empty Email is skipped without error, and
                                ' IsSent stays unchanged.
                                If Send Then
                                    Try
                                        If ComprobanteInfo.Email <> String.Empty Then
                                            ' Both paths append a small grey footer with the
                                            ' client name and administrator email. The web service
                                            ' path also sends the XML as a string and the PDF as
                                            ' bytes, and leaves MessageSent at 0.
                                            If Not MailTemplateInfo.SendByWebService Then
                                                MessageSent = CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                                    GeneralCfg.SmtpPort,
                                                                    GeneralCfg.SmtpLogin,
                                                                    GeneralCfg.SmtpPass,
                                                                    MailTemplateInfo.Email,
                                                                    MailTemplateInfo.DisplayName,
                                                                    strMailTo,
                                                                    MailTemplateInfo.Subject,
                                                                    String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail),
                                                                   False, True, strAttachments, GeneralCfg.SmtpSSL)
                                            Else
                                                Dim toolService = New MinetraToolService.Service1
                                                ' InStrRev gives the 1-based position of the last
                                                ' backslash, which as a 0-based Substring start
                                                ' skips it. For example, "C:\T\A15" gives 5 and
                                                ' returns "A15". With no backslash it returns 0, and
                                                ' the whole name is kept.
                                                Dim reporname As String = filename.Substring(InStrRev(filename, "\"))
                                                toolService.SendInvoiceEmail(GeneralCfg.SmtpServer,
                                                                    GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                                                     MailTemplateInfo.Email,
                                                                      MailTemplateInfo.DisplayName,
                                                                      MailTemplateInfo.Subject,
                                                                      MailTemplateInfo.Body & " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName & " " & GeneralCfg.AdministratorEmail,
                                                                      strMailTo,
                                                                      CLS_Xml.GetXMLString(String.Format("{0}.xml", filename)),
                                                                      String.Format("{0}.xml", reporname),
                                                                      CLS_FileAccess.GetFileAsByteArray(String.Format("{0}.pdf", filename)),
                                                                      String.Format("{0}.pdf", reporname))
                                            End If
                                            ' IsSent is set only when the chosen send path returns
                                            ' without error. Failures are logged and not rethrown,
                                            ' so printing and ERP copying still happen.
                                            ComprobanteInfo.IsSent = True
                                            SetStatusEnvio(ComprobanteInfo)
                                        End If
                                    Catch ex As Exception
                                        If ComprobanteInfo.Email <> String.Empty Then
                                            CLS_EventLog.WriteToEventLog(String.Format("Error en envío:  CFD serie/folio: {0}{1} Cuentas: {2} Error: {3}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.Email, ex.Message), "Interfase", EventLogEntryType.[Error], "Application")
                                        End If
                                    End Try
                                End If

                                'Impresión del PDF
                                Dim BalGn As New CLS_GeneralConfigBAL()
                                Dim InfoConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
                                InfoConfig = BalGn.LoadGeneralConfiguracion()

                                ' And evaluates both sides, so PDFFile must not be Nothing. When
                                ' PDFs are stored in the database and none is recorded yet, the
                                ' exported PDF path is recorded, opened for printing if requested,
                                ' and uploaded.
                                If InfoConfig.SavePDFInDB = True And ComprobanteInfo.PDFFile.Trim() = "" Then
                                    ComprobanteInfo.PDFFile = String.Format("{0}.pdf", filename)
                                    If File.Exists(ComprobanteInfo.PDFFile) Then
                                        If Print Then
                                            ' With the default shell execution of ProcessStartInfo
                                            ' in the .NET Framework, the PDF opens in its
                                            ' associated program instead of being printed through
                                            ' Crystal.
                                            Dim oInfoAbrir As New ProcessStartInfo(ComprobanteInfo.PDFFile)
                                            oInfoAbrir.WorkingDirectory = tempDirectory
                                            Dim oProcessAbrir As New Process()
                                            oProcessAbrir.StartInfo = oInfoAbrir
                                            oProcessAbrir.Start()
                                            oProcessAbrir.Dispose()
                                        End If

                                        Dim attachmentBal As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {.ConnectionString = ConnectionString}
                                        ' The PDF is uploaded into the voucher's PDFFile field
                                        ' under the current user's initials.
                                        attachmentBal.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                                    End If
                                Else
                                    ' When the PDF goes to the database this branch is skipped, so
                                    ' Crystal printing happens only when the PDF is not stored
                                    ' there or one is already recorded.
                                    If Print Then rpt.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                End If
                                ' This runs whether or not the mail was sent, so the persisted
                                ' status reflects whatever IsSent holds at this point.
                                SetStatusEnvio(ComprobanteInfo)
                                Try
                                    Dim galbedexInfo As CLS_GalbedexOnQInfo
                                    galbedexInfo = galbedexBal.LoadGeneralConfiguracion()
                                    ' The folder layout matches the one in SendByMail3, but the
                                    ' base directory comes from the other configuration's output
                                    ' directory.
                                    Dim erpFolder As String = mod_path_(galbedexInfo.DirectorioDeSalida) & "ERP\" & Format(Year(ComprobanteInfo.InvoiceDate), "00##") _
                                                & "Mes" & Format(Month(ComprobanteInfo.InvoiceDate), "0#") _
                                                & "\" & ComprobanteInfo.NumeroControl & "_" & SerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber.ToString.Trim() & "\"

                                    If Not Directory.Exists(erpFolder) Then Directory.CreateDirectory(erpFolder)
                                    erpFolder = erpFolder & SerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber
                                    FileCopy(String.Format("{0}.xml", filename), erpFolder.Trim() & ".xml")
                                    FileCopy(String.Format("{0}.pdf", filename), erpFolder.Trim() & ".pdf")
                                    ' Only the temp XML is removed after copying. The temp PDF
                                    ' stays, since PDFFile may point to it. A failed delete is
                                    ' ignored.
                                    Try
                                        If File.Exists(filename & ".xml") Then
                                            File.Delete(filename & ".xml")
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' This is the only explicit Return. Any failure in the copy
                                    ' block is swallowed, and execution falls through to the
                                    ' implicit 0.
                                    Return 1
                                Catch ex As Exception

                                End Try

                            Else
                                Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                            End If

                        Else
                            Throw New Exception("No encontré el id del book de la serie utilizada.")
                        End If

                    Else
                        Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")

                    End If

                Else
                    Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If

            Catch ex As Exception
                Throw ex
            Finally
                If Not rpt Is Nothing Then
                    rpt.Dispose()
                End If
                If Not ExportOpts Is Nothing Then
                    ExportOpts = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Turns a "key=value;..." connection string into an array of server, database, user and
        ''' password. For example, "server=S;database=D;uid=U;pwd=P" gives "S","D","U","P". All four
        ''' keys must be present, either as their short lowercase aliases or their full names, or
        ''' ToString on a missing entry fails.
        ''' </summary>
        Private Function GetConnectionStringParams(ByVal StrConnection As String) As String()
            ' The array has five slots, indexes 0 to 4. Only the first four are filled, so Count
            ' is 5 even when parsing succeeds.
            Dim Parametros(4) As String
            Dim Fields() As String = StrConnection.Split(";")
            Dim HastFields As New Hashtable
            Dim key As String
            Dim value As String
            Dim pos As Integer
            For Each field As String In Fields

                ' Empty fields, such as the one after a trailing semicolon, are skipped.
                If Not field = String.Empty Then

                    pos = field.IndexOf("=")
                    ' Each non-empty field must contain "=". The value keeps everything after the
                    ' first one, so a password containing "=" stays whole.
                    key = field.Substring(0, pos)
                    value = field.Substring(pos + 1)
                    ' Matching is exact and case-sensitive, and keys are not trimmed. Any other
                    ' key, such as "Server", is stored unchanged.
                    Select Case key
                        Case "server"
                            key = "Data Source"
                        Case "database"
                            key = "Initial Catalog"
                        Case "uid"
                            key = "User ID"
                        Case "pwd"
                            key = "Password"
                    End Select
                    ' Hashtable.Add throws on a duplicate key. A string that uses both an alias
                    ' and its full name, such as "server" and "Data Source", fails here.
                    HastFields.Add(key, value)
                End If
            Next

            ' The lookup is by the canonical names, so each alias and its full-name spelling fill
            ' the same slot.
            Parametros(0) = HastFields("Data Source").ToString
            Parametros(1) = HastFields("Initial Catalog").ToString
            Parametros(2) = HastFields("User ID").ToString
            Parametros(3) = HastFields("Password").ToString

            Return Parametros

        End Function
    End Class

End Namespace
