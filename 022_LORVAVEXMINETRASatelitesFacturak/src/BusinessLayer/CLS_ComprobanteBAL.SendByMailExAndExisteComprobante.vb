' Emails an invoice with its XML, PDF and, when present, its cancellation acknowledgment, and also
' writes a pipe-delimited monthly report, saves stored XML strings to disk, maps operation types
' to a type letter, and checks whether a comprobante already exists. SendByMailEx picks a mail
' template, requires an SMTP server setting and a series BookId, writes timestamped temporary
' files, sends them through Outlook, SendGrid, plain SMTP or a web service, then marks the
' comprobante sent and deletes the files. The m_ComprobanteDAO field is shared state: SendByMailEx
' and ExisteComprobanteConcentrador assign a new instance, while GetCFDTypeByOperType, both
' ExisteComprobante overloads and ExisteComprobanteConcentradorInfo use whatever instance is
' already assigned. Every existence check writes the found Id, or 0, back onto the object passed
' in, except the Info variant.
#Region "Option & Imports"
Option Strict Off
Option Explicit On

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.ComponentModel
Imports System.Text
Imports System.Xml
Imports DevExpress.XtraReports.UI
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports ClosedXML.Excel
Imports System.Data.SqlClient

#End Region

Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL


#Region "Atributos"
#End Region


