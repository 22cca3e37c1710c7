' Builds and sends the email for one fiscal receipt (comprobante) and lets a caller check it for
' missing stamp data. SendByMail first picks a mail template, either from email rules, from the
' receipt-type setting, or from the eBook cancellation-request template. It then writes the
' attachments to the temp directory: the XML, an optional cancellation acknowledgement, a PDF that
' is either read from the database or rendered with Crystal Reports, and an optional
' account-statement PDF. It sends the message by Outlook, SendGrid, SMTP or a web service, marks
' the receipt as sent and deletes the temp files. Before rendering, SendByMail calls
' FaltanValoresEnComprobante and saves the receipt only when that call reports something was
' filled in. The module-level gGeneralConfig is read to name files and is overwritten on the plain
' SMTP path.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Xml
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports Microsoft.VisualBasic
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CORB__Comprobante
Imports ExportFormatType = CrystalDecisions.[Shared].ExportFormatType

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

#Region "Funcioones de envio de correo"

        ''' <summary>
        ''' Returns 1 whenever it reaches the end; every failure surfaces as an exception.
        ''' GeneralCfg may be Nothing, in which case it is loaded from the Estuder configuration.
        ''' PrintTemplateInfo and ConnectionInfo are optional and only change which report file and
        ''' which QR parameter overload are used. The EsSolicitudCancelacion property, set before
        ''' the call, switches to the cancellation-request template.
        ''' </summary>
        Public Overloads Overridable Function SendByMail(ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, PrintTemplateInfo As CLS_PrintTemplateInfo, ConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo) As Integer

            ' Declared outside the Try so that both the Catch and the Finally can close and
            ' dispose the report document.
            Dim rpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Try
                'Defino variable para el tipo de retorno
                Dim resultado As Integer = 0 '0.- No se envio el mail 1.- Si se envio el mail 2.- Si se envio el mail y se guardaron en la BD del cliente
                ' Base path without an extension; ".xml" and ".pdf" are appended to it for the
                ' receipt attachments and again when the temp files are deleted.
                Dim strNombreArchivo As String = ""
                Dim dsReportSource As DataSet = Nothing

                ' Stays empty unless a statement report is exported, so the File.Exists checks on
                ' it fail and nothing is attached or deleted.
                Dim strNombreArchivoEdoCuenta As String = ""
                ' Stays empty unless the acknowledgement step runs; the name gets a timestamp
                ' there, so sends of the same folio in different seconds do not collide.
                Dim strNombreArchivoCA As String = ""
                Dim sFile As String

                'objeto de acceso a datos para las plantillas de mail
                Dim oMailTemplateBAL As New CLS_MailTemplateBAL
                oMailTemplateBAL.ConnectionString = Me.ConnectionString

                Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                oTipoComprobanteBAL.ConnectionString = Me.ConnectionString

                Dim oSerieBAL As New CLS_SerieBAL
                oSerieBAL.ConnectionString = Me.ConnectionString

                Dim oSerieInfo As CLS_SerieInfo

                'obtengo el datasource de la serie para ser usado en el envio de correo
                oSerieInfo = oSerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ' This dataset drives the email rules, the configured file-name pattern and the
                ' subject/body placeholders, and it must contain a "Book_Header" table for the
                ' client lookup further down.
                dsReportSource = GetReportDataSource(ComprobanteInfo, oSerieInfo)

                'objeto de acceso a datos con las reglas para el envio de mails
                Dim oEmailRulerBAL As New CLS_EmailRulerBAL

                Dim oMailTemplateInfo As EntityObjects.CLS_MailTemplateInfo
                Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo
                ' The receipt type comes from the series' operation type and is used only when no
                ' email rule matches.
                oTipoComprobanteInfo = oTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)

                'si no es peticion de cancelacion, intento obtener el mailtemplate de las reglas
                If Not Me.EsSolicitudCancelacion Then

                    'primero intento obtener la regla del email
                    oMailTemplateInfo = oEmailRulerBAL.GetMailTemplateRuler(ComprobanteInfo,
                                                                            oSerieInfo,
                                                                            dsReportSource)

                    'si no encontre ninguna regla, leo la plantilla configurada para el tipo de operacion
                    If oMailTemplateInfo Is Nothing Then
                        'obtengo la plantilla de correo para el tipo de comprobante actual (Prefactura, Factura, Nota de credito)
                        oMailTemplateInfo = oMailTemplateBAL.GetMailTemplateByTipoComprobante(oTipoComprobanteInfo)
                    End If

                Else
                    'para el caso de la solicitud de cancelacion se envia al clientes
                    'consulto la plantilla de correo desde el eBook
                    Dim oEmailTemplateBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                    Dim oEmailTemplateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo

                    ' The cancellation template is looked up by this fixed key and copied into a
                    ' mail template. It always attaches both XML and PDF and always uses the
                    ' SMTP/SendGrid path, never Outlook or the web service.
                    oEmailTemplateInfo = oEmailTemplateBAL.GetEmailTemplate("SolicitudCancelacionFactura")
                    oMailTemplateInfo = New EntityObjects.CLS_MailTemplateInfo
                    With oMailTemplateInfo
                        .Body = oEmailTemplateInfo.Body
                        .DisplayName = oEmailTemplateInfo.DisplayName
                        .Email = oEmailTemplateInfo.EmailSender
                        .Subject = oEmailTemplateInfo.Subject
                        .SendPdfFile = True
                        .SendXmlFile = True
                        .SendByWebService = False
                        .SendByOutlook = False
                    End With

                End If

                'Valido que tenga una configuración de correos electrónicos valida
                If oMailTemplateInfo Is Nothing Then
                    ' A missing template and a blank or invalid sender address both stop the send
                    ' with the same message.
                    Throw New System.Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                ElseIf String.IsNullOrEmpty(oMailTemplateInfo.Email) OrElse
                    Not LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(oMailTemplateInfo.Email) Then
                    Throw New System.Exception("No tiene configurada una plantilla de correo para este tipo de operación, favor de revisar la configuración de plantillas de email.")
                End If

                'Valido si se mando a crear un server clientconfiguration para estudear
                Dim oClientConfiguration As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                oClientConfiguration.ConnectionString = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                If GeneralCfg Is Nothing Then
                    ' Filled only when the caller passed Nothing; a passed configuration is used
                    ' as given.
                    GeneralCfg = oClientConfiguration.GetConfig
                End If

                ' Checked for every send method, including Outlook and the web service, which do
                ' not use the server name.
                If String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then
                    Throw New System.Exception("No ha configurado el servidor SMTP para correo en la opción F5 del estuder.")
                End If

                ' A series without a positive book id stops the send before any file is written.
                If oSerieInfo.BookId <= 0 Then
                    Throw New System.Exception("No encontré el id del book de la serie utilizada.")
                End If

                'Creo la colección de ficheros adjuntos
                Dim lstAttachment As New List(Of String)()


                ' With a configured output pattern, its placeholders are filled from the report
                ' dataset and characters are stripped to make a file name. Otherwise the name is
                ' the trimmed series plus the folio; for example, series "A " with folio 100 gives
                ' "A100" inside the temp directory.
                If MOD_General.gGeneralConfig IsNot Nothing AndAlso Not MOD_General.gGeneralConfig.FormatOutputName.Trim() = String.Empty Then
                    strNombreArchivo = $"{PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory)}{DeleteCharactersFromFile(ReplaceVariables(dsReportSource, MOD_General.gGeneralConfig.FormatOutputName))}"
                Else
                    strNombreArchivo = $"{PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory)}{oSerieInfo.Serie.Trim()}{ComprobanteInfo.FolioNumber}"
                End If

                'envio el xml con el comprobante firmado como adjunto
                If oMailTemplateInfo.SendXmlFile Then

                    'Guardo el comprobante en formato XML en el directorio temporal para enviarlo como anexo por correo electrónico
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    'Verifico que el Comprobante CFDI no sea nulo
                    If Not ComprobanteInfo Is Nothing Then
                        ' The attachment path that follows assumes the XML lands at the base name
                        ' plus ".xml".
                        SaveToFile(ComprobanteInfo, strNombreArchivo)
                        lstAttachment.Add($"{strNombreArchivo}.xml")
                    Else
                        Throw New System.Exception("Ocurrio un problema al generar el paquete de envio.")
                    End If
                End If

                Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL
                Dim oGeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
                oGeneralConfigInfo = oGeneralConfigBAL.LoadGeneralConfiguracion()

                'si es automatico el envio de acuse, verifico que haya sido cancelado para descargar el acuse
                If oGeneralConfigInfo.IsAutoSendAcuse Then
                    'Guardo el comprobante en formato XML en el directorio temporal
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    'nombre del archivo del acuse
                    strNombreArchivoCA = $"{PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory)}AC_{oSerieInfo.Serie.Trim()}{ComprobanteInfo.FolioNumber}_{Format(Now, "yyyyMMddHHmmss")}"

                    'Verifico que el Comprobante CFDI no sea nulo
                    If Not ComprobanteInfo Is Nothing Then
                        'verifico que sea cancelado
                        If ComprobanteInfo.isCancelledSAT AndAlso
                        Not ComprobanteInfo.AcuseCancelado.ToString.Trim() = "" Then
                            ' The acknowledgement is written only when the receipt is flagged as
                            ' cancelled at SAT and carries non-blank acknowledgement text;
                            ' otherwise no file is created.
                            SaveAcuseCancelacionToFile(ComprobanteInfo, strNombreArchivoCA)
                            lstAttachment.Add($"{strNombreArchivoCA}.xml")
                        End If

                    Else
                        Throw New System.Exception("Ocurrio un problema al generar el paquete de envio.")
                    End If

                End If

                'envio la version en PDF del comprobante si es que hay template configurada para esto
                If oMailTemplateInfo.SendPdfFile Then
                    'check del param para el procedimiento de almacenar o no el cfd en la base de datos del cliente

                    If oGeneralConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim() <> "" Then

                        ' This branch runs when the general config stores PDFs in the database and
                        ' the receipt already has one. The stored bytes are written to the base
                        ' name plus ".pdf" instead of rendering the report. Because the condition
                        ' uses And, both sides are evaluated, so PDFFile is read even when
                        ' SavePDFInDB is false.
                        Dim oFileFieldsAttachment As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                        oFileFieldsAttachment.ConnectionString = ConnectionString

                        Dim fileData() As Byte
                        fileData = oFileFieldsAttachment.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile($"{strNombreArchivo}.pdf", fileData)
                    Else
                        If dsReportSource IsNot Nothing AndAlso dsReportSource.Tables.Count > 0 Then
                            If PrintTemplateInfo IsNot Nothing Then
                                Dim oPrintTemplateBAL = New CLS_PrintTemplateBAL
                                ' The .rpt file comes from the given print template when there is
                                ' one, and otherwise from the receipt; either way it is resolved
                                ' inside the temp directory.
                                sFile = PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory) & oPrintTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                            Else
                                sFile = PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory) & LookForRPTPublished(ComprobanteInfo)
                            End If


                            'cargo el reporte y le asigno las cadenas para el envio de mail
                            rpt.Load(sFile)
                            ' The same dataset that fills the mail placeholders is bound to the
                            ' report, so the PDF and the body show the same values.
                            rpt.SetDataSource(dsReportSource)

                            'Genero el reporte de impresion
                            Dim oComprobanteBAL As New CLS_ComprobanteBAL
                            ' A separate instance loads the QR parameters; when ConnectionInfo is
                            ' supplied it is passed along, otherwise the shorter overload is used.
                            oComprobanteBAL.ConnectionString = Me.ConnectionString

                            If Not ConnectionInfo Is Nothing Then
                                oComprobanteBAL.LoadQRCodeParameters(rpt, ComprobanteInfo, ConnectionInfo)
                            Else
                                oComprobanteBAL.LoadQRCodeParameters(rpt, ComprobanteInfo)
                            End If

                            'verifico si es que faltan datos
                            If Me.FaltanValoresEnComprobante(ComprobanteInfo) Then

                                'si me faltaba informacion, lo actualizo
                                Me.Save(ComprobanteInfo)

                            End If

                            'Se hace así ya que el QR que se necesita de Texto aun no pasa por FastReport, se hace directamente  en CRystalReport
                            Dim oQRCodeBAL As New CLS_QRCodeBAL
                            ' Just before this, FaltanValoresEnComprobante fills the amount in
                            ' words, the SAT certificate and the seal from the XML, and the
                            ' receipt is saved only when it returned True. The QR code is then
                            ' built and inserted into the system database so the report can read
                            ' it during export, and it is removed again after export.
                            oQRCodeBAL.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                            oQRCodeBAL.BuildAndInsertQRCode(ComprobanteInfo)

                            Dim DiskOpts As New CrystalDecisions.Shared.DiskFileDestinationOptions

                            DiskOpts.DiskFileName = $"{strNombreArchivo}.pdf"

                            rpt.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                            ' The format type is assigned twice; PortableDocFormat, set two lines
                            ' below, is the value in effect when Export runs.
                            rpt.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                            rpt.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                            rpt.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                            rpt.ExportOptions.DestinationOptions = DiskOpts
                            rpt.Export()

                            DiskOpts = Nothing

                            ' Runs only when Export succeeded; an export exception skips this
                            ' deletion and goes straight to the outer Catch.
                            oQRCodeBAL.DeleteQRCode(ComprobanteInfo)

                        Else
                            Throw New System.Exception("No fue posible obtener la fuente de origen del reporte.")
                        End If
                    End If

                End If

                'envio de estados de cuenta
                If oMailTemplateInfo.SendIdReport > 0 Then
                    'obtengo el reporte a enviar
                    Dim oReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim oReportInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                    ' SendIdReport greater than zero names the eBook report whose output goes out
                    ' as an extra account-statement attachment.
                    oReportInfo = oReportBAL.GetReport(oMailTemplateInfo.SendIdReport)

                    'cargo el query con los parametros
                    Dim htParams As New Hashtable
                    ' The control number is passed as @NUMHUESPED and @FOLIO is fixed at 0. The
                    ' same hashtable feeds the stored-procedure query here and the Crystal
                    ' parameters in LoadRPT.
                    htParams.Add("@NUMHUESPED", ComprobanteInfo.NumeroControl.ToString.Trim())
                    htParams.Add("@FOLIO", 0)
                    Dim dtReportSource As DataTable = oReportBAL.GetReportTableFromStoredProcedure(oReportInfo, htParams)


                    ' A statement is produced only when the query returns rows and the report is a
                    ' Crystal report with a resolvable .rpt path; in any other case no statement
                    ' file exists and none is attached.
                    If dtReportSource IsNot Nothing AndAlso dtReportSource.Rows.Count > 0 Then

                        If oReportBAL.IsCrystalReport(oMailTemplateInfo.SendIdReport) Then
                            ' The .rpt path is resolved from the process's current directory, not
                            ' from the temp directory.
                            Dim sRptFilePath As String = oReportBAL.GetRPTFilePath(Environment.CurrentDirectory, oMailTemplateInfo.SendIdReport)

                            If sRptFilePath IsNot Nothing AndAlso Not sRptFilePath.Trim() = "" Then

                                'cargo el rpt
                                Dim rptReport As CrystalDecisions.CrystalReports.Engine.ReportDocument
                                strNombreArchivoEdoCuenta = gSystemConfig.TempDirectory & $"EdoCuenta_{ComprobanteInfo.NumeroControl.ToString.Trim()}.pdf"

                                'carto el reporte
                                rptReport = CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(sRptFilePath, htParams)

                                'Defino el archivo temporal donde se va a guardar el reporte generado
                                Dim DiskOpts As New CrystalDecisions.Shared.DiskFileDestinationOptions() With {
                                .DiskFileName = strNombreArchivoEdoCuenta
                            }

                                With rptReport
                                    ' The inner Finally closes and disposes the statement report
                                    ' whether or not its export succeeds, while an export error
                                    ' still propagates to the outer Catch.
                                    Try
                                        'exporto el reporte a PDF 
                                        .ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                        .ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                        .ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                        .ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                        .ExportOptions.DestinationOptions = DiskOpts
                                        .Export()
                                    Finally
                                        .Close()
                                        .Dispose()
                                    End Try
                                    DiskOpts = Nothing
                                End With
                            End If
                        End If
                    End If

                End If

                'cargo la lista de archivos a eviar ripientes
                Dim tReceivers() As String = ComprobanteInfo.Email.Split(";")
                'Definicion de los Adjuntos del Mensaje
                Dim lstAttach As New List(Of String)

                'defino los adjuntos que se van a enviar
                If oMailTemplateInfo.SendXmlFile Then lstAttach.Add($"{strNombreArchivo}.xml")

                ' The final attachment list is rebuilt here from the template flags and replaces
                ' the list gathered earlier.
                If oMailTemplateInfo.SendPdfFile Then lstAttach.Add($"{strNombreArchivo}.pdf")

                ' The statement is attached only if its file was really exported.
                If oMailTemplateInfo.SendIdReport > 0 AndAlso File.Exists(strNombreArchivoEdoCuenta) Then lstAttach.Add($"{strNombreArchivoEdoCuenta}")
                ' This repeats the condition under which the acknowledgement file was written, so
                ' its name is attached only when that file was created.
                If oGeneralConfigInfo.IsAutoSendAcuse AndAlso
                ComprobanteInfo.isCancelledSAT AndAlso
               Not ComprobanteInfo.AcuseCancelado.Trim() = "" Then
                    lstAttach.Add($"{strNombreArchivoCA}.xml")

                End If

                lstAttachment = lstAttach

                Dim oReceivers As List(Of String) = New List(Of String)

                ' Addresses are separated by semicolons in the receipt's Email field.
                Dim tEmails As String() = ComprobanteInfo.Email.Split(";")

                'construyo la lista de destinatarios
                If Not tEmails Is Nothing AndAlso tEmails.Length > 0 Then
                    For Each oEmail As String In tEmails
                        ' Each entry is trimmed before validation, and invalid or empty entries
                        ' are dropped without error.
                        If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(oEmail.Trim) Then oReceivers.Add(oEmail.Trim)
                    Next
                End If

                Dim sTO As List(Of String) = New List(Of String)
                Dim sCC As List(Of String) = New List(Of String)

                If oReceivers.Count > 1 Then
                    sTO.Add(oReceivers(0))

                    For i As Integer = 1 To oReceivers.Count - 1
                        sCC.Add(oReceivers(i))
                    Next

                    oReceivers.Clear()
                    oReceivers.Add(sTO(0))

                End If

                ' Subject and body placeholders are filled from the same report dataset used for
                ' the file name and the PDF.
                oMailTemplateInfo.Subject = ReplaceVariables(dsReportSource, oMailTemplateInfo.Subject)

                oMailTemplateInfo.Body = ReplaceVariables(dsReportSource, oMailTemplateInfo.Body)
                'obtengo el id del cliente actual
                If dsReportSource.Tables("Book_Header").Rows.Count > 0 AndAlso IsNumeric(dsReportSource.Tables("Book_Header").Rows(0)("ClaveCliente")) Then

                    'obtengo la informacio de acceso al cliente
                    Dim oDefaultBooksBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                    ' When the header row has a numeric ClaveCliente, the contact's user name and
                    ' password replace their placeholders in the body.
                    Dim oContactUserInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                    oContactUserInfo = oDefaultBooksBAL.GetContactInfoByClaveCliente(dsReportSource.Tables("Book_Header").Rows(0)("ClaveCliente"))
                    If Not IsNothing(oContactUserInfo) Then

                        oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@UserName}", oContactUserInfo.UserName)
                        oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@Password}", oContactUserInfo.Password)
                    Else
                        ' No contact was found, so both placeholders are blanked rather than left
                        ' as literal tokens in the message.
                        oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@UserName}", "")
                        oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@Password}", "")
                    End If

                Else
                    ' Without a header row or a numeric client key, the placeholders are likewise
                    ' replaced with empty text.
                    oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@UserName}", "")
                    oMailTemplateInfo.Body = oMailTemplateInfo.Body.Replace("{@Password}", "")
                End If


                ' Any failure from any send method is rethrown as one message that includes the
                ' inner exception's message when there is one.
                Try
                    'Envio el Mensaje por correo electrónico
                    If Not oMailTemplateInfo.SendByWebService Then
                        If oMailTemplateInfo.SendByOutlook Then
                            ' Outlook sends with the template subject and body only, so the sender
                            ' address, display name and SMTP settings are not passed.
                            resultado = PROCNASA.BusinessLayer.CLS_Email.SendEmailByOutlook(oMailTemplateInfo.Subject,
                                                                                    oMailTemplateInfo.Body,
                                                                                    oReceivers,
                                                                                    sCC,
                                                                                    lstAttachment)

                        Else
                            ' The server name is compared case-insensitively; only the exact host
                            ' "smtp.sendgrid.net" takes the SendGrid route, and that route leaves
                            ' resultado at 0.
                            If GeneralCfg.SmtpServer.ToLower() = "smtp.sendgrid.net" Then

                                PROCNASA.BusinessLayer.CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer,
                                                                                    GeneralCfg.SmtpPort,
                                                                                    GeneralCfg.SmtpLogin,
                                                                                    GeneralCfg.SmtpPass,
                                                                                    oMailTemplateInfo.Subject,
                                                                                    oMailTemplateInfo.Body,
                                                                                    oMailTemplateInfo.Email,
                                                                                    oMailTemplateInfo.DisplayName,
                                                                                    oReceivers,
                                                                                    sCC,
                                                                                    lstAttachment)

                            Else
                                'Se agrega el envio de copia en el documento
                                Dim oGeneralConfigCCBAL As New CLS_GeneralConfigBAL


                                ' This reloads the general configuration into the module-level
                                ' gGeneralConfig, replacing the value read earlier when the file
                                ' name was built.
                                gGeneralConfig = oGeneralConfigCCBAL.LoadGeneralConfiguracion()


                                ' When CC is enabled, CC addresses go as a separate list;
                                ' otherwise they are merged into the To list below. Both calls
                                ' append a small grey footer with the client name and
                                ' administrator email.
                                If gGeneralConfig.SeEnviaCC = True Then

                                    'guardo el valor de retorno
                                    resultado = PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                                                                GeneralCfg.SmtpPort,
                                                                                                GeneralCfg.SmtpLogin,
                                                                                                GeneralCfg.SmtpPass,
                                                                                                oMailTemplateInfo.Email,
                                                                                                oMailTemplateInfo.DisplayName,
                                                                                                oReceivers,
                                                                                                oMailTemplateInfo.Subject,
                                                                                                $"{oMailTemplateInfo.Body} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{GeneralCfg.ClientName} {GeneralCfg.AdministratorEmail}",
                                                                                                False,
                                                                                                True,
                                                                                                lstAttachment,
                                                                                                GeneralCfg.SmtpSSL,
                                                                                                sCC)
                                Else


                                    ' With CC disabled, every CC address becomes an extra To
                                    ' recipient so that no one is dropped.
                                    For Each sel In sCC


                                        oReceivers.Add(sel)
                                    Next

                                    resultado = PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                                                                GeneralCfg.SmtpPort,
                                                                                                GeneralCfg.SmtpLogin,
                                                                                                GeneralCfg.SmtpPass,
                                                                                                oMailTemplateInfo.Email,
                                                                                                oMailTemplateInfo.DisplayName,
                                                                                                oReceivers,
                                                                                                oMailTemplateInfo.Subject,
                                                                                                $"{oMailTemplateInfo.Body} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{GeneralCfg.ClientName} {GeneralCfg.AdministratorEmail}",
                                                                                                False,
                                                                                                True,
                                                                                                lstAttachment,
                                                                                                GeneralCfg.SmtpSSL)

                                End If

                            End If
                        End If



                        'LEEMOS EL ARCHIVO XML PARA PODER ENVIARLO PORB CORREO
                    Else
                        Dim cliente As New MinetraToolService.Service1

                        ' InStrRev gives the 1-based position of the last backslash, which used as
                        ' a 0-based Substring start skips it. For example, "C:\Temp\A100" gives
                        ' position 8 and the result "A100"; with no backslash the position is 0
                        ' and the whole path is kept.
                        Dim sNombreCortoComprobante As String = strNombreArchivo.Substring(InStrRev(strNombreArchivo, "\"))

                        'construyo la lista de CC para el envio
                        If sCC IsNot Nothing AndAlso sCC.Count > 0 Then

                            For Each sel In sCC


                                oReceivers.Add(sel)
                            Next

                        End If

                        ' The web service receives the XML as text and the PDF as bytes, not as
                        ' file paths. The XML is sent as an empty string when SendXmlFile is off
                        ' and the PDF as Nothing when SendPdfFile is off; the CC addresses were
                        ' merged into the recipients beforehand.
                        cliente.SendInvoiceEmail(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, oMailTemplateInfo.Email,
                                                                                oMailTemplateInfo.DisplayName,
                                                                                oMailTemplateInfo.Subject, oMailTemplateInfo.Body & " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>" & GeneralCfg.ClientName & " " & GeneralCfg.AdministratorEmail,
                                                                                    oReceivers.ToArray(), If(oMailTemplateInfo.SendXmlFile, PROCNASA.BusinessLayer.CLS_Xml.GetXMLString($"{strNombreArchivo}.xml"), String.Empty),
                                                                                $"{sNombreCortoComprobante}.xml",
                                                                                If(oMailTemplateInfo.SendPdfFile, PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray($"{strNombreArchivo}.pdf"), Nothing),
                                                                                $"{sNombreCortoComprobante}.pdf"
                                                                                )
                    End If
                Catch ex As System.Exception
                    ' The wrapped exception keeps only the messages, not the original exception
                    ' object.
                    If ex.InnerException Is Nothing Then
                        Throw New System.Exception($"Problemas al intentar envio de correo. Intente de nuevo por favor: [{ex.Message}]")
                    Else
                        Throw New System.Exception($"Problemas al intentar envio de correo. Intente de nuevo por favor: [{ex.Message}][{ex.InnerException.Message}]")
                    End If
                End Try

                'en caso de que no se tenga el PDF en la base de datos, despues del mail, se guarda el archivo para efectos de el borrado del temporal
                If oGeneralConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim() = "" Then

                    ' After a successful send, a receipt with no stored PDF gets the temp PDF
                    ' uploaded to the database, tagged with the current user's initials. This must
                    ' run before the cleanup below deletes that file; since PDFFile was just set,
                    ' File.Exists decides whether the upload happens.
                    ComprobanteInfo.PDFFile = $"{strNombreArchivo}.pdf"
                    If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then
                        Dim oFileFieldsAttachment As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                        oFileFieldsAttachment.ConnectionString = ConnectionString

                        oFileFieldsAttachment.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", PROCNASA.GLOBAL.gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                    End If
                End If

                'actualizo el status de envio del comprobante
                ComprobanteInfo.IsSent = True
                ' The sent flag is persisted only after the send and the optional upload both
                ' succeeded; any earlier exception leaves the receipt unmarked.
                SetStatusEnvio(ComprobanteInfo)
                ' Deletion errors are swallowed so that a locked temp file cannot turn a completed
                ' send into a failure.
                Try
                    'Borramos los archivos temporales
                    If File.Exists($"{strNombreArchivo}.xml") Then File.Delete(strNombreArchivo & ".xml")

                    If File.Exists($"{strNombreArchivo}.pdf") Then File.Delete(strNombreArchivo & ".pdf")

                    ' This deletes the statement PDF only when a statement was requested and its
                    ' file exists.
                    If oMailTemplateInfo.SendIdReport > 0 And File.Exists(strNombreArchivoEdoCuenta) Then File.Delete(strNombreArchivoEdoCuenta)

                    If File.Exists($"{strNombreArchivoCA}.xml") Then File.Delete(strNombreArchivoCA & ".xml")

                Catch ex As System.Exception
                    'que paso? :)

                End Try

                ' The constant is returned on success regardless of the value the send call stored
                ' in resultado.
                Return 1
            Catch ex As System.Exception
                ' The Finally below also runs after this Catch, so on failure the report is closed
                ' and disposed twice before the exception propagates.
                If rpt IsNot Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
                Throw ex
            Finally
                ' This runs on every exit from the method, including the successful return of 1.
                If rpt IsNot Nothing Then
                    rpt.Close()
                    rpt.Dispose()
                End If
            End Try


        End Function

        ''' <summary>
        ''' Fills in the amount in words, the SAT certificate number and the SAT seal when they are
        ''' blank, reading the last two from the TimbreFiscalDigital node of CFDXML. It returns True
        ''' if any of them was blank, even when one is still empty afterwards. It throws when the
        ''' stamp is needed but absent, except for pre-invoices and CFD versions 2.0 and 2.2. The
        ''' object is changed in place, and CFDXML ends with its text as it was on entry.
        ''' </summary>
        Public Function FaltanValoresEnComprobante(ByRef m_ComprobanteInfo As CLS_ComprobanteInfo) As Boolean

            Dim salida As Boolean = False
            Dim dsReportSource As New DataSet("Comprobante")
            Dim oAddendaBAL As New CLS_AddendaBAL

            ' Keeps the XML as it was on entry so it can be restored at the end.
            Dim XMLFile As String = m_ComprobanteInfo.CFDXML


            ' The addenda is removed before the text searches, so those searches run on the XML
            ' without it.
            If Not String.IsNullOrEmpty(m_ComprobanteInfo.CFDXML.Trim()) AndAlso oAddendaBAL.CFDXMLAlreadyHasAddenda(m_ComprobanteInfo.CFDXML) Then
                oAddendaBAL.RemoveAddendaNode(m_ComprobanteInfo)
            End If

            ' In VB, comparing a string with "" is also True for Nothing, so a null amount in
            ' words is treated as missing and filled from Total.
            If m_ComprobanteInfo.TotalEnLetras = "" Or m_ComprobanteInfo.TotalEnLetras = String.Empty Then
                salida = True
                m_ComprobanteInfo.TotalEnLetras = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(Convert.ToDouble(m_ComprobanteInfo.Total))
            End If

            If m_ComprobanteInfo.CertificadoSAT = "" Or m_ComprobanteInfo.CertificadoSAT = String.Empty Then
                salida = True
                ' Lowercasing maps character by character, so index positions found in the lowered
                ' copy are used directly on the original text.
                If m_ComprobanteInfo.CFDXML.ToLower().Contains("<tfd:timbrefiscaldigital") Then

                    Dim inicio = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("<tfd:timbrefiscaldigital")

                    ' The offset of 18 skips the 16 letters of "nocertificadosat" plus the equals
                    ' sign and the opening quote. For NoCertificadoSAT="ABC" found at position p,
                    ' c_inicio is p + 18, the first letter of ABC, and the closing quote gives the
                    ' end.
                    Dim c_inicio = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("nocertificadosat", inicio) + 18
                    Dim fin = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("""", c_inicio)
                    m_ComprobanteInfo.CertificadoSAT = m_ComprobanteInfo.CFDXML.Substring(c_inicio, fin - c_inicio)
                Else
                    'durante el pac esto estaba asi
                    If m_ComprobanteInfo.CertificateSerialNumber = "ESTO ES UNA PREFACTURA" Then
                        ' Receipts marked with this pre-invoice text legitimately have no stamp,
                        ' so the certificate is left empty.
                        m_ComprobanteInfo.CertificadoSAT = ""
                    Else
                        ' Only versions 2.2 and 2.0 are accepted without a stamp; any other
                        ' version without a TimbreFiscalDigital node fails.
                        If m_ComprobanteInfo.Version <> "2.2" AndAlso m_ComprobanteInfo.Version <> "2.0" Then
                            Throw New System.Exception("El xml no contiene el Timbre Fiscal Digital")
                        End If
                    End If
                End If

            End If

            ' This block runs when the seal is blank or when the certificate is still empty after
            ' the step above; it also sets the return flag.
            If m_ComprobanteInfo.TimbreDigital = "" Or m_ComprobanteInfo.CertificadoSAT = String.Empty Then
                salida = True
                If m_ComprobanteInfo.CFDXML.ToLower().Contains("<tfd:timbrefiscaldigital") Then

                    Dim inicio = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("<tfd:timbrefiscaldigital")

                    ' The offset of 10 skips the 8 letters of "sellosat" plus the equals sign and
                    ' the opening quote. The search starts at the stamp node, so it matches the
                    ' stamp's SelloSAT attribute rather than an earlier one.
                    Dim c_inicio = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("sellosat", inicio) + 10
                    Dim fin = m_ComprobanteInfo.CFDXML.ToLower().IndexOf("""", c_inicio)
                    m_ComprobanteInfo.TimbreDigital = m_ComprobanteInfo.CFDXML.Substring(c_inicio, fin - c_inicio)

                Else

                    'durante el pac esto estaba asi
                    If m_ComprobanteInfo.CertificateSerialNumber = "ESTO ES UNA PREFACTURA" Then
                        ' Pre-invoices keep an empty seal, as they do an empty certificate.
                        m_ComprobanteInfo.TimbreDigital = ""
                    Else
                        If m_ComprobanteInfo.Version <> "2.2" AndAlso m_ComprobanteInfo.Version <> "2.0" Then
                            Throw New System.Exception("El xml no contiene el Timbre Fiscal Digital")
                        End If
                    End If
                End If

            End If

            ' Undoes any change made to CFDXML in between, such as the addenda removal. The fields
            ' filled above keep their new values.
            m_ComprobanteInfo.CFDXML = XMLFile

            ' The caller saves the receipt when this is True, even if a field was left empty for a
            ' pre-invoice or an old version.
            Return salida

        End Function

#End Region

    End Class


End Namespace
