' Renders a stamped invoice's report to PDF and sends it out. SendByMail3 first resolves the
' series, the report dataset, a mail template and the SMTP settings. It then saves the invoice
' file, exports the Crystal report next to it, optionally prints copies and emails, and copies the
' XML and PDF into an output folder. A missing template, SMTP server, book id or report data ends
' the run with an exception, and for the DraroTro import a status record is written first. It
' reads the shared gSystemConfig and gGeneralConfig, and it reloads gGeneralConfig before mailing.
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.CFDI
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.CFDI.Facturador.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_Email
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.CFDI.FacturadorElectronicov4

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL
#Region "Attributes"
#End Region

        ''' <summary>Envia Correo a partir de una configuracion de impresoras y correo</summary>
        Public Function SendByMail3(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo, ByVal SendToMail As Boolean, ByVal SendToPrint As Boolean, ByVal PrintName As String, ByVal PrintNameAux As String, Optional ByVal ProcesoImportacion As String = "", Optional ByVal FacturakFileNameTXT_A As String = "") As Integer
            ' Stays 0 unless the mail step calls SendEmailMessage and that call returns; its
            ' result is then passed back, while a send that throws leaves it at 0.
            Dim iValue As Integer
            '
            Dim crDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim disk_file_ As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing
            ' Report dataset that feeds the Crystal report, the rule lookups and the variable
            ' substitution in the file name, subject and body; it may also receive the operation
            ' table below.
            Dim Data As DataSet

            ' Full path without extension; ".xml" and ".pdf" are appended wherever the files are
            ' attached, exported or copied.
            Dim FileName As String
            ' Holds the path of the Crystal report template inside the temp directory, which crDoc
            ' loads; the PDF itself is written to FileName plus ".pdf".
            Dim pdf_file_ As String
            '
            Dim auxem As New List(Of String)

            ' Every step, including the checks that throw for missing configuration, runs inside
            ' this Try, so each failure passes through the Catch that writes the DraroTro record
            ' and rethrows.
            Try
                '
                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog("1: Iniciando proceso impresion", My.Application.Info.AssemblyName, EventLogEntryType.Information)
                '
                iValue = 0

                '  
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Dim TemplateBal As New CLS_MailTemplateBAL
                Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL
                Dim SerieBal As New CLS_SerieBAL()

                ' Only the rule-based BAL is given this object's connection string; the other BALs
                ' above are created without setting one.
                Dim EmailRulerBal As New CLS_EmailRulerBAL With {.ConnectionString = Me.ConnectionString}

                '   Cargo la serie
                Dim SerieInfo As CLS_SerieInfo
                ' The series is looked up by FolioSeries; its BookId gates the run and its Serie
                ' text shapes the folder and file names.
                SerieInfo = SerieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                '   Genero resultado a partir el tipo de de reporte
                Data = Me.GetReportDataSource(ComprobanteInfo, SerieInfo)

                '   Obtengo configuracion desde TipoComprobante
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBal.GetTipoComprobante(ComprobanteInfo.OperationType)

                '   Cargamos contenido del email
                Dim MailTemplateInfo As EntityObjects.CLS_MailTemplateInfo = EmailRulerBal.GetMailTemplateRuler(ComprobanteInfo, SerieInfo, Data)

                '   Cargo de la plantilla
                If MailTemplateInfo Is Nothing Then
                    ' A template chosen by rule wins; the template tied to the operation type is
                    ' used only when no rule yields one.
                    MailTemplateInfo = TemplateBal.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                End If

                ' Without any template the Else branch throws, so nothing is saved, rendered,
                ' printed or sent.
                If MailTemplateInfo IsNot Nothing Then
                    Dim ClientConfigBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                    ' Client configuration that supplies the SMTP server, port, login, password,
                    ' SSL flag and the client name checked for duplex printing.
                    Dim EstuderConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ClientConfigBAL.GetConfig

                    ' A blank SmtpServer aborts the run before any file is written, even when the
                    ' caller only asked to print.
                    If Not String.IsNullOrEmpty(EstuderConfigurationInfo.SmtpServer) Then
                        ' A series with BookId 0 or lower is rejected before any path is built.
                        If SerieInfo.BookId > 0 Then
                            Dim pathOut As String
                            ' There are three output layouts. Veldavik uses the current time, as
                            ' "<out>_yyyyMM\_ddMM\_<Serie>\". The others use InvoiceDate, as
                            ' "<out>_YYYYMM\_<Serie>\", where "0#" pads month 3 to "03". DraroTro
                            ' writes directly into the output directory.
                            If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                ' The DraroTro test above uses the ProcesoImportacion argument,
                                ' while this Veldavik test reads the global ImportProcess, so a
                                ' DraroTro argument takes precedence over the global setting.
                                If MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                                    pathOut = String.Format("{0}{1}\{2}\_{3}\",
                                                            mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                            Format(Now, "_yyyyMM"),
                                                            Format(Now, "_ddMM"),
                                                            SerieInfo.Serie)
                                Else
                                    pathOut = String.Format("{0}_{1}{2}\_{3}\",
                                                            mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                            Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                                                            Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                                                            SerieInfo.Serie)
                                End If
                            Else
                                ' For DraroTro, files go straight into the output directory, with
                                ' only a trailing backslash added to the mod_path_ result.
                                pathOut = String.Format("{0}\",
                                                        mod_path_(MOD_General.gSystemConfig.OutputDirectory))
                            End If

                            ' A configured FormatOutputName pattern drives the file name; without
                            ' one, the name is the series followed by the folio.
                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                                Dim odt As DataTable = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                                ' DataSet.Tables.Add throws on a duplicate table name, so the
                                ' operation table is merged in only when Book_Header is absent;
                                ' once added, it also travels into the report data source.
                                If odt IsNot Nothing AndAlso Not Data.Tables.Contains("Book_Header") Then
                                    Data.Tables.Add(odt)
                                End If

                                If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                    ' The pattern's variables are filled from Data,
                                    ' DeleteCharactersFromFile cleans the result, and pathOut is
                                    ' then prefixed.
                                    FileName = String.Format("{0}{1}", pathOut, DeleteCharactersFromFile(ReplaceVariables(Data, MOD_General.gGeneralConfig.FormatOutputName)))
                                Else
                                    ' Reuses the incoming text file's name without its last four
                                    ' characters, e.g. "INV125.txt" gives "INV125". A name shorter
                                    ' than four characters gives Mid a negative length, which
                                    ' throws into the outer Catch; this includes the empty
                                    ' default.
                                    FileName = String.Format("{0}{1}", pathOut, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                End If
                            Else
                                If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                    ' The series is trimmed and the folio is appended without a
                                    ' separator, e.g. Serie "A " and folio 125 give "A125".
                                    FileName = String.Format("{0}{1}{2}", pathOut,
                                                             SerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber)
                                Else
                                    FileName = String.Format("{0}{1}", pathOut, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                End If
                            End If

                            ' The folder is created once the name is settled and before SaveToFile
                            ' writes into it.
                            If Not IO.Directory.Exists(pathOut) Then
                                IO.Directory.CreateDirectory(pathOut)
                            End If
                            '
                            '  Salva la informacion al archivo
                            '
                            If (ComprobanteInfo IsNot Nothing) Then
                                ' The XML attachment and the output copy below both read
                                ' "{FileName}.xml", so that file has to exist by the time they
                                ' run.
                                SaveToFile(ComprobanteInfo, FileName)
                            Else
                                Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
                            End If

                            ' A missing or table-less dataset goes to the Else branch, which
                            ' throws; the file saved above is left on disk.
                            If Data IsNot Nothing AndAlso Data.Tables.Count > 0 Then
                                ' A matching print rule can supply its own report template and
                                ' printer name, and both are used further down.
                                Dim PrintRuleInfo As CLS_RuleInfo = GetComprobantePrintRuleEx(ComprobanteInfo, SerieInfo, Data)

                                If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.PrintTemplate IsNot Nothing Then
                                    Dim PrintTemplateBal As New CLS_PrintTemplateBAL()
                                    ' The rule's published report is resolved inside
                                    ' TempDirectory.
                                    pdf_file_ = IO.Path.Combine(gSystemConfig.TempDirectory, PrintTemplateBal.LookForRPTPublished(PrintRuleInfo.PrintTemplate))
                                Else
                                    ' Without a rule template, the published report is looked up
                                    ' from the invoice itself.
                                    pdf_file_ = IO.Path.Combine(gSystemConfig.TempDirectory, LookForRPTPublished(ComprobanteInfo))
                                End If

                                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog("6: Se carga formato impresion", My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                ' The report must be loaded before SetDataSource, and the data
                                ' source includes any operation table merged in above.
                                crDoc.Load(pdf_file_)
                                crDoc.SetDataSource(Data)
                                '
                                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog("7: Se carga formato impresion", My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                '
                                Dim comprobanteBal As New CLS_ComprobanteBAL()
                                ' The QR parameters are set on crDoc before Export so that the
                                ' code appears in the PDF.
                                comprobanteBal.LoadQRCodeParameters(crDoc, ComprobanteInfo)

                                disk_file_ = New CrystalDecisions.Shared.DiskFileDestinationOptions
                                ' The PDF lands beside the invoice file with the same base name.
                                disk_file_.DiskFileName = String.Format("{0}.pdf", FileName)
                                crDoc.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                crDoc.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                                crDoc.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                crDoc.ExportOptions.DestinationOptions = disk_file_

                                ' The file this writes is the one that is later attached, printed
                                ' from the same document and copied to the output folder.
                                crDoc.Export()
                                'Delete QR Code cache info
                                Try
                                    ' Clears the cached QR data after export using the system
                                    ' connection string, not this object's; the empty Catch means
                                    ' a failure here never stops the run.
                                    Dim comprobanBal As New CLS_QRCodeBAL() With {.ConnectionString = EVRERA.GLOBAL.CONFIG.SystemConnectionString}
                                    comprobanBal.DeleteQRCode(ComprobanteInfo)
                                Catch ex As Exception

                                End Try

                                disk_file_ = Nothing

                                '   Estructura recipientes
                                Dim toList As New List(Of String)
                                For Each item As String In ComprobanteInfo.Email.Split(";"c)
                                    If LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(item.Trim()) Then
                                        toList.Add(item.Trim())
                                    End If
                                Next

                                Dim emailTo As New List(Of String)
                                Dim emailAUX As New List(Of String)
                                '
                                If toList.Count > 1 Then
                                    ' With two or more valid addresses, the first stays as the
                                    ' main recipient and the rest move to emailAUX, e.g. [a, b, c]
                                    ' becomes toList [a] and emailAUX [b, c]; with one address or
                                    ' none, emailAUX stays empty.
                                    emailTo.Add(toList(0))
                                    For i As Integer = 1 To toList.Count - 1
                                        emailAUX.Add(toList(i).Trim)
                                    Next
                                    toList.Clear()
                                    toList.Add(emailTo(0).Trim)
                                End If
                                '
                                'Estructura adjuntos
                                Dim attachments As New List(Of String)()
                                ' The template's flags decide which generated files are attached;
                                ' these paths are added by name without checking that the files
                                ' exist.
                                If (MailTemplateInfo.SendXmlFile) Then
                                    attachments.Add(String.Format("{0}.xml", FileName))
                                End If

                                If (MailTemplateInfo.SendPdfFile) Then
                                    attachments.Add(String.Format("{0}.pdf", FileName))
                                End If

                                ' Operation files are attached only when the path is non-blank and
                                ' the file exists; Observaciones2 is treated as a file path here
                                ' as well.
                                If OperacionInfo IsNot Nothing AndAlso OperacionInfo.PDFFile.Trim <> String.Empty Then
                                    If System.IO.File.Exists(OperacionInfo.PDFFile) Then
                                        attachments.Add(String.Format("{0}", OperacionInfo.PDFFile))
                                    End If
                                End If

                                If OperacionInfo IsNot Nothing AndAlso OperacionInfo.Observaciones2 <> String.Empty Then
                                    If System.IO.File.Exists(OperacionInfo.Observaciones2) Then
                                        attachments.Add(String.Format("{0}", OperacionInfo.Observaciones2))
                                    End If
                                End If

                                auxem = attachments
                                '
                                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("10: Proceso envio de correo ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                '
                                If SendToPrint Then
                                    Try
                                        ' Compares characters two to four of ClientName, e.g.
                                        ' "XDPX Norte" matches. A name shorter than four
                                        ' characters throws, and the empty Catch leaves the
                                        ' orientation and duplex unchanged.
                                        If EstuderConfigurationInfo.ClientName.Substring(1, 3).ToUpper = "DPX" Then
                                            crDoc.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape
                                            crDoc.PrintOptions.PrinterDuplex = CrystalDecisions.Shared.PrinterDuplex.Vertical
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    '
                                    If PrintName.Trim <> String.Empty Then
                                        ' Special invoices always use PrintNameAux and the others
                                        ' use PrintName. When PrintName is blank this whole block
                                        ' is skipped and the report keeps its own printer.
                                        Dim _impresora As String = IIf(Not ComprobanteInfo.IsEspecial, PrintName.Trim, PrintNameAux.Trim)
                                        EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("10.1: Envio automatico impresion ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                        If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.PrinterName.Trim <> String.Empty Then
                                            ' A rule printer replaces PrintName only for
                                            ' non-special invoices, and the rule is stored on
                                            ' ComprobanteInfo only when it names a printer.
                                            _impresora = IIf(Not ComprobanteInfo.IsEspecial, PrintRuleInfo.PrinterName.Trim, PrintNameAux.Trim)
                                            '
                                            ComprobanteInfo.PrintRule = PrintRuleInfo
                                        End If

                                        EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("10.2: Se obtiene nombre impresora ({0}_{1}) ({2})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString, _impresora), My.Application.Info.AssemblyName, EventLogEntryType.Information)

                                        crDoc.PrintOptions.PrinterName = _impresora
                                    End If

                                    EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("10.3: Envio impresion ({0}_{1}) (copias: {2})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString, ComprobanteInfo.Impresiones), My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                    Try
                                        ' One job per copy in Impresiones; the arguments print all
                                        ' pages once, so zero or fewer copies prints nothing. A
                                        ' print error stops the remaining copies and is logged,
                                        ' but mailing still follows.
                                        For i As Integer = 1 To ComprobanteInfo.Impresiones
                                            crDoc.PrintToPrinter(1, False, 0, 0)
                                        Next
                                    Catch ex As Exception
                                        Dim msg As String = String.Format("[999] - Error en impresión ({0}_{1}) - {2} )", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString, ex.Message)
                                        EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(msg, My.Application.Info.AssemblyName, EventLogEntryType.Error)
                                    End Try

                                End If

                                '       Reemplazamos el contenido
                                MailTemplateInfo.Subject = ReplaceVariables(Data, MailTemplateInfo.Subject)
                                ' Placeholders are filled from Data directly on the template
                                ' object, and this happens even when SendToMail is False.
                                MailTemplateInfo.Body = ReplaceVariables(Data, MailTemplateInfo.Body)

                                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("11: Se prepara envio automatico de correo ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)
                                If SendToMail Then
                                    Try
                                        Dim ConfigBal2 As New CLS_GeneralConfigBAL()
                                        ' Reloads the general configuration so SeEnviaCC is read
                                        ' fresh; the new object also replaces the global that
                                        ' later callers see.
                                        gGeneralConfig = ConfigBal2.LoadGeneralConfiguracion()
                                        '
                                        If gGeneralConfig.SeEnviaCC Then   '/Si se envia visible o no se envia a la lista cc.
                                            ' With SeEnviaCC set, only the first address goes in
                                            ' To, and emailAUX is passed as the extra recipient
                                            ' list.
                                            iValue = LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfigurationInfo.SmtpServer, EstuderConfigurationInfo.SmtpPort, EstuderConfigurationInfo.SmtpLogin, EstuderConfigurationInfo.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, toList, MailTemplateInfo.Subject, MailTemplateInfo.Body, False, True, attachments, EstuderConfigurationInfo.SmtpSSL, emailAUX)
                                        Else
                                            ' Otherwise the extra addresses are merged into To, so
                                            ' every recipient is a direct one.
                                            For Each item As String In emailAUX
                                                toList.Add(item)
                                            Next
                                            iValue = LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfigurationInfo.SmtpServer, EstuderConfigurationInfo.SmtpPort, EstuderConfigurationInfo.SmtpLogin, EstuderConfigurationInfo.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, toList, MailTemplateInfo.Subject, MailTemplateInfo.Body, False, True, attachments, EstuderConfigurationInfo.SmtpSSL)
                                        End If

                                        EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("11.1: Se genero envio correo ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)

                                        ' The invoice is marked as sent and persisted only when
                                        ' SendEmailMessage returned without throwing.
                                        ComprobanteInfo.IsSent = True
                                        Me.SetStatusEnvio(ComprobanteInfo)
                                    Catch ex As System.Exception
                                        ' A send failure is logged under the "Interfase" source
                                        ' only when the invoice has an address. It is not
                                        ' rethrown, so the output copy still runs and the method
                                        ' returns normally.
                                        If ComprobanteInfo.Email <> String.Empty Then
                                            ' Actualización para ver desde la bitácora de eventos.
                                            EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Error en envío:  CFD serie/folio: {0}{1} Cuentas: {2} Error: {3}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.Email, ex.Message), "Interfase", EventLogEntryType.Error)
                                        End If
                                    End Try
                                End If
                                '
                                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("12: Copia de archivos a carpeta de salida ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)

                                Try

                                Catch ex As Exception

                                End Try

                                'COpia información a output
                                Try
                                    Dim pathOutput As String = ""

                                    ' This choice reads only the global ImportProcess and not the
                                    ' ProcesoImportacion argument used for the earlier paths.
                                    If MOD_General.gSystemConfig.ImportProcess <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        If MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                                            ' Veldavik copies go flat into "<out>ERP\".
                                            pathOutput = String.Format("{0}{1}\",
                                                                    mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                                    "ERP")
                                        Else
                                            ' E.g. NumeroControl "NC7", Serie "A ", folio 125 and
                                            ' a March invoice date give
                                            ' "<out>ERP\_YYYY03\NC7_A125\", where YYYY is the
                                            ' invoice year.
                                            pathOutput = String.Format("{0}{1}\_{2}{3}\{4}_{5}{6}\",
                                                                    mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                                    "ERP",
                                                                    Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                                                                    Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                                                                    ComprobanteInfo.NumeroControl,
                                                                    SerieInfo.Serie.Trim,
                                                                    ComprobanteInfo.FolioNumber.ToString.Trim)
                                        End If
                                        If Not System.IO.Directory.Exists(pathOutput) Then
                                            System.IO.Directory.CreateDirectory(pathOutput)
                                        End If
                                    Else
                                        ' For DraroTro, copies share the output directory itself,
                                        ' and their names come from GetComprobanteOutputFileName.
                                        pathOutput = String.Format("{0}\",
                                                                    mod_path_(MOD_General.gSystemConfig.OutputDirectory))
                                        If Not System.IO.Directory.Exists(pathOutput) Then
                                            System.IO.Directory.CreateDirectory(pathOutput)
                                        End If
                                    End If
                                    '
                                    pathOutput = String.Format("{0}{1}",
                                                             pathOutput,
                                                             Me.GetComprobanteOutputFileName(ComprobanteInfo))

                                    ' File.Copy overwrites an existing target. A copy error is
                                    ' logged, and when the XML copy fails the PDF copy is never
                                    ' attempted.
                                    System.IO.File.Copy(String.Format("{0}.xml", FileName), String.Concat(pathOutput.Trim, ".xml"), True)
                                    System.IO.File.Copy(String.Format("{0}.pdf", FileName), String.Concat(pathOutput.Trim, ".pdf"), True)

                                Catch ex As Exception
                                    ' Copy errors are only logged and never fail the method.
                                    EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Error en copia de archivos a carpeta de salida ({0}_{1}) - {2}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString, ex.Message), My.Application.Info.AssemblyName, EventLogEntryType.Error)
                                End Try
                            Else
                                ' For DraroTro, a status record with code "00" and the reason is
                                ' written before the throw.
                                If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                    Dim FACTURAKFilesDao As New CLS_FilesGenericDAO(ConnectionString)
                                    ' The stamping date is written in "yyyy/MMdd" form, the same
                                    ' pattern every status record in this method uses.
                                    FACTURAKFilesDao.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "CFDI Timbrado, pero error en envio de correo", "No fue posible obtener la fuente de origen del reporte."), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                                End If

                                Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                            End If
                        Else
                            If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                Dim FACTURAKFilesDao As New CLS_FilesGenericDAO(ConnectionString)
                                FACTURAKFilesDao.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "CFDI Timbrado, pero error en envio de correo", "No encontré el id del book de la serie utilizada."), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                            End If

                            Throw New Exception("No encontré el id del book de la serie utilizada.")
                        End If
                    Else
                        If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                            Dim FACTURAKFilesDao As New CLS_FilesGenericDAO(ConnectionString)
                            ' The reason written to the record (sender mail not configured)
                            ' differs from the thrown message, which points at the SMTP server
                            ' setting.
                            FACTURAKFilesDao.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "CFDI Timbrado, pero error de Correo remitente", "No se ha configurado correo en la configuracion general de Facturak."), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                        End If

                        Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")
                    End If
                Else
                    If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                        Dim FACTURAKFilesDao As New CLS_FilesGenericDAO(ConnectionString)
                        FACTURAKFilesDao.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "CFDI Timbrado, pero error en envio de correo", "No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email."), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                    End If

                    Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If
                '
                EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("13: Termina proceso de impresion ({0}_{1})", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString), My.Application.Info.AssemblyName, EventLogEntryType.Information)
                '
            Catch ex As Exception
                If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                    Dim FACTURAKFilesDao As New CLS_FilesGenericDAO(ConnectionString)
                    ' CR and LF are stripped from the exception message so the record's reason
                    ' stays on one line.
                    FACTURAKFilesDao.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "CFDI Timbrado, pero error en envio de correo", ex.Message.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                End If

                ' The report is closed and released before the rethrow, and Finally runs after
                ' this Catch as well.
                If crDoc IsNot Nothing Then
                    crDoc.Close()
                    crDoc.Dispose()
                End If

                Throw ex
            Finally '


                ' Finally releases the report on every path, including a successful run.
                If crDoc IsNot Nothing Then
                    crDoc.Close()
                    crDoc.Dispose()
                End If

                If disk_file_ IsNot Nothing Then
                    disk_file_ = Nothing
                End If

            End Try

            ' Returns 0, or the value that SendEmailMessage returned when the mail call completed.
            Return iValue

        End Function

    End Class
End Namespace
