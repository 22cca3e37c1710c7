' Builds and emails invoice documents, and renders them to PDF with Crystal Reports.
' SendByMail_Kiosko picks a mail template and gathers attachments into temporary files named from
' the series, folio and a timestamp: the XML, the rendered or caller-supplied PDF, and optionally
' an account statement report. It then fills data-set values into the subject and body, sends
' through SMTP or a web service, marks the voucher as sent and removes its generated files.
' CreatePDF repeats the same report rendering into a caller-chosen folder and reports any failure
' as an empty string. ReplaceVariables fills [Table.Column] placeholders from the first row of
' each table, and the remaining helpers strip file-name characters and forward an overload with no
' print template.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.Foundation
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Xml
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Returns 1 once the mail is sent and the send status saved; every failure surfaces as a
        ''' thrown exception instead of a return value. GeneralCfg may be Nothing, in which case it
        ''' is loaded from client configuration. PrintTemplateInfo and ConnectionInfo are optional.
        ''' A non-Nothing PDFfileAttach replaces rendering the invoice report with that existing
        ''' file.
        ''' </summary>
        Public Function SendByMail_Kiosko(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralCfg As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo, ByVal ConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo, ByVal PDFfileAttach As String) As Integer
            ' Created up front so the Catch and Finally blocks can close and dispose it whether or
            ' not a report was ever loaded.
            Dim RptFacturaDefault As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim DiskOption As CrystalDecisions.Shared.DiskFileDestinationOptions
            Dim oDs As DataSet = Nothing
            Dim PDFfile As String = ""
            Dim EmailBal As New CLS_EmailRulerBAL
            Try
                Dim pathFileReport As String
                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                Dim serieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ' The same data set feeds three consumers: rule-based template selection, the
                ' Crystal report data source, and placeholder substitution in the subject and
                ' body.
                oDs = GetReportDataSource(ComprobanteInfo, serieInfo)
                Dim Result As Integer = 0
                Dim MailTemplateBAL As New CLS_MailTemplateBAL With {.ConnectionString = Me.ConnectionString}
                Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                Dim TipoComprbanteInfo = TipoComprobanteBal.GetTipoComprobante(ComprobanteInfo.OperationType)

                ' A rule-matched template takes priority; only when no rule matches does the
                ' template configured for the voucher's operation type apply.
                Dim MailTemplateInfo = EmailBal.GetMailTemplateRuler(ComprobanteInfo, serieInfo, oDs)
                If MailTemplateInfo Is Nothing Then 'No encontro una regla
                    MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprbanteInfo)
                End If
                ' The template's own address must be present and valid, so the method stops here
                ' before any file is written.
                If MailTemplateInfo Is Nothing OrElse String.IsNullOrEmpty(MailTemplateInfo.Email) OrElse (Not CLS_Email.IsValidEmailAddress(MailTemplateInfo.Email)) Then
                    Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If

                Dim ClientCfg As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration With {.ConnectionString = CONFIG.EstuderConnectionString}

                If GeneralCfg Is Nothing Then GeneralCfg = ClientCfg.GetConfig()

                ' The SMTP server is checked even when the template later sends through the web
                ' service, because that call also receives the SMTP settings.
                If String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")

                ' Everything below requires the series to map to a book; a series with BookId zero
                ' or less ends in an exception and nothing is sent.
                If serieInfo.BookId > 0 Then

                    Dim ListAttachFile As New List(Of String)

                    ' Base path shared by the generated attachments, with .xml and .pdf appended
                    ' later. For series "A " and folio 125 it is TempDirectory + "A125_" + a
                    ' yyyyMMddHHmmss timestamp, so repeated sends of one folio get distinct files.
                    PDFfile = String.Format("{0}{1}{2}_{3}", MOD_General.gSystemConfig.TempDirectory, serieInfo.Serie.Trim, ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))

                    ' The attachment list expects SaveToFile to leave the XML at the base path
                    ' plus .xml. The temp directory is created first so that write has a folder.
                    If (MailTemplateInfo.SendXmlFile) Then
                        If Not System.IO.Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then System.IO.Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                        If ComprobanteInfo IsNot Nothing Then
                            SaveToFile(ComprobanteInfo, PDFfile)
                            ListAttachFile.Add(String.Format("{0}.xml", PDFfile))
                        Else
                            Throw New Exception("Ocurrio un problema al generar el paquete de envio.")

                        End If
                    End If

                    If (MailTemplateInfo.SendPdfFile) Then

                        ' A caller-supplied PDF is attached as is, which skips report rendering
                        ' and the QR cleanup below.
                        If PDFfileAttach IsNot Nothing Then
                            ListAttachFile.Add(PDFfileAttach)
                        Else

                            ' Rendering needs the data set; with no tables the PDF cannot be
                            ' produced and the whole send fails.
                            If Not oDs Is Nothing AndAlso oDs.Tables.Count > 0 Then
                                ' A print template, when given, selects the published report file;
                                ' otherwise the voucher's own published report is looked up. Both
                                ' are resolved inside the temp directory.
                                If Not PrintTemplateInfo Is Nothing Then
                                    Dim PrintBAL As New CLS_PrintTemplateBAL

                                    pathFileReport = MOD_General.gSystemConfig.TempDirectory & PrintBAL.LookForRPTPublished(PrintTemplateInfo)
                                Else
                                    pathFileReport = MOD_General.gSystemConfig.TempDirectory & Me.LookForRPTPublished(ComprobanteInfo)
                                End If

                                RptFacturaDefault.Load(pathFileReport)
                                RptFacturaDefault.SetDataSource(oDs)
                                Dim compBal As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                                ' QR parameters are set after the data source is bound and before
                                ' Export, so they are part of the rendered page.
                                If ConnectionInfo IsNot Nothing Then
                                    compBal.LoadQRCodeParameters(RptFacturaDefault, ComprobanteInfo, ConnectionInfo)
                                Else
                                    compBal.LoadQRCodeParameters(RptFacturaDefault, ComprobanteInfo)
                                End If
                                DiskOption = New CrystalDecisions.Shared.DiskFileDestinationOptions

                                DiskOption.DiskFileName = String.Format("{0}.pdf", PDFfile)
                                ' The format type assigned last is the one in effect, so the file
                                ' is written as PDF to DiskFileName.
                                RptFacturaDefault.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                RptFacturaDefault.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                                RptFacturaDefault.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                RptFacturaDefault.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                RptFacturaDefault.ExportOptions.DestinationOptions = DiskOption
                                RptFacturaDefault.Export()
                                ListAttachFile.Add(String.Format("{0}.pdf", PDFfile))
                                DiskOption = Nothing
                                ' The QR code is deleted only after the export has consumed it.
                                Dim QRcodeBal As New CLS_QRCodeBAL With {.ConnectionString = Me.ConnectionString}
                                QRcodeBal.DeleteQRCode(ComprobanteInfo)

                            Else
                                Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                            End If
                        End If
                    End If

                    'Enviar el estado de cuenta del cliente
                    If MailTemplateInfo.SendIdReport > 0 Then
                        ' A template with SendIdReport set adds a second PDF. The report runs with
                        ' @NOCONTROL set to the trimmed control number. It is exported only when
                        ' the stored procedure returns rows, the report is a Crystal report and
                        ' its path is not blank; otherwise it is skipped without error.
                        Dim ReportBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                        Dim ReportInfo As New CLS_ReportInfo
                        ReportInfo = ReportBAL.GetReport(MailTemplateInfo.SendIdReport)
                        Dim param As New Hashtable
                        param.Add("@NOCONTROL", ComprobanteInfo.NumeroControl.ToString().Trim)
                        Dim dtReportResult = ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, param)
                        If Not dtReportResult Is Nothing Then
                            If dtReportResult.Rows.Count > 0 Then
                                If ReportBAL.IsCrystalReport(MailTemplateInfo.SendIdReport) Then
                                    Dim Path As String
                                    Path = ReportBAL.GetRPTFilePath(Environment.CurrentDirectory, MailTemplateInfo.SendIdReport)
                                    If Not Path Is Nothing AndAlso Path.Trim <> "" Then
                                        Dim reporte As CrystalDecisions.CrystalReports.Engine.ReportDocument
                                        reporte = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(Path, param)
                                        ' Closes and disposes the statement report even if export
                                        ' fails, while the exception still reaches the outer
                                        ' handler.
                                        Try

                                            ' Named only by control number, e.g.
                                            ' EdoCuenta_4512.pdf, so later sends for the same
                                            ' control number target the same file.
                                            Dim file As String = MOD_General.gSystemConfig.TempDirectory & String.Format("EdoCuenta_{0}.pdf", ComprobanteInfo.NumeroControl.ToString.Trim)

                                            DiskOption = New CrystalDecisions.Shared.DiskFileDestinationOptions With {.DiskFileName = file}

                                            reporte.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                            reporte.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                                            reporte.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                            reporte.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                            reporte.ExportOptions.DestinationOptions = DiskOption
                                            reporte.Export()
                                            ListAttachFile.Add(String.Format("{0}", file))
                                        Finally
                                            reporte.Close()
                                            reporte.Dispose()
                                        End Try
                                        DiskOption = Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If


                    Dim ListMailTo As New List(Of String)
                    Dim EmailSplit() As String = ComprobanteInfo.Email.Split(";")
                    If Not EmailSplit Is Nothing AndAlso EmailSplit.Length > 0 Then
                        For Each Email As String In EmailSplit
                            If CLS_Email.IsValidEmailAddress(Email.Trim) Then
                                ListMailTo.Add(Email.Trim)
                            End If
                        Next
                    End If
                    ' Substitution overwrites the template object's own Subject and Body, so a
                    ' caller holding that object sees the replaced text.
                    MailTemplateInfo.Subject = ReplaceVariables(oDs, MailTemplateInfo.Subject)
                    MailTemplateInfo.Body = ReplaceVariables(oDs, MailTemplateInfo.Body)

                    Try
                        ' SMTP sends every collected attachment, including the account statement.
                        ' The web-service call carries only the XML text and the PDF bytes, each
                        ' gated by its template flag.
                        If Not MailTemplateInfo.SendByWebService Then
                            ' The body gets a small gray footer appended, holding the client name
                            ' and administrator email.
                            Result = CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, ListMailTo, MailTemplateInfo.Subject, String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, ListAttachFile, GeneralCfg.SmtpSSL)
                        Else
                            Dim webService As New Satelites.Facturak.MinetraToolService.Service1
                            ' InStrRev gives the 1-based position of the last backslash, which as
                            ' a 0-based Substring start skips past it. For C:\Temp\A125_x the
                            ' position is 8 and the result is A125_x; with no backslash it returns
                            ' 0 and the whole path is kept.
                            Dim onlyFileName As String = PDFfile.Substring(InStrRev(PDFfile, "\"))
                            Dim pdfToSend As String = If(PDFfileAttach IsNot Nothing, PDFfileAttach, String.Format("{0}.pdf", PDFfile))

                            webService.SendInvoiceEmail(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, MailTemplateInfo.Subject, MailTemplateInfo.Body + " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName + " " + GeneralCfg.AdministratorEmail, ListMailTo.ToArray, If(MailTemplateInfo.SendXmlFile, CLS_Xml.GetXMLString(String.Format("{0}.xml", PDFfile), ""), Nothing), String.Format("{0}.xml", onlyFileName), If(MailTemplateInfo.SendPdfFile, CLS_FileAccess.GetFileAsByteArray(pdfToSend), Nothing), String.Format("{0}.pdf", onlyFileName))
                        End If
                    Catch ex As Exception
                        ' Send errors are rewrapped with the inner exception's message when there
                        ' is one, so the caller sees both layers in one message.
                        If (ex.InnerException Is Nothing) Then
                            Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}]", ex.Message))
                        Else
                            Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}][{1}]", ex.Message, ex.InnerException.Message))
                        End If
                    End Try

                    ' Reached only after a successful send, so the voucher is flagged as sent only
                    ' when mailing did not throw.
                    ComprobanteInfo.IsSent = True
                    SetStatusEnvio(ComprobanteInfo)
                    ' Only the generated files at the base path are removed; a caller-supplied PDF
                    ' and the statement file stay on disk. Deletion errors are ignored so a
                    ' delivered mail is not reported as failed.
                    Try
                        If (System.IO.File.Exists(String.Format("{0}.xml", PDFfile))) Then System.IO.File.Delete(PDFfile + ".xml")
                        If (System.IO.File.Exists(String.Format("{0}.pdf", PDFfile))) Then System.IO.File.Delete(PDFfile + ".pdf")
                    Catch ex As Exception

                    End Try
                    Return 1
                Else
                    Throw New Exception("No encontré el id del book de la serie utilizada.")
                End If
            Catch ex As Exception
                If Not RptFacturaDefault Is Nothing Then
                    RptFacturaDefault.Close()
                    RptFacturaDefault.Dispose()
                End If
                Throw ex
            Finally
                If Not RptFacturaDefault Is Nothing Then
                    RptFacturaDefault.Close()
                    RptFacturaDefault.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Renders the voucher's invoice report into OutPath and returns the full .pdf path. It
        ''' returns an empty string when the voucher Id or its OperationBookId is not positive, or
        ''' when any step throws. OutPath is concatenated directly, so it must end with a path
        ''' separator.
        ''' </summary>
        Public Function CreatePDF(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Comprobante As Boolean, ByVal OutPath As String)
            Try
                Dim PDFfile As String = ""
                'Genera el reporte
                If ComprobanteInfo.Id > 0 Then
                    Dim BookId = ComprobanteInfo.OperationBookId
                    If BookId > 0 Then
                        Dim bookBal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim fileBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                        ' Works through a fresh instance bound to the system connection string
                        ' rather than this instance's ConnectionString.
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}

                        Dim PrintTemplateInfo As CLS_PrintTemplateInfo = ComprobanteBAL.GetComprobantePrintRule(ComprobanteInfo)
                        Dim ClientCfg As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                        Dim GeneralCfg = ClientCfg.GetConfig

                        Dim RptFacturaDefault As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        Try
                            Dim DiskOption As CrystalDecisions.Shared.DiskFileDestinationOptions
                            Dim pathFileReport As String
                            Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                            Dim serieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            Dim oDs As DataSet = Nothing
                            oDs = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, serieInfo)

                            ' Same report selection as the mail path: the print rule's published
                            ' report if one matched, otherwise the voucher's default, both under
                            ' the temp directory.
                            If Not PrintTemplateInfo Is Nothing Then
                                Dim PrintBAL As New CLS_PrintTemplateBAL
                                pathFileReport = MOD_General.gSystemConfig.TempDirectory & PrintBAL.LookForRPTPublished(PrintTemplateInfo)
                            Else
                                pathFileReport = MOD_General.gSystemConfig.TempDirectory & ComprobanteBAL.LookForRPTPublished(ComprobanteInfo)
                            End If

                            RptFacturaDefault.Load(pathFileReport)
                            RptFacturaDefault.SetDataSource(oDs)
                            ComprobanteBAL.LoadQRCodeParameters(RptFacturaDefault, ComprobanteInfo)

                            ' Same naming as the mail path, but rooted at OutPath, e.g. OutPath +
                            ' "A125_" + timestamp + ".pdf".
                            PDFfile = String.Format("{0}{1}{2}_{3}", OutPath, serieInfo.Serie.Trim, ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))

                            DiskOption = New CrystalDecisions.Shared.DiskFileDestinationOptions
                            DiskOption.DiskFileName = String.Format("{0}.pdf", PDFfile)

                            RptFacturaDefault.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                            RptFacturaDefault.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                            RptFacturaDefault.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                            RptFacturaDefault.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                            RptFacturaDefault.ExportOptions.DestinationOptions = DiskOption
                            RptFacturaDefault.Export()
                        Finally
                            RptFacturaDefault.Close()
                            RptFacturaDefault.Dispose()
                        End Try

                    End If
                End If
                ' PDFfile stays empty unless the export branch ran, which is how the skipped cases
                ' yield an empty string.
                Return If(PDFfile <> "", String.Format("{0}.pdf", PDFfile), "")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Replaces each [TableName.ColumnName] placeholder with that column's value in the table's
        ''' first row, leaving unmatched placeholders as they are. With table Factura whose first
        ''' row has Total 150.00, "Total: [Factura.Total]" becomes "Total: 150.00". A Nothing or
        ''' table-less data set returns the text unchanged.
        ''' </summary>
        Public Function ReplaceVariables(ByVal dsInvoiceData As DataSet, ByVal StringVariable As String) As String
            Try
                If Not dsInvoiceData Is Nothing AndAlso dsInvoiceData.Tables.Count > 0 Then

                    For Each dt As DataTable In dsInvoiceData.Tables
                        For Each dc As DataColumn In dt.Columns
                            ' Tables without rows contribute nothing. Tables are processed in
                            ' data-set order, so text inserted from an earlier table can itself be
                            ' matched by a later table's placeholders.
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                Dim Variable As String = String.Format("[{0}.{1}]", dt.TableName.ToString(), dc.ColumnName.ToString())
                                ' A DBNull value turns into an empty string, so its placeholder
                                ' disappears from the text.
                                Dim ValueReplace As String = dt.Rows(0).Item(dc.ColumnName).ToString()
                                StringVariable = StringVariable.Replace(Variable.ToString.Trim, ValueReplace.ToString)
                            End If
                        Next
                    Next
                End If
                Return StringVariable
            Catch ex As Exception
                Dim Message = String.Format("CLS_ComprobanteBAL.ReplaceVariables: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Removes a fixed set of punctuation, both path separators, tab and the double quote,
        ''' including the dot, so any extension is lost while spaces stay. For example, "Fact.
        ''' #12/A" becomes "Fact 12A". A Nothing argument fails on the first Replace and is rethrown
        ''' as a plain exception carrying the message.
        ''' </summary>
        Public Function DeleteCharactersFromFile(ByVal FileName As String) As String
            Try
                FileName = FileName.Replace(":", "")
                FileName = FileName.Replace(".", "")
                FileName = FileName.Replace(",", "")
                FileName = FileName.Replace("#", "")
                FileName = FileName.Replace("%", "")
                FileName = FileName.Replace("&", "")
                FileName = FileName.Replace("*", "")
                FileName = FileName.Replace("|", "")
                FileName = FileName.Replace("\", "")
                FileName = FileName.Replace("<", "")
                FileName = FileName.Replace(">", "")
                FileName = FileName.Replace("?", "")
                FileName = FileName.Replace("/", "")
                FileName = FileName.Replace(vbTab, "")
                FileName = FileName.Replace(Chr(34), "")
                Return FileName
            Catch ex As Exception
                Dim Message = String.Format("CLS_ComprobanteBAL.ReplaceVariables: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
        ''' <summary>
        ''' Forwards to the three-argument overload with no print template. The CType gives Nothing
        ''' a type so the call resolves to the CLS_PrintTemplateInfo overload.
        ''' </summary>
        Public Overridable Function SendByMailEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal RptDefault As DevExpress.XtraReports.UI.XtraReport) As Integer
            Return SendByMailEx(ComprobanteInfo, RptDefault, CType(Nothing, CLS_PrintTemplateInfo))
        End Function
    End Class
End Namespace
