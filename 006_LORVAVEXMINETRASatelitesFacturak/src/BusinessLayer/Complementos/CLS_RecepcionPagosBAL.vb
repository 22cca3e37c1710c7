' Sends a payment complement by email and returns 1 when the whole sequence finishes. On an early
' exit, or on a failure in interface mode, it returns 0. It reads the payment row and resolves the
' mail template for the operation type. If an SMTP server is configured, it writes the XML,
' renders the PDF with Crystal Reports (saving an output copy and printing in interface mode) and
' writes a cancellation acknowledgment. It then sends through Outlook, SendGrid, plain SMTP or a
' web service, and cleans up afterwards. ComprobanteInfo is shared by every step and is replaced
' by the full document record when a PDF is produced.
Imports LORVAVEX.MinetraCore
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.PROCNASA
Imports Pshared = CrystalDecisions.Shared
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROGFORM.CLS_LogFile
Imports System.IO
Imports ComplementoPago = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects


Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


    ''' <summary>
    ''' Correo replaces the stored address. EsPorInterfase switches to batch behaviour: no address
    ''' prompt, an output-folder copy, optional printing, sending only when AutomaticSendToMailPagos
    ''' is set, and failures logged instead of thrown. VerPDF keeps the temporary files and opens
    ''' the PDF. ValidarCorreo asks for confirmation of an existing address. ProcesoImportacion and
    ''' FacturakFileNameTXT_A select the DraroTro file naming and status records.
    ''' </summary>
    Public Overridable Function EnvioCorreoPago(idPAG As Integer,
                                                Optional Correo As String = "",
                                                Optional ByVal EsPorInterfase As Boolean = False,
                                                Optional VerPDF As Boolean = False,
                                                Optional ValidarCorreo As Boolean = False,
                                                Optional ProcesoImportacion As String = "",
                                                Optional FacturakFileNameTXT_A As String = ""
                                                ) As Integer

        ' Collects attachment paths while the files are generated, but it is replaced at 384 by a
        ' list rebuilt from the final path variables.
        Dim lstForCorreo As New List(Of String)
        ' Declared outside the Try blocks so the PDF error handler can close and dispose the
        ' report after a partial load.
        Dim rptTmp As ReportDocument = Nothing
        Dim ReporteDestino As Pshared.DiskFileDestinationOptions
        Dim cComprobante As New CLS_ComprobanteBAL
        Dim cRules As New CLS_EmailRulerBAL
        Dim oMailTemplate As EntityObjects.CLS_MailTemplateInfo
        ' These paths stay empty when their generation step is skipped, and the later attachment,
        ' upload and delete steps read them as they are.
        Dim FullPDFFileName As String = ""
        Dim FullXMLFileName As String = ""
        Dim filePDF As String = ""
        Dim filePath As String = ""
        Dim retVal As Integer
        Dim DATAPAG As DataRow
        Dim cPagoDAO As New CLS_RecepcionPagosDAO
        Dim ComprobanteInfo As New CLS_ComprobanteInfo
        Dim myDSPago As DataSet
        Dim oEmailTemplateBAL As CLS_MailTemplateBAL
        Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo
        Dim oSerie As CLS_SerieInfo
        Dim objRule As CLS_RuleInfo
        Dim emisorCorreo As CLS_ClienteInfo

        ' Starts as Nothing so the Estuder configuration is read once, at 111, only when a usable
        ' template exists.
        Dim vEstuderConfigInfo As CLS_EstuderConfigurationInfo = Nothing
        Dim vNameComprobanteXml As String = ""
        Dim oComprobanteBAL As New CLS_ClienteBAL
        Dim emisorRFC As String
        Dim PrinterName As String
        Dim FullInterfaseFileName As String = ""
        ' Set to 1 only at 589, after sending and cleanup. Every other exit returns 0 or throws.
        retVal = 0
        ' Loaded outside the Try, so a failure here reaches the caller directly, with no DraroTro
        ' record and no event-log entry. It supplies IsAutoSendAcuse and SavePDFInDB.
        Dim oGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        ' The row's fields are read before the Try. A missing column, or a DBNull passed to CInt,
        ' throws straight to the caller, even in interface mode.
        DATAPAG = cPagoDAO.EmailPago(idPAG)
        ComprobanteInfo.Id = DATAPAG("NUM_DOC")
        ComprobanteInfo.ComprobanteBookId = CInt(DATAPAG("ComprobanteBookID"))
        ComprobanteInfo.FolioSeries = DATAPAG("FolioSeries")
        ' The client lookup at 67 is keyed by the ReceptorRFC column. The same value is passed to
        ' InputMail.
        emisorRFC = DATAPAG("ReceptorRFC").ToString

        ' May return Nothing. The client's email is only backfilled at 583 when a client was found
        ' with a blank address.
        emisorCorreo = oComprobanteBAL.GetClienteByRfc(emisorRFC)

        Try
            oEmailTemplateBAL = New CLS_MailTemplateBAL
            Dim oCTipoComproban As New CLS_TipoComprobanteBAL

            ' The series lookup uses this instance's ConnectionString. oSerie is later
            ' dereferenced for OperationType, Serie and BookId.
            oSerie = New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}.GetSeriesBySerie(DATAPAG("FolioSeries"))
            oTipoComprobanteInfo = oCTipoComproban.GetTipoComprobante(DATAPAG("OperationType"))

            ' A caller-supplied address wins over the stored one. Either value may hold several
            ' addresses separated by ";", which are split at 389.
            If Correo = "" Then
                ComprobanteInfo.Email = DATAPAG("Email").ToString
            Else
                ComprobanteInfo.Email = Correo
            End If

            ' The operation type comes from the series, not from the payment row. The template
            ' itself, however, is chosen from the OperationType column at 74.
            ComprobanteInfo.OperationType = oSerie.OperationType
            Dim oGeneralConfigBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
            Dim oGeneralConfig_pago As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
            ' A second general configuration load. Only its CorreosPago list is used, and it is
            ' passed to InputMail as the known payment addresses.
            oGeneralConfig_pago = oGeneralConfigBAL.LoadGeneralConfiguracion()


            ' An address that is already present is confirmed through InputMail only when
            ' ValidarCorreo is set. A False result returns 0 before any file is created.
            If Not String.IsNullOrEmpty(ComprobanteInfo.Email) AndAlso Not EsPorInterfase Then
                If ValidarCorreo Then
                    If Not InputMail(ComprobanteInfo.Email, oGeneralConfig_pago.CorreosPago, emisorRFC) Then
                        Return 0
                    End If
                End If
            End If

            ' Outside interface mode an empty address always goes through InputMail, and a False
            ' result returns 0. In interface mode an empty address falls through to the exception
            ' at 602.
            If String.IsNullOrEmpty(ComprobanteInfo.Email) AndAlso Not EsPorInterfase Then
                If Not InputMail(ComprobanteInfo.Email, oGeneralConfig_pago.CorreosPago, emisorRFC) Then
                    Return 0
                End If
            End If

            ' Both tests agree for strings in VB, because Nothing compares equal to "". The block
            ' runs only for a non-empty address.
            If ComprobanteInfo.Email <> "" Or Not String.IsNullOrEmpty(ComprobanteInfo.Email) Then

                ' The template decides which files are attached (SendXmlFile, SendPdfFile) and how
                ' the mail is sent. A template without a sender address leads to the branch at
                ' 590.
                oMailTemplate = oEmailTemplateBAL.GetMailTemplateByTipoComprobante(oTipoComprobanteInfo)

                If oMailTemplate IsNot Nothing AndAlso Not String.IsNullOrEmpty(oMailTemplate.Email) Then


                    ' The client configuration is read from the global Estuder connection, not
                    ' from this instance's ConnectionString. It supplies the SMTP settings and the
                    ' footer text.
                    Dim cClientConfig As New CLS_ClientConfiguration With {.ConnectionString = [Global].CONFIG.EstuderConnectionString}

                    If (vEstuderConfigInfo Is Nothing) Then
                        vEstuderConfigInfo = cClientConfig.GetConfig()
                    End If

                    ' Without an SMTP server, every file-generation step is skipped. Execution
                    ' continues at 366, where the attachment list is built from the still-empty
                    ' path variables.
                    If (Not String.IsNullOrEmpty(vEstuderConfigInfo.SmtpServer)) Then

                        ' The temporary directory as returned by mod_path_. Names returned by
                        ' ExportToXML are appended to it directly at 145.
                        filePath = String.Format("{0}", Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory))

                        If oMailTemplate.SendXmlFile Then

                            ' The export writes into the temporary directory, so it is created
                            ' first if it is absent.
                            If Not Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then
                                Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                            End If

                            ' Refers to the same object as ComprobanteInfo, which was created with
                            ' New at 45.
                            Dim myComprobante As CLS_ComprobanteInfo = ComprobanteInfo

                            If (myComprobante IsNot Nothing) Then

                                ' ExportToXML runs on a separate instance of this class. It
                                ' returns only the file name, which is joined to filePath below.
                                Dim OFilesE As New CLS_RecepcionPagosBAL


                                Dim NombreArchivo As String
                                ' For the DraroTro import, every generated name comes from
                                ' FacturakFileNameTXT_A minus its last four characters. For
                                ' example, "PAGO123.txt" gives "PAGO123". That name must be at
                                ' least four characters long, or Mid receives a negative length
                                ' and throws.
                                If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString() Then
                                    ' Outside the DraroTro import, empty strings are passed, and
                                    ' ExportToXML picks the name itself.
                                    NombreArchivo = OFilesE.ExportToXML(idPAG, filePath, "", "")
                                Else
                                    NombreArchivo = OFilesE.ExportToXML(idPAG, filePath, ProcesoImportacion, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                End If


                                ' Full path of the exported XML. It is also used as the
                                ' web-service attachment source at 498 and is deleted at 576.
                                FullXMLFileName = String.Format("{0}{1}", filePath, NombreArchivo)
                                lstForCorreo.Add(String.Format("{0}", FullXMLFileName))

                            Else
                                Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                            End If

                        End If

                        ' From here on, ComprobanteInfo refers to the full document linked to the
                        ' payment, not to the object filled from the payment row.
                        If oMailTemplate.SendPdfFile Then

                            Dim oComplementoPagoBAL As New CLS_RecepcionPagosBAL
                            Dim oComplementoPagoInfo As New ComplementoPago

                            ' The address chosen above is kept aside because the record loaded at
                            ' 161 replaces ComprobanteInfo. It is restored at 162 so the address
                            ' survives.
                            Dim Emisor As Object = ComprobanteInfo.Email
                            ' The complement found by idPAG gives ComprobanteId and
                            ' ComprobanteBookId, which locate the document record.
                            oComplementoPagoInfo = oComplementoPagoBAL.GetComplementoByNumDoc(idPAG)
                            ComprobanteInfo = cComprobante.GetComprobanteByBookIdNum_Doc(oComplementoPagoInfo.ComprobanteId, oComplementoPagoInfo.ComprobanteBookId)
                            ComprobanteInfo.Email = Emisor

                            ' When FaltanValoresEnComprobante reports missing values, the record
                            ' is saved before its data source is built.
                            If cComprobante.FaltanValoresEnComprobante(ComprobanteInfo) Then
                                cComprobante.Save(ComprobanteInfo)
                            End If

                            ' myDSPago is assigned only in this branch. Without PDF sending it
                            ' stays Nothing when the subject is built at 412.
                            myDSPago = cComprobante.GetComprobanteDataSource(ComprobanteInfo)

                            ' Book tables are added only when the series points to a book (BookId
                            ' > 0) and that book names both a header table and a detail table.
                            If oSerie IsNot Nothing AndAlso oSerie.BookId > 0 Then
                                Dim bookInfo As CLS_BookInfo = New CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook(oSerie.BookId)

                                If bookInfo.HeaderTableName.Trim() <> "" AndAlso bookInfo.DetailTableName.Trim <> "" Then

                                    Dim OBookDocument As New CLS_Book_Document(bookInfo, Me.ConnectionString)

                                    ' The first call loads the document by operation id. The
                                    ' second call filters the header and the detail by the first
                                    ' header row's cve_enc. Any failure there, including an empty
                                    ' header table, is swallowed, so the first load remains.
                                    OBookDocument.SetNumDocto(ComprobanteInfo.OperationId)

                                    Try
                                        OBookDocument.SetNumDocto(ComprobanteInfo.OperationId,
                                            String.Format("cve_enc = {0}", OBookDocument.dtEnc.Rows(0)("cve_enc")),
                                            String.Format("cve_enc = {0}", OBookDocument.dtEnc.Rows(0)("cve_enc"))
                                            )
                                    Catch ex As Exception
                                    End Try

                                    ' Copies are needed because a DataTable can belong to only one
                                    ' DataSet. The fixed names Book_Header and Book_Detail let the
                                    ' report and ReplaceVariables find them, and 240 checks for
                                    ' Book_Header.
                                    If OBookDocument.dtEnc IsNot Nothing AndAlso OBookDocument.dtDet IsNot Nothing Then
                                        Dim dtEnc As DataTable = OBookDocument.dtEnc.Copy()
                                        dtEnc.TableName = "Book_Header"
                                        myDSPago.Tables.Add(dtEnc)

                                        Dim dtDet As DataTable = OBookDocument.dtDet.Copy()
                                        dtDet.TableName = "Book_Detail"
                                        myDSPago.Tables.Add(dtDet)
                                    End If

                                    OBookDocument = Nothing

                                End If
                            End If

                            ' A rule with its own print template takes precedence over the
                            ' document's default report lookup at 209.
                            objRule = cComprobante.GetComprobantePrintRuleEx(ComprobanteInfo, oSerie, myDSPago)

                            If objRule IsNot Nothing AndAlso objRule.PrintTemplate IsNot Nothing Then
                                Dim O As New CLS_PrintTemplateBAL
                                filePDF = Path.Combine(MOD_General.gSystemConfig.TempDirectory, O.LookForRPTPublished(objRule.PrintTemplate))

                            Else
                                filePDF = Path.Combine(MOD_General.gSystemConfig.TempDirectory,
                                               cComprobante.LookForRPTPublished(ComprobanteInfo))
                            End If

                            ' A blank report path silently skips the PDF step, and FullPDFFileName
                            ' stays "".
                            If filePDF IsNot Nothing AndAlso filePDF.Trim() <> "" Then

                                Try
                                    cComprobante.GetComprobantePrintRule(ComprobanteInfo)

                                    If EsPorInterfase Then
                                        ' The output folder depends on the import process.
                                        ' Veldavik uses today's date as "_yyyyMM\_ddMM\_<serie>\".
                                        ' The others use the invoice date as "_yyyyMM\_<serie>\";
                                        ' the "00##" and "0#" formats pad to four and two digits.
                                        Dim filePath2 As String = If(MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                                                                             String.Format("{0}{1}\{2}\_{3}\", Funciones.mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                                                                                        Format(Now, "_yyyyMM"),
                                                                                                                        Format(Now, "_ddMM"),
                                                                                                                        oSerie.Serie),
                                                                             String.Format("{0}_{1}{2}\_{3}\", Funciones.mod_path_(MOD_General.gSystemConfig.OutputDirectory),
                                                                                                                        Format(Year(ComprobanteInfo.InvoiceDate), "00##"),
                                                                                                                        Format(Month(ComprobanteInfo.InvoiceDate), "0#"),
                                                                                                                        oSerie.Serie))

                                        ' For example, in the non-Veldavik branch, month 3
                                        ' formatted with "0#" gives "03", and series P gives a
                                        ' folder ending in "_yyyy03\_P\".
                                        If Not Directory.Exists(filePath2) Then
                                            Directory.CreateDirectory(filePath2)
                                        End If

                                        ' Uses the global gGeneralConfig, not the local
                                        ' oGeneralConfig. A non-blank FormatOutputName is expanded
                                        ' from myDSPago's values and then passed through
                                        ' DeleteCharactersFromFile.
                                        If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                                            Dim operationtable As DataTable = cComprobante.GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                                            ' The operation table is added only when no book
                                            ' header table was attached above, so the data set
                                            ' never gets both.
                                            If operationtable IsNot Nothing AndAlso (Not myDSPago.Tables.Contains("Book_Header")) Then
                                                myDSPago.Tables.Add(operationtable)
                                            End If

                                            If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString() Then
                                                FullInterfaseFileName = String.Format("{0}{1}", filePath2, cComprobante.DeleteCharactersFromFile(cComprobante.ReplaceVariables(myDSPago, gGeneralConfig.FormatOutputName)))
                                            Else
                                                FullInterfaseFileName = String.Format("{0}{1}", filePath2, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                            End If

                                        Else
                                            If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString() Then
                                                ' The fallback name is the trimmed series followed
                                                ' by the folio number. For example, series "P " with
                                                ' folio 15 gives "P15".
                                                FullInterfaseFileName = String.Format("{0}{1}{2}", filePath2, oSerie.Serie.Trim(), ComprobanteInfo.FolioNumber)
                                            Else
                                                FullInterfaseFileName = String.Format("{0}{1}", filePath2, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                            End If
                                        End If

                                        If ComprobanteInfo IsNot Nothing Then
                                            ' Writes the document under the interface base name.
                                            ' The PDF for the same base name gets ".pdf" at 281.
                                            CLS_ComprobanteBAL.SaveToFile(ComprobanteInfo, FullInterfaseFileName)
                                        Else
                                            Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
                                        End If

                                    End If

                                    rptTmp = Nothing
                                    ' The report parameter @NUM_DOC receives the payment id, not
                                    ' the document id.
                                    Dim params As Hashtable = New Hashtable
                                    params.Add("@NUM_DOC", idPAG)
                                    rptTmp = CLS_ReportBAL.LoadRPT(filePDF, params)
                                    cComprobante.LoadQRCodeParameters(rptTmp, ComprobanteInfo)

                                    If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString() Then
                                        ' The temporary PDF follows the same series-and-folio
                                        ' pattern, for example "P15.pdf".
                                        FullPDFFileName = String.Format("{0}{1}{2}.pdf", Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory), oSerie.Serie.Trim(), ComprobanteInfo.FolioNumber)
                                    Else
                                        FullPDFFileName = String.Format("{0}{1}.pdf", Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory), Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                    End If

                                    ReporteDestino = New Pshared.DiskFileDestinationOptions
                                    ReporteDestino.DiskFileName = FullPDFFileName
                                    ' When an interface name exists, the PDF is exported only to
                                    ' the output folder. The temporary file named in
                                    ' FullPDFFileName is then not created, which is why 375 and
                                    ' 555 prefer the interface path.
                                    If EsPorInterfase AndAlso Not String.IsNullOrEmpty(FullInterfaseFileName) Then
                                        ReporteDestino.DiskFileName = String.Format("{0}.pdf", FullInterfaseFileName)
                                    End If


                                    ' ExportFormatType is assigned twice and the later assignment
                                    ' wins, so the export is PDF, using the
                                    ' PdfRtfWordFormatOptions object.
                                    rptTmp.ExportOptions.ExportDestinationType = Pshared.ExportDestinationType.DiskFile
                                    rptTmp.ExportOptions.ExportFormatType = Pshared.ExportFormatType.WordForWindows
                                    rptTmp.ExportOptions.ExportFormatOptions = New Pshared.PdfRtfWordFormatOptions
                                    rptTmp.ExportOptions.ExportFormatType = Pshared.ExportFormatType.PortableDocFormat
                                    rptTmp.ExportOptions.DestinationOptions = ReporteDestino
                                    rptTmp.Export()
                                    ReporteDestino = Nothing

                                    ' A printer is assigned only when an invoice printer is
                                    ' configured. A rule printer replaces it, but special
                                    ' documents use the auxiliary printer instead.
                                    If MOD_General.gSystemConfig.PrinterNameFacturas.Trim <> String.Empty Then

                                        PrinterName = MOD_General.gSystemConfig.PrinterNameFacturas.Trim()

                                        If objRule IsNot Nothing AndAlso objRule.PrinterName.Trim <> String.Empty Then
                                            ' IIf evaluates both arguments, so both printer
                                            ' settings are read whatever IsEspecial is. The result
                                            ' is an Object converted to the printer name.
                                            PrinterName = IIf(Not ComprobanteInfo.IsEspecial, objRule.PrinterName.Trim(), MOD_General.gSystemConfig.PrinterNameFacturasAux.Trim())
                                            ComprobanteInfo.PrintRule = objRule
                                        End If

                                        rptTmp.PrintOptions.PrinterName = PrinterName

                                    End If

                                    ' Printing happens only in interface mode with automatic
                                    ' printing, using the document's Impresiones copy count. A
                                    ' printer error is logged and does not stop the send.
                                    If EsPorInterfase AndAlso MOD_General.gSystemConfig.AutomaticSendToPrinterPagos Then

                                        Try
                                            rptTmp.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                        Catch exp As Exception
                                            CLS_EventLog.WriteToEventLog(String.Format("[999] - Error en impresión ({0}_{1}) - {2} )", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString(), exp.Message), "WelvoNia", EventLogEntryType.Error, "Application")
                                        End Try

                                    End If

                                    lstForCorreo.Add(String.Format("{0}", FullPDFFileName))

                                    ' The report is released after export and printing. On any
                                    ' error the handler below releases it and rethrows with only
                                    ' the message text.
                                    rptTmp.Close()
                                    rptTmp.Dispose()
                                    ReporteDestino = Nothing
                                Catch exp As Exception
                                    If rptTmp IsNot Nothing Then
                                        rptTmp.Close()
                                        rptTmp.Dispose()
                                    End If
                                    Throw New Exception(String.Format("Error en la generación del PDF {0}", exp.Message))
                                End Try

                            End If


                        End If


                        ' The acknowledgment file is produced only when auto-send is configured
                        ' and the document is cancelled and carries non-blank acknowledgment text.
                        If oGeneralConfig.IsAutoSendAcuse Then

                            If Not Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then
                                Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                            End If

                            ' The acknowledgment base name has no extension. The attachment and
                            ' the later delete both use this name plus ".xml". Outside the DraroTro
                            ' import, the timestamp suffix keeps repeated sends for the same folio
                            ' from sharing a file.
                            vNameComprobanteXml = If(ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString(), String.Format("{0}AC_{1}{2}_{3}", Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory), oSerie.Serie.Trim(), ComprobanteInfo.FolioNumber.ToString, Format(Now, "yyyyMMddHHmmss")), String.Format("{0}AC_{1}", Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory), Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4)))

                            ' For example, series P with folio 15 gives "<temp>AC_P15_" followed
                            ' by a 14-digit timestamp, and ".xml" is added when the file is
                            ' attached.
                            If (ComprobanteInfo IsNot Nothing) Then

                                If ComprobanteInfo.isCancelledSAT Then
                                    If ComprobanteInfo.AcuseCancelado.ToString.Trim() <> "" Then

                                        ' The acknowledgment is written under the base name. The
                                        ' attachment added at 354 and the delete at 568 both
                                        ' append ".xml".
                                        CLS_ComprobanteBAL.SaveAcuseCancelacionToFile(ComprobanteInfo, vNameComprobanteXml)

                                        lstForCorreo.Add(String.Format("{0}.xml", vNameComprobanteXml))

                                    End If
                                End If

                            Else
                                Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                            End If
                        End If

                    End If

                    Dim Correos() As String = ComprobanteInfo.Email.Split(";")

                    ' The final attachment list follows the template flags. If a generation step
                    ' was skipped, its entry is an empty path.
                    Dim lstFilesEmail As New List(Of String)

                    If oMailTemplate.SendXmlFile Then
                        lstFilesEmail.Add(String.Format("{0}", FullXMLFileName))
                    End If

                    If oMailTemplate.SendPdfFile Then
                        ' The interface output path, with ".pdf" appended, is preferred whenever
                        ' it is set, matching the export destination chosen at 280.
                        lstFilesEmail.Add(String.Format("{0}", IIf(Not String.IsNullOrEmpty(FullInterfaseFileName), FullInterfaseFileName & ".pdf", FullPDFFileName)))
                    End If

                    ' Uses the same conditions as 349 and 350, so the acknowledgment is listed
                    ' only when it was written.
                    If (oGeneralConfig.IsAutoSendAcuse) AndAlso (ComprobanteInfo.isCancelledSAT) Then
                        If ComprobanteInfo.AcuseCancelado.Trim() <> "" Then
                            lstFilesEmail.Add(String.Format("{0}.xml", vNameComprobanteXml))
                        End If
                    End If

                    ' Replaces the list gathered during generation, so entries added earlier, such
                    ' as the temporary PDF path at 316, are dropped.
                    lstForCorreo = lstFilesEmail

                    lstForCorreo = lstFilesEmail

                    Dim lstCorreos As New List(Of String)
                    Dim strCorreos As String() = ComprobanteInfo.Email.Split(";")

                    If (strCorreos IsNot Nothing) AndAlso (strCorreos.Length > 0) Then
                        For Each sCorreo As String In strCorreos
                            If CLS_Email.IsValidEmailAddress(sCorreo.Trim()) Then
                                lstCorreos.Add(sCorreo.Trim())
                            End If
                        Next
                    End If

                    Dim FileToErase As New List(Of String)
                    Dim LstRemitesTALREMEX As New List(Of String)
                    ' With several valid addresses, the first stays as the sole To recipient and
                    ' the rest move to LstRemitesTALREMEX. For example, three valid addresses give
                    ' one To and two extras. With no valid address, lstCorreos is empty.
                    If lstCorreos.Count > 1 Then
                        FileToErase.Add(lstCorreos(0).Trim())

                        For i As Integer = 1 To lstCorreos.Count - 1
                            LstRemitesTALREMEX.Add(lstCorreos(i).Trim())
                        Next
                        lstCorreos.Clear()
                        lstCorreos.Add(FileToErase(0).Trim())
                    End If

                    ' Declared As Object, so ReplaceVariables is resolved at run time. The
                    ' template's Subject is overwritten in memory with values from myDSPago.
                    Dim _comprobanteBAL As Object = New CLS_ComprobanteBAL
                    oMailTemplate.Subject = _comprobanteBAL.ReplaceVariables(myDSPago,
                                                                             oMailTemplate.Subject)

                    Try

                        ' In interface mode without AutomaticSendToMailPagos, nothing is sent. The
                        ' cleanup and client update below still run and the method returns 1.
                        If (Not EsPorInterfase) OrElse (EsPorInterfase AndAlso MOD_General.gSystemConfig.AutomaticSendToMailPagos) Then

                            'aqui agregado para web service
                            If Not oMailTemplate.SendByWebService Then
                                ' The channel is chosen in this order: web service, then Outlook,
                                ' then SendGrid (matched by host name), then plain SMTP.
                                If oMailTemplate.SendByOutlook Then
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailByOutlook(oMailTemplate.Subject,
                                                                               oMailTemplate.Body,
                                                                               lstCorreos,
                                                                               LstRemitesTALREMEX,
                                                                               lstForCorreo)
                                Else

                                    ' Only the exact host "smtp.sendgrid.net", compared after
                                    ' lowercasing, selects SendGrid. SendGrid also receives the
                                    ' sender address and display name from the template.
                                    If (vEstuderConfigInfo.SmtpServer.ToLower = "smtp.sendgrid.net") Then
                                        LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailBySendGrid(vEstuderConfigInfo.SmtpServer,
                                                                                    vEstuderConfigInfo.SmtpPort,
                                                                                    vEstuderConfigInfo.SmtpLogin,
                                                                                    vEstuderConfigInfo.SmtpPass,
                                                                                    oMailTemplate.Subject,
                                                                                    oMailTemplate.Body,
                                                                                    oMailTemplate.Email,
                                                                                    oMailTemplate.DisplayName,
                                                                                    lstCorreos,
                                                                                    LstRemitesTALREMEX,
                                                                                    lstForCorreo)

                                    Else

                                        ' Reloads the global gGeneralConfig, replacing the
                                        ' instance used at 237, before SeEnviaCC is read.
                                        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion

                                        If gGeneralConfig.SeEnviaCC Then
                                            'With CC
                                            LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(vEstuderConfigInfo.SmtpServer,
                                                                                     vEstuderConfigInfo.SmtpPort,
                                                                                     vEstuderConfigInfo.SmtpLogin,
                                                                                     vEstuderConfigInfo.SmtpPass,
                                                                                     oMailTemplate.Email,
                                                                                     oMailTemplate.DisplayName,
                                                                                     lstCorreos,
                                                                                     oMailTemplate.Subject,
                                                                                     String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}",
                                                                                                   oMailTemplate.Body,
                                                                                                   vEstuderConfigInfo.ClientName,
                                                                                                   vEstuderConfigInfo.AdministratorEmail),
                                                                                     False,
                                                                                     True,
                                                                                     lstForCorreo,
                                                                                     vEstuderConfigInfo.SmtpSSL,
                                                                                     LstRemitesTALREMEX)
                                        Else
                                            ' Without CC, the extra addresses are appended to the
                                            ' To list, so every valid address receives the message
                                            ' directly.
                                            For Each Rcp In LstRemitesTALREMEX
                                                lstCorreos.Add(Rcp)
                                            Next

                                            'sin CC
                                            LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(vEstuderConfigInfo.SmtpServer,
                                                                                     vEstuderConfigInfo.SmtpPort,
                                                                                     vEstuderConfigInfo.SmtpLogin,
                                                                                     vEstuderConfigInfo.SmtpPass,
                                                                                     oMailTemplate.Email,
                                                                                     oMailTemplate.DisplayName,
                                                                                     lstCorreos,
                                                                                     oMailTemplate.Subject,
                                                                                     String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}",
                                                                                                   oMailTemplate.Body,
                                                                                                   vEstuderConfigInfo.ClientName,
                                                                                                   vEstuderConfigInfo.AdministratorEmail),
                                                                                     False,
                                                                                     True,
                                                                                     lstForCorreo,
                                                                                     vEstuderConfigInfo.SmtpSSL)
                                        End If


                                    End If
                                End If
                            Else

                                ' The web-service channel sends only the XML content read from
                                ' FullXMLFileName. No PDF or acknowledgment is attached, and only
                                ' lstCorreos is passed as recipients.
                                Dim oToolService = New MinetraToolService.Service1

                                Dim filename As String

                                ' InStrRev gives the 1-based position of the last backslash, and
                                ' used as a 0-based Substring start it keeps only the text after
                                ' it. For example, "C:\tmp\P15.xml" gives "P15.xml". With no
                                ' backslash, InStrRev returns 0 and the whole path is kept.
                                filename = FullXMLFileName.Substring(InStrRev(FullXMLFileName, "\"))

                                ' Everything after the first dot is dropped. For example,
                                ' "P15.xml" gives "P15", and a name with several dots is cut at
                                ' the first one.
                                Dim arrNameFile As String() = filename.Split(".")

                                If arrNameFile.Count > 1 Then
                                    filename = arrNameFile(0)
                                End If

                                oToolService.SendInvoiceEmail(
                                    vEstuderConfigInfo.SmtpServer,
                                    vEstuderConfigInfo.SmtpPort,
                                    vEstuderConfigInfo.SmtpLogin,
                                    vEstuderConfigInfo.SmtpPass,
                                    oMailTemplate.Email,
                                    oMailTemplate.DisplayName,
                                    oMailTemplate.Subject,
                                    oMailTemplate.Body + " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" + vEstuderConfigInfo.ClientName + " " + vEstuderConfigInfo.AdministratorEmail,
                                    lstCorreos.ToArray,
                                    CLS_Xml.GetXMLString(String.Format("{0}", FullXMLFileName), ""),
                                    String.Format("{0}.xml", filename),
                                    Nothing,
                                    filename
                                )

                            End If


                            ' Opens the PDF with the shell's default handler, and only when the
                            ' temporary PDF exists, which is not the case when it was exported to
                            ' the interface folder.
                            If (VerPDF AndAlso File.Exists(FullPDFFileName)) Then

                                Dim startInfo = New ProcessStartInfo(FullPDFFileName) With {.WorkingDirectory = Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory)}
                                Dim processToRun = New Process() With {.StartInfo = startInfo}
                                processToRun.Start()

                            End If

                        End If

                    Catch exp As Exception

                        ' This runs only when the send itself fails. In the DraroTro import it
                        ' records code "023". The rethrown exception is caught again by the outer
                        ' handler, which writes a second record with code "00". Line breaks are
                        ' stripped from the message so each record stays on one line.
                        If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                            Dim oFilesBAL As New CLS_FilesGenericDAO(Me.ConnectionString)
                            oFilesBAL.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "023", String.Format("{0} ({1})", "Error en envio de correo", exp.Message.Replace(vbLf, "").Replace(vbCrLf, "").Replace(vbCr, "")), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                        End If

                        If exp.InnerException Is Nothing Then
                            Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}]", exp.Message))
                        Else
                            Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor: [{0}][{1}]", exp.Message, exp.InnerException.Message))
                        End If
                    End Try


                    ' VB's And evaluates both sides. The PDF path is stored and uploaded only when
                    ' the document has no PDFFile yet.
                    If oGeneralConfig.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = "" Then
                        ComprobanteInfo.PDFFile = String.Format("{0}", IIf(Not String.IsNullOrEmpty(FullInterfaseFileName), FullInterfaseFileName & ".pdf", FullPDFFileName))

                        If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then
                            Dim ofile As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL With {.ConnectionString = Me.ConnectionString}
                            ' The file is uploaded to the document's book as the PDFFile field of
                            ' record Id, tagged with the current user's initials.
                            ofile.UploadFile(ComprobanteInfo.ComprobanteBookId,
                                                                       "E",
                                                                       ComprobanteInfo.Id,
                                                                       "PDFFile",
                                                                       [Global].gUsuario.Iniciales,
                                                                       ComprobanteInfo.PDFFile)
                        End If

                        ' The acknowledgment file is deleted only inside this SavePDFInDB block.
                        ' Otherwise it remains in the temporary directory.
                        If File.Exists(String.Format("{0}.xml", vNameComprobanteXml)) Then
                            File.Delete(vNameComprobanteXml & ".xml")
                        End If
                    End If

                    ' Set on the object only. It is passed on only through UpdateEmail at 586.
                    ComprobanteInfo.IsSent = True

                    Try
                        ' With VerPDF, the temporary files are kept so the opened PDF still
                        ' exists. Deletion errors are ignored, so cleanup never fails the send.
                        If Not VerPDF Then
                            If File.Exists(String.Format("{0}", FullXMLFileName)) Then File.Delete(FullXMLFileName)
                            If File.Exists(String.Format("{0}", FullPDFFileName)) Then File.Delete(FullPDFFileName)
                        End If
                    Catch ex As Exception

                    End Try

                    ' Fills a blank client email from the document's address, updates the client,
                    ' and then passes the document to UpdateEmail, whose return value replaces
                    ' ComprobanteInfo.Id.
                    If (emisorCorreo IsNot Nothing AndAlso String.IsNullOrEmpty(emisorCorreo.Email)) Then
                        emisorCorreo.Email = ComprobanteInfo.Email
                        oComprobanteBAL.UpdateClientEmail(emisorCorreo.Id, emisorCorreo.Email)
                        ComprobanteInfo.Id = New CLS_ComprobanteBAL().UpdateEmail(ComprobanteInfo)
                    End If

                    retVal = 1
                Else
                    ' This is reached when there is no template for the operation type or the
                    ' template has no sender address. For the DraroTro import a "00" record is
                    ' written before throwing.
                    If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                        Dim oFilesBAL As New CLS_FilesGenericDAO(Me.ConnectionString)
                        oFilesBAL.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "Complemento Timbrado, pero error de Correo remitente", "No se ha configurado correo en la configuracion general de Facturak."), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
                    End If

                    Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")
                End If
            Else
                ' Reached when no address is available, for example in interface mode with an
                ' empty stored address.
                Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
            End If

        Catch exp As Exception
            ' Any failure inside the Try ends here. For the DraroTro import it adds a "00" record
            ' carrying the message. Interface callers get a log entry and the return value 0.
            ' Other callers get a new exception that carries only the message text.
            If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                Dim oFilesBAL As New CLS_FilesGenericDAO(Me.ConnectionString)
                oFilesBAL.CreateFileCodWelrolor(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "00", String.Format("{0} ({1})", "Complemento Timbrado, pero error en envio de correo", exp.Message.Replace(vbLf, "").Replace(vbCrLf, "").Replace(vbCr, "")), ComprobanteInfo.FechaTimbrado.ToString("yyyy/MMdd"))
            End If

            ' In interface mode the failure is only logged, and the method falls through to return
            ' retVal, which is still 0.
            If EsPorInterfase Then
                CLS_EventLog.WriteToEventLog(String.Format("Error al enviar correo: {0}", exp.Message), "WelvoNia", EventLogEntryType.Error, "Application")
            Else
                Throw New Exception(exp.Message)
            End If

        End Try


        ' 1 after a completed run, 0 after an InputMail refusal or a logged interface failure.
        Return retVal


    End Function


End Class
End Namespace
