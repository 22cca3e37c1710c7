' Emails one comprobante to the addresses stored on it, with its XML, an optional cancellation
' acknowledgement and a PDF attached as files in the temp directory. The flow loads the series and
' report dataset, checks the mail template and SMTP settings, and writes the attachments. It then
' fills the template placeholders, splits the addresses into one main recipient and copies, and
' sends through the channel the template picks. Afterwards it may store the PDF in the book, marks
' the record as sent and deletes the temp files, in that order. It reads Me.ConnectionString,
' CONFIG, gSystemConfig and gUsuario, and reloads the global gGeneralConfig.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.MINETRA.Core.DataAccess
Imports LORVAVEX.MINETRA.Core.EntityObjects
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Imports System.Linq
Imports System.Runtime.CompilerServices
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CoreBusiness.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CoreBusiness.Common.EntityObjects
Imports LORVAVEX.PROCNASA
Imports System.Net.Mail
Imports System.ServiceModel
Imports CFDv40
Imports ClosedXML.Excel
Imports ImportCore
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports CFDlibSerializer.v1._0._0._0
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports Sat_Cancelacion_Service
Imports LORVAVEX.PROCNASA.DAL
Imports LORVAVEX.MINETRA.CoreFoundation.CoreBusiness.Common.EntityObjects.Partial

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Returns 1 whenever it reaches the end; every failure, including a refused template, missing
    ''' SMTP server or send error, comes back as an exception. A Nothing GeneralCfg is replaced by
    ''' the configuration read through CONFIG.EstuderConnectionString.
    ''' </summary>
    Public Function SendReciboNomina(ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, PrintTemplateInfo As CLS_PrintTemplateInfo, ConnectionInfo As CLS_DatabaseConnectionInfo) As Integer
        ' Declared outside the Try so the Catch and Finally blocks can close it if PDF rendering
        ' has started.
        Dim ReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim EmailRulerBAL As New CLS_EmailRulerBAL

        Try
            Dim diskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
            Dim ds As DataSet = Nothing
            Dim strFilePath As String = ""
            Dim filePathIdReport As String = ""
            Dim filePathAcuseCanc As String = ""
            Dim result As Integer = 0
            Dim MailTemplateBAL As New CLS_MailTemplateBAL With {
                .ConnectionString = Me.ConnectionString
            }
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL With {
                .ConnectionString = Me.ConnectionString
            }
            Dim SerieBAL As New CLS_SerieBAL With {
                .ConnectionString = Me.ConnectionString
            }

            ' The series is looked up by the comprobante's FolioSeries, and it supplies the
            ' operation type, book id and serie text used below.
            Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            ' This dataset is the source for the {variable} replacements in the subject and body
            ' and for the ClaveCliente lookup further down.
            ds = Me.GetReportDataSource(ComprobanteInfo, SerieInfo)

            'Checamos que exista plantilla de informacion para envio
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
            Dim mailTemplateInfo As CLS_MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
            ' Sending stops before any file is written unless a template exists for the operation
            ' type and its sender Email passes the address check.
            If mailTemplateInfo Is Nothing OrElse String.IsNullOrEmpty(mailTemplateInfo.Email) OrElse Not CLS_Email.IsValidEmailAddress(mailTemplateInfo.Email) Then Throw New Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")

            Dim EstuderCfgBal As New CLS_ClientConfiguration With {
                .ConnectionString = CONFIG.EstuderConnectionString
            }
            ' Only the SMTP server is checked here, but the SMTP and web service branches read
            ' port, login, password, SSL and client fields from this object.
            If GeneralCfg Is Nothing Then GeneralCfg = EstuderCfgBal.GetConfig

            If String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then Throw New Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")

            ' A series without a positive BookId is rejected before any temp files are created.
            If SerieInfo.BookId <= 0 Then Throw New Exception("No encontré el id del book de la serie utilizada.")

            Dim attachmentsList As New List(Of String)
            ' Base name for every attachment, without extension; with Serie " AB " and folio 15 it
            ' is the temp path, then "AB15_", then a 14-digit timestamp. Extensions .xml and .pdf
            ' are appended later, so the send, upload and delete steps must all build the same
            ' names.
            strFilePath = $"{Funciones.mod_path_(gSystemConfig.TempDirectory)}{SerieInfo.Serie.Trim}{ComprobanteInfo.FolioNumber}_{Format(Now, "yyyyMMddHHmmss")}"

            'Revisamos la plantilla si quieren o no adjuntar el XML
            If mailTemplateInfo.SendXmlFile Then
                ' The temp directory is created on demand because SaveToFile writes into it.
                If Not Directory.Exists(gSystemConfig.TempDirectory) Then Directory.CreateDirectory(gSystemConfig.TempDirectory)

                If ComprobanteInfo IsNot Nothing Then
                    ' The recorded attachment is strFilePath plus ".xml", the name the web service
                    ' branch reads and the cleanup deletes.
                    Me.SaveToFile(ComprobanteInfo, strFilePath)
                    attachmentsList.Add($"{strFilePath}.xml")
                Else
                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                End If

            End If

            Dim Gral As New CLS_GeneralConfigBAL
            ' Loaded without a connection string; its IsAutoSendAcuse and SavePDFInDB flags decide
            ' the acknowledgement attachment and where the PDF comes from.
            Dim GralInfo As CLS_GeneralConfigInfo = Gral.LoadGeneralConfiguracion

            If GralInfo.IsAutoSendAcuse Then
                If Not Directory.Exists(gSystemConfig.TempDirectory) Then Directory.CreateDirectory(gSystemConfig.TempDirectory)

                ' An "AC_" prefix keeps the acknowledgement file apart from the comprobante XML,
                ' which shares the same serie, folio and timestamp.
                filePathAcuseCanc = $"{Funciones.mod_path_(gSystemConfig.TempDirectory)}AC_{SerieInfo.Serie.Trim}{ComprobanteInfo.FolioNumber}_{Format(Now, "yyyyMMddHHmmss")}"

                If ComprobanteInfo IsNot Nothing Then
                    ' The acknowledgement is attached only when the comprobante is cancelled and
                    ' AcuseCancelado holds text; otherwise nothing is written and no path is
                    ' added.
                    If ComprobanteInfo.isCancelledSAT Then
                        If ComprobanteInfo.AcuseCancelado.ToString.Trim <> "" Then
                            Me.SaveAcuseCancelacionToFile(ComprobanteInfo, filePathAcuseCanc)
                            attachmentsList.Add($"{filePathAcuseCanc}.xml")
                        End If
                    End If
                Else
                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                End If

            End If

            'Revisamos la plantilla si quieren o no adjuntar el PDF

            If mailTemplateInfo.SendPdfFile Then
                ' The stored PDF is reused only when PDFs are kept in the database and the record
                ' already names one; in every other case the report is rendered fresh. Both
                ' branches produce strFilePath plus ".pdf".
                If (GralInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim <> "") Then
                    ' Leemos el PDF de la DB
                    Dim dbAttachBAL As New CLS_FileFieldAttachmentBAL With {
                        .ConnectionString = Me.ConnectionString
                    }

                    ' The bytes are written to the same .pdf path the rendered report would use,
                    ' so the attach and cleanup steps do not need to know which branch ran.
                    Dim fileData() As Byte = dbAttachBAL.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                    CLS_FileAccess.WriteFile($"{strFilePath}.pdf", fileData)

                Else

                    Dim ReportBAL As New CLS_ReportBAL
                    ' The report is fetched by the fixed name "ReciboNomina"; a missing definition
                    ' stops the send before anything is mailed.
                    Dim ReportInfo As CLS_ReportInfo = ReportBAL.GetReport("ReciboNomina")
                    If ReportInfo Is Nothing Then Throw New Exception("No se ha encontrado el reporte.")

                    Dim params As New Hashtable

                    Dim prnNm As String = String.Empty

                    ' The report receives these three parameters through LoadRPT, with @Direction
                    ' fixed at 0.
                    params.Add("@ComprobanteId", ComprobanteInfo.Id.ToString)
                    params.Add("@ComprobanteBookId", ComprobanteInfo.ComprobanteBookId)
                    params.Add("@Direction", 0)

                    ' The RPT subfolder is created first so GetRPTFilePath has somewhere to put
                    ' the report file under eFactTMP.
                    If Not Directory.Exists($"{Environment.CurrentDirectory}\eFactTMP\RPT\") Then Directory.CreateDirectory($"{Environment.CurrentDirectory}\eFactTMP\RPT\")

                    Dim rptPath As String = ReportBAL.GetRPTFilePath($"{Environment.CurrentDirectory}\eFactTMP\", ReportInfo.Id)

                    Dim QRBal As New CLS_QRCodeBAL With {
                        .ConnectionString = CONFIG.SystemConnectionString
                    }
                    ' The QR code is inserted before the report is loaded so the export can read
                    ' it, and it is removed again once the PDF exists.
                    QRBal.BuildAndInsertQRCode(ComprobanteInfo)

                    ReportDoc = CLS_ReportBAL.LoadRPT(rptPath, params, CONFIG.SystemConnectionString)

                    diskOpts = New DiskFileDestinationOptions With {
                        .DiskFileName = $"{strFilePath}.pdf"
                    }

                    ReportDoc.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    ReportDoc.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                    ReportDoc.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions

                    ' This second assignment overrides the Word format set just above, so Export
                    ' writes a PDF to diskOpts.DiskFileName.
                    ReportDoc.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                    ReportDoc.ExportOptions.DestinationOptions = diskOpts
                    ReportDoc.Export()

                    diskOpts = Nothing
                    ReportDoc.Close()
                    ReportDoc.Dispose()

                    Try
                        ' A failure removing the QR code is ignored so the already exported PDF is
                        ' still mailed.
                        QRBal.DeleteQRCode(ComprobanteInfo)
                    Catch ex As Exception

                    End Try

                End If
            End If

            'Obtenemos los emails del cliente
            Dim arEmails() As String = ComprobanteInfo.Email.Split(";"c)
            ' This is the attachment list actually handed to every send path; it is rebuilt from
            ' the template flags instead of reusing the paths collected above.
            Dim sendToList As New List(Of String)

            If mailTemplateInfo.SendXmlFile Then sendToList.Add($"{strFilePath}.xml")

            If mailTemplateInfo.SendPdfFile Then sendToList.Add($"{strFilePath}.pdf")
            ' filePathIdReport is still empty at this point, so File.Exists is false and no ID
            ' report is added.
            If mailTemplateInfo.SendIdReport > 0 AndAlso File.Exists(filePathIdReport) Then sendToList.Add($"{filePathIdReport}")
            If GralInfo.IsAutoSendAcuse Then
                If ComprobanteInfo.isCancelledSAT Then
                    If ComprobanteInfo.AcuseCancelado.Trim <> "" Then
                        sendToList.Add($"{filePathAcuseCanc}.xml")
                    End If
                End If
            End If


            ' From here attachmentsList and sendToList refer to the same list.
            attachmentsList = sendToList

            'Creamos la lista de emails
            Dim listOfEmails As New List(Of String)
            Dim listOfEmails2 As New List(Of String)

            Dim listCC As New List(Of String)

            ' Addresses are separated by semicolons; each part is trimmed and kept only if it
            ' passes the address check, so blank or malformed entries are dropped quietly.
            Dim Emails() As String = ComprobanteInfo.Email.Split(";"c)

            If Emails IsNot Nothing AndAlso Emails.Length > 0 Then

                For Each ElEmail As String In Emails

                    If CLS_Email.IsValidEmailAddress(ElEmail.Trim) Then
                        listOfEmails2.Add(ElEmail.Trim)
                    End If

                Next

            End If




            If listOfEmails2.Count > 1 Then
                listOfEmails.Add(listOfEmails2(0))

                For iTemp = 1 To listOfEmails2.Count - 1
                    listCC.Add(listOfEmails2(iTemp))
                Next

                listOfEmails2.Clear()
                listOfEmails2.Add(listOfEmails(0))

            End If

            'Primero el Subject y Body
            mailTemplateInfo.Subject = ReplaceVariables(ds, mailTemplateInfo.Subject)
            ' The subject and body are rewritten on the template object itself, so the later
            ' placeholder replacements work on the filled text.
            mailTemplateInfo.Body = ReplaceVariables(ds, mailTemplateInfo.Body)

            ' Credentials are looked up only when the header has a row and its ClaveCliente is
            ' numeric. Every branch replaces {@UserName} and {@Password}, with blanks when no
            ' contact is found, so no raw placeholder reaches the recipient.
            If ds.Tables("Book_Header").Rows.Count > 0 AndAlso IsNumeric(ds.Tables("Book_Header").Rows(0).Item("ClaveCliente")) Then

                Dim oEndUserBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                Dim oEndUserContactInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo

                oEndUserContactInfo = oEndUserBal.GetContactInfoByClaveCliente(CInt(ds.Tables("Book_Header").Rows(0).Item("ClaveCliente")))

                If Not IsNothing(oEndUserContactInfo) Then
                    mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@UserName}", oEndUserContactInfo.UserName)
                    mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@Password}", oEndUserContactInfo.Password)
                Else
                    mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@UserName}", "")
                    mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@Password}", "")
                End If


            Else
                mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@UserName}", "")
                mailTemplateInfo.Body = mailTemplateInfo.Body.Replace("{@Password}", "")
            End If


            'Ahora si hacemos el envio
            Try
                ' The template picks the channel: web service first, then SendEmailByOutlook, then
                ' SendGrid when the server name matches, otherwise plain SMTP.
                If Not mailTemplateInfo.SendByWebService Then

                    'Por Outlook
                    If mailTemplateInfo.SendByOutlook Then
                        result = CLS_Email.SendEmailByOutlook(mailTemplateInfo.Subject, mailTemplateInfo.Body, listOfEmails2, listCC, sendToList)
                    Else
                        If GeneralCfg.SmtpServer.ToLower = "smtp.sendgrid.net" Then

                            CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplateInfo.Subject, mailTemplateInfo.Body, mailTemplateInfo.Email, mailTemplateInfo.DisplayName, listOfEmails2, listCC, sendToList)

                        Else

                            Dim GralCfgBal As New CLS_GeneralConfigBAL
                            ' Reloading refreshes the global gGeneralConfig, and its SeEnviaCC
                            ' flag decides how the copies are addressed.
                            gGeneralConfig = GralCfgBal.LoadGeneralConfiguracion

                            If gGeneralConfig.SeEnviaCC Then

                                result = CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplateInfo.Email, mailTemplateInfo.DisplayName, listOfEmails2, mailTemplateInfo.Subject, mailTemplateInfo.Body & " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName & " " & GeneralCfg.AdministratorEmail, False, True, sendToList, GeneralCfg.SmtpSSL, listCC)

                            Else

                                ' When copies are not wanted as CC, the extra addresses are merged
                                ' back into the main recipient list, so everyone still receives
                                ' the mail as a direct recipient.
                                For Each Correo In listCC
                                    listOfEmails2.Add(Correo)
                                Next

                                result = CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplateInfo.Email, mailTemplateInfo.DisplayName, listOfEmails2, mailTemplateInfo.Subject, mailTemplateInfo.Body & " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName & " " & GeneralCfg.AdministratorEmail, False, True, sendToList, GeneralCfg.SmtpSSL)

                            End If


                        End If

                    End If
                Else
                    Dim _SvcMinetraReportToolService As New MinetraToolService.Service1
                    ' InStrRev gives the 1-based position of the last backslash, which as a
                    ' 0-based Substring index starts just after it. For "C:\tmp\AB15_x" that is 7,
                    ' giving "AB15_x", the bare name used for the attachments the service builds.
                    Dim FilePathPDF As String = strFilePath.Substring(InStrRev(strFilePath, "\"))

                    ' The service receives the XML as a string and the PDF as bytes, each only
                    ' when the template asks for it, and listOfEmails2 is the only recipient list
                    ' passed here.
                    _SvcMinetraReportToolService.SendInvoiceEmail(GeneralCfg.SmtpServer,
                                                                      GeneralCfg.SmtpPort,
                                                                      GeneralCfg.SmtpLogin,
                                                                      GeneralCfg.SmtpPass,
                                                                      mailTemplateInfo.Email,
                                                                      mailTemplateInfo.DisplayName,
                                                                      mailTemplateInfo.Subject,
                                                                      mailTemplateInfo.Body & " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName & " " & GeneralCfg.AdministratorEmail,
                                                                      listOfEmails2.ToArray,
                                                                      If(mailTemplateInfo.SendXmlFile, CLS_Xml.GetXMLString($"{strFilePath}.xml", ""), Nothing),
                                                                      $"{FilePathPDF}.xml",
                                                                      If(mailTemplateInfo.SendPdfFile, CLS_FileAccess.GetFileAsByteArray($"{strFilePath}.pdf"), Nothing),
                                                                      $"{FilePathPDF}.pdf")

                End If

            Catch ex As Exception

                ' Every send failure is rethrown with a retry message, and the inner exception's
                ' message is added when one exists.
                If ex.InnerException Is Nothing Then
                    Throw New Exception($"Problemas al intentar envio de correo. Intente de nuevo por favor: [{ex.Message}]")
                Else
                    Throw New Exception($"Problemas al intentar envio de correo. Intente de nuevo por favor: [{ex.Message}][{ex.InnerException.Message}]")
                End If

            End Try

            'Si el campo PDF esta vacio guardamos el PDF en el Book
            If GralInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = "" Then
                ' The PDF is uploaded only after a successful send and before cleanup, because
                ' cleanup deletes the file this path points to.
                ComprobanteInfo.PDFFile = $"{strFilePath}.pdf"

                If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then
                    'Subimos el PDF
                    Dim dbAttachBAL As New CLS_FileFieldAttachmentBAL With {
                        .ConnectionString = Me.ConnectionString
                    }

                    ' The upload is recorded under the current user's initials, with the same book
                    ' id, "E" and "PDFFile" arguments the read in the earlier branch uses.
                    dbAttachBAL.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", gUsuario.Iniciales, ComprobanteInfo.PDFFile)

                End If
            End If

            'Si todo sale bien quitamos cualquier marca de reenvio
            ComprobanteInfo.IsSent = True
            ' This runs only after the send returned without error, so a failed send leaves the
            ' record unmarked.
            Me.SetStatusEnvio(ComprobanteInfo)

            'Borramos los archivos creados
            Try
                ' Cleanup errors are swallowed so a locked temp file cannot turn a completed send
                ' into a failure.
                If System.IO.File.Exists($"{strFilePath}.xml") Then System.IO.File.Delete($"{strFilePath}.xml")
                If System.IO.File.Exists($"{strFilePath}.pdf") Then System.IO.File.Delete($"{strFilePath}.pdf")
                If mailTemplateInfo.SendIdReport > 0 And System.IO.File.Exists(filePathIdReport) Then System.IO.File.Delete(filePathIdReport)
                If System.IO.File.Exists($"{filePathAcuseCanc}.xml") Then System.IO.File.Delete($"{filePathAcuseCanc}.xml")
            Catch ex As Exception

            End Try


            Return 1

        Catch ex As Exception
            ' The report document is closed here and again in Finally, so it is released whichever
            ' way the method leaves.
            If ReportDoc IsNot Nothing Then
                ReportDoc.Close()
                ReportDoc.Dispose()
            End If

            ' Rethrows the exception so callers see the failure instead of a return value.
            Throw ex
        Finally
            ' Runs on success and on failure alike.
            If ReportDoc IsNot Nothing Then
                ReportDoc.Close()
                ReportDoc.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