#Region "Metodos Publicos"


        ''' <summary>
        ''' Returns 1 only after a message has been handed to the chosen channel and the sent status
        ''' has been saved. Every failure ends in an exception: no template, no SMTP server, a
        ''' series without a BookId, a missing report data source, or a send error, which is wrapped
        ''' with its original message.
        ''' </summary>
        Public Overridable Function SendByMailEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal RptDefault As DevExpress.XtraReports.UI.XtraReport, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer

            Dim ds As DataSet = Nothing
            Dim strXmlFileName As String
            Dim RetVal As Integer = 0

            Dim strXmlAcuseFile As String = ""

            Try
                RetVal = 0


                ' The shared DAO is replaced here, so existence checks called later on this
                ' instance use this new object.
                m_ComprobanteDAO = New CLS_ComprobanteDAO

                Dim l_MailTemplateDAO As New CLS_MailTemplateBAL
                Dim l_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim rulerDAO As New CLS_EmailRulerBAL

                ' The series row drives both the report data source and the template rules, and
                ' later supplies the trimmed series text used in the file names.
                Dim sdal As New CLS_SerieBAL() With {.ConnectionString = ConnectionString}
                Dim l_serieinfo As CLS_SerieInfo = sdal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)


                ds = GetReportDataSource(ComprobanteInfo, l_serieinfo)
                Dim l_TipoComprobante As CLS_TipoComprobanteInfo = l_TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                Dim mailTemplate As EntityObjects.CLS_MailTemplateInfo

                ' A normal send tries the rule-based template first and falls back to the default
                ' template for the operation type. A cancellation request instead uses the eBook
                ' template keyed "SolicitudCancelacionFacturas".
                If Not EsSolicitudCancelacion Then

                    mailTemplate = rulerDAO.GetMailTemplateRuler(ComprobanteInfo, l_serieinfo, ds)
                    If mailTemplate Is Nothing Then

                        mailTemplate = l_MailTemplateDAO.GetMailTemplateByTipoComprobante(l_TipoComprobante)
                    End If
                Else
                    Dim ebMailTemplateBal As New CLS_EmailTemplate()
                    Dim eBookMailTemplate As CLS_EmailTemplateInfo = ebMailTemplateBal.GetEmailTemplate("SolicitudCancelacionFacturas")

                    ' The eBook template is copied into the local template type so the rest of the
                    ' method treats both cases the same way. Setting both Send flags to False
                    ' sends a cancellation request through SendGrid or SMTP, never through Outlook
                    ' or the web service.
                    mailTemplate = New EntityObjects.CLS_MailTemplateInfo()

                    With mailTemplate
                        .Body = eBookMailTemplate.Body
                        .DisplayName = eBookMailTemplate.DisplayName
                        .Email = eBookMailTemplate.EmailSender
                        .Subject = eBookMailTemplate.Subject
                        .SendPdfFile = True
                        .SendXmlFile = True
                        .SendByWebService = False
                        .SendByOutlook = False
                    End With

                End If

                If mailTemplate IsNot Nothing Then

                    Dim lClientConfigBAL As New CLS_ClientConfiguration
                    Dim clientConfig As CLS_EstuderConfigurationInfo = lClientConfigBAL.GetConfig()

                    ' An empty SmtpServer stops the send even when Outlook or the web service
                    ' would be used, because this check wraps every channel.
                    If Not String.IsNullOrEmpty(clientConfig.SmtpServer) Then

                        sdal = New CLS_SerieBAL

                        ' The series is read a second time here through a new CLS_SerieBAL, and
                        ' this second result is the one that supplies Serie and BookId below.
                        l_serieinfo = sdal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                        Dim xmlPdfFiles As New List(Of String)
                        ' The base name has no extension, so the XML and PDF share it. For
                        ' example, series "A " and folio 125 give "A125_" followed by the 14-digit
                        ' yyyyMMddHHmmss timestamp inside XML\ARCHIVOS_DECODIFICADOS under the
                        ' application folder.
                        strXmlFileName = String.Format("{0}{1}{2}_{3}", My.Application.Info.DirectoryPath & "\XML\ARCHIVOS_DECODIFICADOS\", l_serieinfo.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))
                        If l_serieinfo.BookId > 0 Then

                            ' SaveToFile appends ".xml" itself, so the attachment list adds the
                            ' same suffix to match the file on disk.
                            If mailTemplate.SendXmlFile Then

                                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\XML\ARCHIVOS_DECODIFICADOS") Then
                                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\XML\ARCHIVOS_DECODIFICADOS")
                                End If

                                If ComprobanteInfo IsNot Nothing Then
                                    CLS_ComprobanteBAL.SaveToFile(ComprobanteInfo, strXmlFileName)
                                    xmlPdfFiles.Add(String.Format("{0}.xml", strXmlFileName))
                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If

                            End If

                            ' The acknowledgment goes under the temp directory with an "AC_"
                            ' prefix, so it never collides with the invoice XML. It is attached
                            ' only when the comprobante is cancelled at SAT and has non-blank
                            ' acknowledgment text.
                            If gGeneralConfig.IsAutoSendAcuse Then

                                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\XML\ARCHIVOS_DECODIFICADOS") Then
                                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\XML\ARCHIVOS_DECODIFICADOS")
                                End If

                                strXmlAcuseFile = String.Format("{0}AC_{1}{2}_{3}", mod_path_(gSystemConfig.TempDirectory), l_serieinfo.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))

                                If ComprobanteInfo IsNot Nothing Then
                                    If ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.ToString().Trim() <> "" Then
                                        CLS_ComprobanteBAL.SaveAcuseCancelacionToFile(ComprobanteInfo, strXmlAcuseFile)
                                        xmlPdfFiles.Add(String.Format("{0}.xml", strXmlAcuseFile))
                                    Else
                                        'variable vacia para no enviar el acuse dado que la factura no esta cancelada 
                                    End If

                                Else
                                    Throw New Exception("Ocurrio un problema al generar el paquete de envio.")
                                End If

                            End If


                            ' Only the PDF step needs the data set. A template that sends just the
                            ' XML skips this check and works even when no data set was found.
                            If mailTemplate.SendPdfFile Then

                                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then


                                    Dim strReporte As String = ""

                                    ' The report layout starts from the type's Report when the
                                    ' type has a ReportName, and a non-empty
                                    ' PrintTemplateInfo.Report overrides it. If both are empty,
                                    ' the caller's RptDefault is exported instead.
                                    If l_TipoComprobante IsNot Nothing AndAlso Not String.IsNullOrEmpty(l_TipoComprobante.ReportName) Then
                                        strReporte = l_TipoComprobante.Report
                                    End If
                                    If PrintTemplateInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(PrintTemplateInfo.Report) Then
                                        strReporte = PrintTemplateInfo.Report
                                    End If

                                    'Obtenemos formato de impresion, no e importa si es personalizado
                                    If Not String.IsNullOrEmpty(strReporte) Then

                                        'Cargamos el archivo del formato de impresion
                                        Using m_StreamWriter As New StreamWriter(New MemoryStream)

                                            ' The layout text is written to a memory stream and
                                            ' rewound to position 0 so that XtraReport.FromStream
                                            ' reads it from the start.
                                            m_StreamWriter.Write(strReporte)
                                            m_StreamWriter.Flush()
                                            m_StreamWriter.BaseStream.Position = 0

                                            Dim rptCustomPrint As XtraReport = XtraReport.FromStream(m_StreamWriter.BaseStream, True)
                                            ' A cancelled comprobante gets the "CANCELADO"
                                            ' watermark. The report data is read from
                                            ' XmlReportFile, not from the data set checked above.
                                            rptCustomPrint.Watermark.Text = IIf(ComprobanteInfo.IsCancelled, "CANCELADO", "")
                                            rptCustomPrint.XmlDataPath = XmlReportFile
                                            rptCustomPrint.ExportToPdf(strXmlFileName & ".pdf")


                                        End Using
                                    Else
                                        RptDefault.XmlDataPath = XmlReportFile
                                        RptDefault.ExportToPdf(String.Format("{0}.pdf", strXmlFileName))
                                    End If
                                    xmlPdfFiles.Add(String.Format("{0}.pdf", strXmlFileName))
                                Else
                                    Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                                End If
                            End If


                            Dim addresses As New List(Of String)
                            Dim Emails As String() = ComprobanteInfo.Email.Split(";"c)

                            If Emails IsNot Nothing AndAlso Emails.Length > 0 Then
                                For Each s As String In Emails
                                    If CLS_Email.IsValidEmailAddress(s.Trim) Then
                                        addresses.Add(s.Trim)
                                    End If
                                Next
                            End If

                            Dim Dest As New List(Of String)
                            Dim Cc As New List(Of String)

                            If addresses.Count > 1 Then
                                Dest.Add(addresses(0))
                                For Cont As Integer = 1 To addresses.Count - 1
                                    Cc.Add(addresses(Cont))
                                Next
                                addresses.Clear()
                                addresses.Add(Dest(0))
                            End If

                            ' Template variables are filled from the same data set used for the
                            ' report, after the template has been chosen and copied.
                            mailTemplate.Subject = ReplaceVariables(ds, mailTemplate.Subject)
                            mailTemplate.Body = ReplaceVariables(ds, mailTemplate.Body)

                            Try
                                'aqui se quita el ya enviado lo tiene que manejar frontend
                                If Not mailTemplate.SendByWebService Then
                                    If mailTemplate.SendByOutlook Then
                                        CLS_Email.SendEmailByOutlook(mailTemplate.Subject, mailTemplate.Body, addresses, Cc, xmlPdfFiles)
                                    Else

                                        ' The server name is compared in lower case only, so any
                                        ' spacing around it sends the message down the plain SMTP
                                        ' branch.
                                        If clientConfig.SmtpServer.ToLower = "smtp.sendgrid.net" Then


                                            CLS_Email.SendEmailBySendGrid(clientConfig.SmtpServer.Trim, clientConfig.SmtpPort, clientConfig.SmtpLogin.Trim, clientConfig.SmtpPass.Trim, mailTemplate.Subject, mailTemplate.Body, mailTemplate.Email, mailTemplate.DisplayName, addresses, Cc, xmlPdfFiles)
                                        Else
                                            ' The general configuration is reloaded just before
                                            ' the SMTP send, so a CC setting changed elsewhere is
                                            ' seen here. The reload also replaces the
                                            ' gGeneralConfig that the acknowledgment step read
                                            ' earlier.
                                            gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion() 'AQUI OBTENGO LA CONFIG PARA SABER SI YA HAY OTRO USUARIO AGREGADO EN PANTALLA 

                                            ' Both SMTP calls add the same gray footer with the
                                            ' client name and administrator email. They differ
                                            ' only in whether the Cc list is passed on.
                                            If gGeneralConfig.SeEnviaCC Then
                                                RetVal = CLS_Email.SendEmailMessage(clientConfig.SmtpServer.Trim, clientConfig.SmtpPort, clientConfig.SmtpLogin.Trim, clientConfig.SmtpPass.Trim, mailTemplate.Email, mailTemplate.DisplayName, addresses, mailTemplate.Subject, String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", mailTemplate.Body, clientConfig.ClientName, clientConfig.AdministratorEmail), False, True, xmlPdfFiles, clientConfig.SmtpSSL, Cc)
                                            Else
                                                RetVal = CLS_Email.SendEmailMessage(clientConfig.SmtpServer.Trim, clientConfig.SmtpPort, clientConfig.SmtpLogin.Trim, clientConfig.SmtpPass.Trim, mailTemplate.Email, mailTemplate.DisplayName, addresses, mailTemplate.Subject, String.Format("{0} <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>{1} {2}", mailTemplate.Body, clientConfig.ClientName, clientConfig.AdministratorEmail), False, True, xmlPdfFiles, clientConfig.SmtpSSL)
                                            End If

                                        End If
                                    End If
                                Else

                                    Dim serv As New MinetraToolService.Service1()

                                    ' InStrRev is 1-based and Substring is 0-based, so this keeps
                                    ' the text after the last backslash. For example, "...\A125_x"
                                    ' gives "A125_x", which is used as the attachment name.
                                    Dim NameReport As String = strXmlFileName.Substring(InStrRev(strXmlFileName, "\")) 'Obtener solo el nombre del archivo

                                    ' The web service takes a single recipient array, so the Cc
                                    ' addresses split off earlier are merged back into it.
                                    If Cc IsNot Nothing AndAlso Cc.Count > 0 Then
                                        For Each item As String In Cc
                                            addresses.Add(item)
                                        Next
                                    End If


                                    ' The web service always receives both the XML text and the
                                    ' PDF bytes read from the base file name, whatever the
                                    ' template's Send flags say.
                                    serv.SendInvoiceEmail(clientConfig.SmtpServer, clientConfig.SmtpPort, clientConfig.SmtpLogin, clientConfig.SmtpPass, mailTemplate.Email, mailTemplate.DisplayName, mailTemplate.Subject, String.Concat(mailTemplate.Body, " <BR><BR><FONT FACE=""verdana"" color=#BDBDBD size=1>", clientConfig.ClientName, " ", clientConfig.AdministratorEmail), addresses.ToArray, CLS_Xml.GetXMLString(String.Format("{0}.xml", strXmlFileName), ""), String.Format("{0}.xml", NameReport), CLS_FileAccess.GetFileAsByteArray(String.Format("{0}.pdf", strXmlFileName)), String.Format("{0}.pdf", NameReport))

                                End If
                            Catch ex As Exception
                                Throw New Exception(String.Format("Problemas al intentar envio de correo. Intente de nuevo por favor [{0}]", ex.Message))
                            End Try

                            ' The sent flag and status are saved only after the send call returns.
                            ' A send exception leaves the status unchanged and the temporary files
                            ' on disk.
                            ComprobanteInfo.IsSent = True


                            SetStatusEnvio(ComprobanteInfo)

                            ' Cleanup errors are swallowed so that a locked or missing file cannot
                            ' turn a completed send into a failure.
                            Try
                                If File.Exists(String.Format("{0}.xml", strXmlFileName)) Then
                                    File.Delete(String.Format("{0}.xml", strXmlFileName))
                                End If

                                If File.Exists(String.Format("{0}.pdf", strXmlFileName)) Then
                                    File.Delete(String.Format("{0}.pdf", strXmlFileName))
                                End If

                                If File.Exists(String.Format("{0}.xml", strXmlAcuseFile)) Then
                                    File.Delete(String.Format("{0}.xml", strXmlAcuseFile))
                                End If

                            Catch ex As Exception

                            End Try

                            Return 1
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
            End Try

        End Function


        ''' <summary>
        ''' Writes one line per row to FileName and returns the writer after it has already been
        ''' closed. On an exception the writer is closed and the error is thrown again, which can
        ''' leave a partly written file behind.
        ''' </summary>
        Public Function CreateMonthlySatReport(ByVal Data As DataTable, ByVal FileName As String, ByVal anio As Integer, mes As Integer) As StreamWriter
            Dim writer As StreamWriter = Nothing
            Try

                writer = New StreamWriter(FileName)

                Dim receptor As New StringBuilder
                Dim identificacion As New StringBuilder
                Dim datosVenta As New StringBuilder
                Dim datosImportacion As New StringBuilder

                Dim pedimentos As New StringBuilder

                Dim tbRow As DataRowView
                Dim strLine As String
                Dim rfc As String
                Dim invoiceDate As Date

                ' Sorting the DefaultView orders the output lines by series and then by folio,
                ' without reordering the table's own rows.
                Data.DefaultView.Sort = "FolioSeries,FolioNumber"


                ' The builders are recreated for every row so that no field carries over from the
                ' previous line.
                For Each tbRow In Data.DefaultView
                    receptor = New StringBuilder
                    identificacion = New StringBuilder
                    datosVenta = New StringBuilder
                    pedimentos = New StringBuilder
                    datosImportacion = New StringBuilder

                    rfc = ParseRfcString(tbRow.Item("ReceptorRfc").ToString().Trim())
                    invoiceDate = tbRow.Item("InvoiceDate")

                    ' The identification part looks like "|RFC|Series|Folio|YearNumber|". The
                    ' approval year and approval number are concatenated with no separator between
                    ' them.
                    identificacion.Append("|")
                    identificacion.Append(rfc)
                    identificacion.Append("|")

                    identificacion.Append(tbRow.Item("FolioSeries").ToString())
                    identificacion.Append("|")
                    identificacion.Append(tbRow.Item("FolioNumber").ToString())
                    identificacion.Append("|")
                    identificacion.Append(tbRow.Item("FolioApprovalYear").ToString())
                    identificacion.Append(tbRow.Item("FolioApprovalNumber").ToString())
                    identificacion.Append("|")


                    ' The date is written as dd/MM/yyyy HH:mm:ss with zero padding, and it sits
                    ' between the two pipes of the identification and sales parts.
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Day.ToString().PadLeft(2, "0"))
                    datosImportacion.Append("/")
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Month.ToString().PadLeft(2, "0"))
                    datosImportacion.Append("/")
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Year.ToString().PadLeft(4, "0"))
                    datosImportacion.Append(" ")
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Hour.ToString().PadLeft(2, "0"))
                    datosImportacion.Append(":")
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Minute.ToString().PadLeft(2, "0"))
                    datosImportacion.Append(":")
                    datosImportacion.Append(tbRow.Item("InvoiceDate").Second.ToString().PadLeft(2, "0"))

                    datosVenta.Append("|")
                    ' The amount format always gives two decimals and no thousands separator. For
                    ' example, 1234.5 becomes "1234.50" and 0 becomes "0.00".
                    datosVenta.Append(Format(tbRow.Item("Total"), "#######0.00"))
                    datosVenta.Append("|")
                    datosVenta.Append(Format(tbRow.Item("Iva"), "#######0.00"))
                    datosVenta.Append("|")

                    'De acuerdo a guia de migracion del servicio 3.3, datos de importación son opcionales para facturas generadas en el 2010
                    pedimentos.Append("|")


                    ' The customs block is added only when the invoice date is set and falls in
                    ' 2010 or later. Earlier rows end with a lone "|".
                    If invoiceDate <> Date.MinValue AndAlso invoiceDate.Year >= 2010 Then

                        'Datos se agregan ya que son requeridos para validar factura en SAT
                        'Información aduanera
                        Dim strPedimento As String = Replace(tbRow.Item("Pedimento").ToString(), "|", ",")
                        Dim strFechaPed As String = Replace(tbRow.Item("FhaPedimento").ToString(), "|", ",")
                        Dim strAduana As String = Replace(tbRow.Item("Aduana").ToString(), "|", ",")
                        pedimentos.Append(GetTipoComprobante(tbRow.Item("OperationType").ToString()))

                        pedimentos.Append("|")
                        pedimentos.Append(strPedimento)
                        pedimentos.Append("|")
                        pedimentos.Append(strFechaPed)
                        pedimentos.Append("|")
                        pedimentos.Append(strAduana)
                        pedimentos.Append("|")
                    End If


                    ' The status digit is 0 for a cancelled row and 1 otherwise. A DBNull in
                    ' IsCancelled counts as not cancelled.
                    If Not IsDBNull(tbRow.Item("IsCancelled")) AndAlso tbRow.Item("IsCancelled") Then
                        strLine = identificacion.ToString() + datosImportacion.ToString() + datosVenta.ToString() & "0" & pedimentos.ToString()
                    Else
                        strLine = identificacion.ToString() + datosImportacion.ToString() + datosVenta.ToString() & "1" & pedimentos.ToString()
                    End If
                    writer.WriteLine(strLine)
                Next
                writer.Close()

                Return writer

            Catch exc As Exception
                If writer IsNot Nothing Then
                    writer.Close()
                End If
                Throw exc
            End Try
        End Function


        ''' <summary>
        ''' Any text before the first "&lt;" is removed from CFDXML, and the property itself is
        ''' changed on the passed object. For example, "xx&lt;cfdi..." has index 2 and keeps
        ''' "&lt;cfdi...". When the string starts with "&lt;" it is left as is. Text that cannot be
        ''' parsed makes LoadXml throw. The file is saved as XmlFileName plus ".xml".
        ''' </summary>
        Public Shared Function SaveToFile(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal XmlFileName As String) As Integer
            Try
                Dim l_XmlDocument As New XmlDocument()
                Dim index_dec As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
                If index_dec > 0 Then
                    ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(index_dec, ComprobanteInfo.CFDXML.Length - index_dec)
                End If
                l_XmlDocument.LoadXml(ComprobanteInfo.CFDXML)
                l_XmlDocument.Save(XmlFileName & ".xml")
            Catch exc As Exception
                Throw exc
            End Try
        End Function

        ''' <summary>
        ''' Works the same way as SaveToFile, but on AcuseCancelado: leading text before the first
        ''' "&lt;" is removed on the passed object, the XML is parsed, and it is saved with ".xml"
        ''' appended.
        ''' </summary>
        Public Shared Function SaveAcuseCancelacionToFile(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal XmlAcuseName As String) As Integer
            Try
                Dim l_XmlDocument As New XmlDocument()
                Dim index_dec As Integer = ComprobanteInfo.AcuseCancelado.IndexOf("<")
                If index_dec > 0 Then
                    ComprobanteInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado.Substring(index_dec, ComprobanteInfo.AcuseCancelado.Length - index_dec)
                End If
                l_XmlDocument.LoadXml(ComprobanteInfo.AcuseCancelado)
                l_XmlDocument.Save(XmlAcuseName & ".xml")
            Catch exc As Exception
                Throw exc
            End Try
        End Function


        ''' <summary>
        ''' Looks up the operation type and maps its TipoCfd as "1" to I, "2" to E and "3" to T. Any
        ''' other value also gives I. The monthly report puts this letter at the start of the
        ''' customs block.
        ''' </summary>
        Private Function GetTipoComprobante(ByVal Tipo As String) As String
            Dim MyTipoCiaDAO As New CLS_TipoComprobanteBAL
            Dim MyTipoCiaInfo As New CLS_TipoComprobanteInfo
            MyTipoCiaInfo = MyTipoCiaDAO.GetTipoComprobante(Tipo)
            Select Case MyTipoCiaInfo.TipoCfd
                Case "1"
                    GetTipoComprobante = "I"
                Case "2"
                    GetTipoComprobante = "E"
                Case "3"
                    GetTipoComprobante = "T"
                Case Else
                    GetTipoComprobante = "I"
            End Select
        End Function

        ''' <summary>
        ''' Delegates to the shared DAO, so that field must be assigned first, for example by
        ''' SendByMailEx or ExisteComprobanteConcentrador.
        ''' </summary>
        Public Function GetCFDTypeByOperType(ByVal OperType As Integer) As Integer

            Return m_ComprobanteDAO.GetCFDTypeByOperType(OperType)

        End Function

        Private Function CreatePdfFile(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal FileName As String) As String
            Try
                FileName = FileName & ".pdf"
                Return FileName
            Catch exc As Exception
                Throw exc
            End Try
        End Function


        ''' <summary>
        ''' Versions 3.0 and 3.2 are looked up by UUID. Any other version is looked up by series and
        ''' folio, optionally limited by invoice date. If that match has a different UUID, the UUID
        ''' lookup decides instead, so a reused folio does not count as the same comprobante.
        ''' </summary>
        Public Function ExisteComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As Boolean
            Dim l_ComprobanteInfo As CLS_ComprobanteInfo
            Try
                If ComprobanteInfo.Version = "3.0" OrElse ComprobanteInfo.Version = "3.2" Then
                    l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo)
                Else
                    l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteBySerieFolio(ComprobanteInfo, Fechafacturacion)


                    If Not l_ComprobanteInfo Is Nothing Then
                        If l_ComprobanteInfo.UUID <> ComprobanteInfo.UUID Then
                            l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo)
                        End If

                    End If
                End If
                ' The found Id is copied onto the caller's object, and 0 marks that nothing was
                ' found. Callers can rely on Id after this call whatever the result.
                If Not l_ComprobanteInfo Is Nothing Then


                    ComprobanteInfo.Id = l_ComprobanteInfo.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch exc As Exception
                Throw exc
            End Try
        End Function

        ''' <summary>
        ''' This overload searches inside the named book. The condition sends versions 3.0, 3.2, 3.3
        ''' and 4.0 to the UUID lookup, and every other version to the series and folio lookup. For
        ''' example, "3.3" goes by UUID, while an empty version goes by series and folio.
        ''' </summary>
        Public Function ExisteComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Boolean
            Dim l_ComprobanteInfo As CLS_ComprobanteInfo
            Try
                If Not (ComprobanteInfo.Version <> "3.0" AndAlso ComprobanteInfo.Version <> "3.2" AndAlso ComprobanteInfo.Version <> "3.3") OrElse ComprobanteInfo.Version = "4.0" Then
                    l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo, Book_Name)
                Else
                    l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteBySerieFolio(ComprobanteInfo, Book_Name)
                End If

                If Not l_ComprobanteInfo Is Nothing Then
                    ComprobanteInfo.Id = l_ComprobanteInfo.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch exc As Exception
                Throw exc
            End Try
        End Function

        ''' <summary>
        ''' Creates a new DAO before querying and then searches by series and folio across the local
        ''' and remote connection strings. As in the other checks, it writes the found Id, or 0,
        ''' back onto the object passed in.
        ''' </summary>
        Public Function ExisteComprobanteConcentrador(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal conStringLocal As String, ByVal conStringRemote As String) As Boolean
            Dim l_ComprobanteInfo As CLS_ComprobanteInfo
            Try

                m_ComprobanteDAO = New CLS_ComprobanteDAO

                l_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteBySerieFolioConcentrador(ComprobanteInfo, conStringLocal, conStringRemote)


                If Not l_ComprobanteInfo Is Nothing Then
                    ComprobanteInfo.Id = l_ComprobanteInfo.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Uses the already assigned DAO and returns the matching comprobante itself, or Nothing,
        ''' without changing the Id of the object passed in.
        ''' </summary>
        Public Function ExisteComprobanteConcentradorInfo(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal conStringLocal As String, ByVal conStringRemote As String) As CLS_ComprobanteInfo
            Try

                Dim l_ComprobanteInfo As CLS_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteBySerieFolioConcentrador(ComprobanteInfo, conStringLocal, conStringRemote)

                If Not l_ComprobanteInfo Is Nothing Then
                    Return l_ComprobanteInfo
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


#End Region

    End Class

End Namespace
