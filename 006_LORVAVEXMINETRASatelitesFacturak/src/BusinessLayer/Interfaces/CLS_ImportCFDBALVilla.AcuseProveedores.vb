' Notifies suppliers by email of how their imported invoice XMLs fared in verification, and builds
' the HTML result tables that go into those emails. EnviaAcuseAProveedores clears IsResultSent on
' every row of ImportCFDXMLTable and then walks the rows. For each row it gathers all rows sharing
' that issuer RFC, fills the ResultSupplierEmail template with company, invoice and contact data,
' and inserts the tables built by CreateHTMLResultBody. When the beta interface configuration asks
' for it, a PDF receipt is exported per row through Crystal Reports, attached, and deleted after
' sending. In the sent, no-address and no-template cases the group's rows are marked through
' SetVerificationStatus with OnSendResultProviders.
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Sunat
Imports DevExpress.Docs
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Transactions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.NHendy
Imports LORVAVEX.MINETRA.Satelites.Facturak.BO.NHendy
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.DATA
Imports LORVAVEX.EVRERA.RESOURCES.QR.QRCodeService
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BO.Interfaces.Ecart
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Ibw
Imports System.IO.File
Imports System.Net.Mail


Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla
#Region " Properties "
#End Region

#Region "Interface Methods"

    ''' <summary>
    ''' Envia correo electronico a los proveedores para notificar el resultado de la importación
    ''' </summary>
    ''' <returns>Numero de correos enviados exitosamente</returns>
    Public Function EnviaAcuseAProveedores() As Integer
        ' A single catch covers the whole run. An exception from any supplier stops the loop and
        ' reaches the caller as a new exception, so the count of emails already sent is not
        ' returned.
        Try
            ' Counts one per email sent, meaning one per issuer group or per row without RFC. It
            ' does not count recipients: a group mailed to three addresses still adds 1.
            Dim vNumSent As Integer = 0

            'primero obtenemos el ultimo folio para foliar el acuse
            Dim vFolio = New CLS_CertificadoBAL().GetCertificadosTable()


            ' When ImportCFDXMLTable is Nothing, nothing is reset or sent and 0 is returned.
            If (Not ImportCFDXMLTable Is Nothing) Then

                'Obtenemos datos de la compañia
                Dim vCompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()

                'Limpiar todas las notificaciones de resutado de proveedor
                For Each dr As DataRow In ImportCFDXMLTable.Rows
                    ' Every row starts unmarked, so the check at the top of the next loop only
                    ' skips rows whose IsResultSent has been filled during this run.
                    dr("IsResultSent") = DBNull.Value
                Next

                'Obtenemos datos para el envio del cuerpo del acuse
                Dim oEstuderConfigurationBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration

                'cargar la configuracion actual a usar para el envio de correos
                Dim vEstuderConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = oEstuderConfigurationBAL.GetConfig()

                ' oEndUserSupplierBAL is created once but not used below. Each contact lookup
                ' builds its own EndUserSupplier.
                Dim oEndUserSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL()

                ' Rows are visited in table order. The first unmarked row of an issuer decides how
                ' that issuer's whole group is handled.
                For Each dr As DataRow In ImportCFDXMLTable.Rows

                    'Solo tomamos en cuenta el resultado del XML 
                    If Not IsDBNull(dr("IsResultSent")) Then
                        ' A row skipped here has already had a status written during this run,
                        ' typically as part of an earlier row's issuer group.
                        Continue For
                    End If

                    'Recuperamos datos del resultado de la verificacion
                    Dim vRFCEmisor As String = dr("EmisorRFC").ToString().Trim()
                    ' Trimmed values are what go into the template and into the Select filter
                    ' below. An RFC stored with surrounding spaces is therefore compared in its
                    ' trimmed form.
                    Dim vRazonSocialEmisor As String = dr("EmisorRazonSocial").ToString().Trim()

                    Dim vSeriefacturaXML As String = dr("Serie").ToString().Trim
                    Dim vfoliofacturaXML As String = dr("Folio").ToString().Trim

                    ' Takes the single word character inside TipoDeComprobante="…". For example,
                    ' TipoDeComprobante="I" gives "I". With no match, Groups(1).Value is an empty
                    ' string, so the tag is replaced by nothing.
                    Dim vTipoComprobante As String = Regex.Match(dr("CFDXMLString").ToString().Trim, "TipoDeComprobante=""(\w)""").Groups(1).Value

                    'obtener el email envio de resultados
                    Dim vEmailTemplateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo

                    Dim vEmailTemplateBAL As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate = New _
                                                     CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
                    ' The template is requested again for every row. Placeholders replaced below
                    ' are applied to the object returned here.
                    vEmailTemplateInfo = vEmailTemplateBAL.GetEmailTemplate("ResultSupplierEmail")


                    'Validamos que el RFC no sea nulo
                    'para obtener los datos de contacto del provedor
                    If (Not String.IsNullOrEmpty(vRFCEmisor)) Then
                        ' Gathers every current row of the table with this issuer RFC, including
                        ' dr itself when the stored RFC has no extra spaces. One email and one
                        ' result table then cover all of that issuer's invoices.
                        Dim rows As DataRow() = ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", vRFCEmisor), "", DataViewRowState.CurrentRows)

                        'obtener emails de proveedores
                        Dim vEmailString As String = rows(0)("EmisorEmail").ToString().Trim()

                        ' A template counts as found only when it is not Nothing and has a
                        ' positive Id. Otherwise the group is marked as failed at the Else below.
                        If (Not vEmailTemplateInfo Is Nothing AndAlso vEmailTemplateInfo.Id > 0) Then

                            ' The address list comes from the first row of the group, so differing
                            ' EmisorEmail values in later rows of the same issuer are ignored.
                            If (Not String.IsNullOrEmpty(vEmailString)) Then
                                'mandar un email por cada correo
                                Dim vEmails() As String = Split(vEmailString, ";")
                                Dim vEmailsList As New List(Of String)

                                ' Split on a non-empty string always returns at least one element.
                                If (Not vEmails Is Nothing AndAlso vEmails.Length > 0) Then
                                    For Each correo In vEmails
                                        vEmailsList.Add(correo)
                                    Next

                                    Dim vEndUserSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier()
                                    Dim oContact As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()

                                    ' A null or empty EmisorClave skips the contact lookup, and
                                    ' the user name and password tags become empty. A non-numeric
                                    ' clave makes CInt throw, which ends the whole run through the
                                    ' outer catch.
                                    If (Not String.IsNullOrEmpty(If(IsDBNull(dr("EmisorClave")), "", dr("EmisorClave")))) Then
                                        oContact = vEndUserSupplierBAL.GetContactInfoByClaveSupplier(CInt(dr("EmisorClave").ToString().Trim()))
                                    Else
                                        oContact = Nothing
                                    End If


                                    'reemplazar los datos en el template
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@ResultTable}", CreateHTMLResultBody(rows)) _
                                                                     .Replace("{@CompanyName}", vCompaniaInfo.RazonSocial)


                                    'Añadir los datos del acuse
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@EmisorRFC}", vRFCEmisor)
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@EmisorRazonSocial}", vRazonSocialEmisor)
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@FolioNumber}", vfoliofacturaXML)
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@FolioSerie}", vSeriefacturaXML)
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@TypeVoucher}", vTipoComprobante)
                                    vEmailTemplateInfo.Subject = vEmailTemplateInfo.Subject.Replace("{@FolioNumber}", vfoliofacturaXML)
                                    vEmailTemplateInfo.Subject = vEmailTemplateInfo.Subject.Replace("{@FolioSerie}", vSeriefacturaXML)

                                    ' oContact is Nothing when there is no clave. It may also be
                                    ' Nothing if the lookup returns no contact, and both cases
                                    ' blank the credential tags.
                                    If Not IsNothing(oContact) Then
                                        vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@UserName}", oContact.UserName)
                                        vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@Password}", oContact.Password)
                                    Else
                                        vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@UserName}", "")
                                        vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@Password}", "")
                                    End If


                                    Dim vFilesPath As New List(Of String)
                                    Dim vIsGenerated As Boolean = False

                                    ' Scans the whole table again, not just rows, to build one PDF
                                    ' per invoice of this issuer. Rows are matched on the trimmed
                                    ' RFC.
                                    For Each dr2 As DataRow In ImportCFDXMLTable.Rows
                                        If vRFCEmisor = dr2("EmisorRFC").ToString().Trim() Then
                                            ' The configuration is loaded lazily on first use and
                                            ' kept in gInterfaseBetaConfig for later rows and
                                            ' later calls.
                                            If (gInterfaseBetaConfig Is Nothing) Then
                                                gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
                                            End If

                                            ' With AttachResultFile off, no PDFs are made and the
                                            ' email is sent without attachments.
                                            If (gInterfaseBetaConfig.AttachResultFile) Then
                                                'adjuntar el acuse de validacion
                                                Try
                                                    ' GetXmlData parses the row's XML. The certificate,
                                                    ' subtotal and IVA parameters are taken from the
                                                    ' first row of its result.
                                                    Dim vXMLData As DataTable = GetXmlData(dr2("CFDXMLString").ToString())

                                                    ''cargar reporte desde BD
                                                    Dim rptBAL As New CLS_ReportBAL()

                                                    Dim vReportInfo = rptBAL.GetReport("GetResultFileValidation")

                                                    Dim vParameters = New System.Collections.Hashtable
                                                    vParameters.Add("@RFCEMISOR", vRFCEmisor)
                                                    vParameters.Add("@UUID", dr2("UUID").ToString())
                                                    vParameters.Add("@CERTIFICADO", vXMLData.Rows(0)("Certificado").ToString())
                                                    vParameters.Add("@SUBTOTAL", vXMLData.Rows(0)("Subtotal"))
                                                    vParameters.Add("@IVA", vXMLData.Rows(0)("IVA"))

                                                    ' PDFs are written under an Rpt folder in the
                                                    ' current working directory, which is created on
                                                    ' demand.
                                                    Dim vRPTPath As String = String.Format("{0}\Rpt", Environment.CurrentDirectory)

                                                    'Si no existe el directorio lo crea
                                                    If Not Directory.Exists(vRPTPath) Then
                                                        Directory.CreateDirectory(vRPTPath)
                                                    End If

                                                    'Cargar archivo del reporte
                                                    Dim myList As String = rptBAL.GetRPTFilePath(vRPTPath, vReportInfo.Id)
                                                    ' The file name depends only on the UUID. Two rows
                                                    ' with the same UUID write the same path, so one
                                                    ' attachment replaces the other on disk.
                                                    Dim pdfFileName As String = String.Format("AcuseValidacion_{0}.PDF", dr2("UUID").ToString())

                                                    'guardar en disco
                                                    Dim vPDFFilePath As String = String.Format("{0}\{1}", vRPTPath, pdfFileName)

                                                    ' The Using block disposes the report document once
                                                    ' the PDF has been written, even if the export
                                                    ' throws.
                                                    Using exportRep As CrystalDecisions.CrystalReports.Engine.ReportDocument = _
                                                              CLS_ReportBAL.LoadRPT(myList, vParameters, CONFIG.SystemConnectionString)

                                                        exportRep.ExportToDisk(ExportFormatType.PortableDocFormat, vPDFFilePath)
                                                    End Using

                                                    'add PDF file to a list
                                                    vFilesPath.Add(vPDFFilePath)

                                                Catch ex As Exception
                                                    'no se requiere mostrarle al usuario
                                                End Try

                                            End If
                                        End If
                                    Next


                                    'Si el nombre comercial esta vacio colocamos la razon social
                                    If (String.IsNullOrWhiteSpace(vCompaniaInfo.NombreComercial)) Then
                                        ' This changes the shared vCompaniaInfo, so the fallback
                                        ' name stays in place for every later email in this run.
                                        vCompaniaInfo.NombreComercial = vCompaniaInfo.RazonSocial
                                    End If

                                    With vEstuderConfig

                                        ' Attachments are passed only when at least one PDF was
                                        ' produced. Otherwise Nothing is passed.
                                        If vFilesPath.Count > 0 Then

                                            'send email with attachments
                                            CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, _
                                                                       String.Format("{0} - Recepcion de Facturas.", vCompaniaInfo.NombreComercial), vEmailsList, vEmailTemplateInfo.Subject, vEmailTemplateInfo.Body, _
                                                                       False, True, vFilesPath, .SmtpSSL)
                                        Else

                                            'send email
                                            CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, _
                                                                       String.Format("{0} - Recepcion de Facturas.", vCompaniaInfo.NombreComercial), vEmailsList, vEmailTemplateInfo.Subject, vEmailTemplateInfo.Body, _
                                                                       False, True, Nothing, .SmtpSSL)
                                        End If

                                    End With


                                    'delete files from disk
                                    Try
                                        ' Deletion runs after sending. If one delete fails, the
                                        ' remaining files in the list are not attempted, and the
                                        ' leftovers stay in the Rpt folder.
                                        For Each filepath In vFilesPath
                                            File.Delete(filepath)
                                        Next
                                    Catch ex As Exception
                                        'no sucede nada si no se eliminan
                                    End Try

                                    'marcar datarow como acuse de proveedor enviado
                                    For Each dr2 As DataRow In rows
                                        ' Marked only after the send call returns. If sending
                                        ' throws, none of the group's rows receive this status.
                                        SetVerificationStatus(dr2, ImportXMLVerificationFields.OnSendResultProviders, True, "Envio de resultados: Enviado correctamente a proveedor.")
                                    Next


                                    ' Added only inside the non-empty Split check, after the send.
                                    vNumSent += 1
                                End If

                            Else

                                'marcar datarow como no enviado al proveedor por que no tiene email configurado
                                For Each dr2 As DataRow In rows
                                    ' With no address configured, the group's rows are marked as
                                    ' failed and nothing is counted.
                                    SetVerificationStatus(dr2, ImportXMLVerificationFields.OnSendResultProviders, False, "Envio de resultados: El proveedor no tiene configurado un correo electrónico.")
                                Next
                            End If

                        Else
                            'marcar datarow como no enviado al proveedor por que no se encontró la plantilla de correo
                            For Each dr2 As DataRow In rows
                                ' Missing template: every row of the group is marked as failed,
                                ' whether or not the supplier has an address.
                                SetVerificationStatus(dr2, ImportXMLVerificationFields.OnSendResultProviders, False, "Envio de resultados: No se encontró la plantilla de correo para envio de respuesta.")
                            Next
                        End If

                    Else

                        'Obtenemos el email del proveedor
                        Dim vEmailString As String = dr("EmisorEmail").ToString().Trim()


                        'validar que tiene encaso de tener mas de un email
                        If (Not String.IsNullOrEmpty(vEmailString) AndAlso Not vEmailTemplateInfo Is Nothing AndAlso vEmailTemplateInfo.Id > 0) Then
                            'mandar un email por cada correo
                            Dim vEmails() As String = Split(vEmailString, ";")
                            ' This branch handles rows without an issuer RFC. Each such row is
                            ' mailed on its own, and its result table is a fixed invalid-structure
                            ' line.
                            Dim vEmailsList As New List(Of String)

                            ' Non-empty input guarantees at least one entry here as well.
                            If (Not vEmails Is Nothing AndAlso vEmails.Length > 0) Then
                                For Each correo In vEmails
                                    vEmailsList.Add(correo)
                                Next

                                ' The contact lookup follows the same rules as in the RFC branch,
                                ' but explicitly trims and checks the clave for DBNull before
                                ' converting it.
                                Dim vEndUserSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier()
                                Dim oContact As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()

                                ' Both DBNull and a blank, whitespace-only clave skip the lookup,
                                ' and the credential tags are then blanked.
                                If Not IsDBNull(dr("EmisorClave")) AndAlso Not String.IsNullOrEmpty(dr("EmisorClave").ToString().Trim()) Then
                                    oContact = vEndUserSupplierBAL.GetContactInfoByClaveSupplier(CInt(dr("EmisorClave").ToString().Trim()))
                                Else
                                    oContact = Nothing
                                End If

                                ' The table tag becomes the file name followed by "Estructura
                                ' Invalida del XML". For example, "f1.xml" gives "f1.xml
                                ' Estructura Invalida del XML".
                                vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@ResultTable}", String.Format("{0} Estructura Invalida del XML", dr("FileName"))).
                                    Replace("{@CompanyName}", vCompaniaInfo.RazonSocial)

                                If Not IsNothing(oContact) Then
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@UserName}", oContact.UserName)
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@Password}", oContact.Password)
                                Else
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@UserName}", "")
                                    vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@Password}", "")
                                End If


                                ' Only folio and serie are filled in this branch. The RFC,
                                ' business-name and voucher-type placeholders are not replaced
                                ' here.
                                vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@FolioNumber}", vfoliofacturaXML)
                                vEmailTemplateInfo.Body = vEmailTemplateInfo.Body.Replace("{@FolioSerie}", vSeriefacturaXML)
                                vEmailTemplateInfo.Subject = vEmailTemplateInfo.Subject.Replace("{@FolioNumber}", vfoliofacturaXML)
                                vEmailTemplateInfo.Subject = vEmailTemplateInfo.Subject.Replace("{@FolioSerie}", vSeriefacturaXML)

                                'send email
                                With vEstuderConfig
                                    'send email
                                    CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, _
                                                               String.Format("{0} - Recepcion de Facturas.", vCompaniaInfo.NombreComercial), vEmailsList, vEmailTemplateInfo.Subject, vEmailTemplateInfo.Body, _
                                                               False, True, Nothing, .SmtpSSL)
                                End With

                                ' These rows are not passed to SetVerificationStatus, so their
                                ' IsResultSent stays DBNull after the run.
                                vNumSent += 1

                            End If
                        End If

                    End If
                Next

            End If

            ' The number of emails handed to CLS_Email.SendEmailMessage without an exception.
            Return vNumSent

        Catch ex As Exception
            ' The prefix names the method as it stands in the text. The new exception keeps only
            ' the original message.
            Dim vMessage As String = String.Format("CLS_ImportCFDBALVilla.SendResponseToProviders: {0}", ex.Message)
            Console.WriteLine(vMessage)
            Throw New Exception(vMessage)
        End Try
    End Function

    ''' <summary>
    ''' Crea el cuerpo HTML con los resultados de la importacion
    ''' </summary>
    ''' <param name="Rows">Información de OD_XML_IMPORTACION a procesar</param>
    ''' <returns>Información de OD_XML_IMPORTACION procesada</returns>
    Public Function CreateHTMLResultBody(ByVal Rows() As DataRow) As String
        ' Stays Nothing only if an exception occurs, and in that case the method throws instead of
        ' returning it.
        Dim vTableBody As String = Nothing

        ' Any failure, such as a missing column on a row, aborts the whole body and is rethrown
        ' with the method name prefixed.
        Try
            Dim vBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            ' The series lookup and the operation lookup both use this instance's
            ' ConnectionString.
            vBAL.ConnectionString = Me.ConnectionString
            Dim vSerieRecibida As String
            Dim oSerie As New CLS_SerieInfo
            Dim vOperacionBAL As New CLS_OperacionBAL With {.ConnectionString = ConnectionString}

            ' The "Recibidas" series is looked up once and reused to find each row's operation by
            ' UUID.
            oSerie = vBAL.GetSeriesBySerie("Recibidas")

            ''Recuperamos la informacion del CXC/CXP
            Dim vOperacionInfo As CLS_OperacionInfo = Nothing

            ' Accumulates the per-row HTML blocks. An empty Rows array returns an empty string.
            Dim newchar As String = ""
            ''Validar licencia de NORDAVEL para adaptar el cuerpo de correo.
            If CONFIG.LicenseSerial = "CLIE-NTEX-XX00-0000" Then
                ' The flag is only ever set to True here, never reset. Once set on this instance,
                ' the Nordavel template is used and the @row8 and @color8 tags are skipped on
                ' every later call.
                NordavelLicencia = True
            End If


            'Bucle para todos los datarows
            For Each dr As DataRow In Rows

                ' A blank UUID skips the lookup, so the payment method and payment form come out
                ' empty for that row.
                Dim vUUID As String = dr("UUID").ToString.Trim
                vOperacionInfo = Nothing
                If Not String.IsNullOrEmpty(vUUID) Then
                    vOperacionInfo = New CLS_OperacionInfo

                    ' The result may be Nothing when no operation matches. That case is handled
                    ' where @mpago and @fpago are filled.
                    vOperacionInfo = vOperacionBAL.GetOperacionPolizaCXCByUUID(oSerie, vUUID)

                End If


                'recuperar el formato del body de la tabla
                Dim newBody As String


                ' Template choice is made per row from the two flags.
                If NordavelLicencia Then
                    newBody = My.Resources.tabla_valida_
                Else
                    newBody = My.Resources.tabla_valida
                End If


                ' When the supplier-response adjustment is enabled, the NH template overrides both
                ' license variants.
                If Me.IsEnabledAdjustSupplierResponse() Then
                    newBody = My.Resources.tabla_valida_NH
                End If


                ' Joins serie and folio with a dash only when both are present. For example, Serie
                ' "A" and Folio "123" give "A-123", while an empty Serie gives "123".
                vSerieRecibida = dr("Serie").ToString.Trim + IIf(String.IsNullOrEmpty(dr("Serie").ToString.Trim) OrElse String.IsNullOrEmpty(dr("Folio").ToString.Trim), "", "-") + dr("Folio").ToString.Trim

                'reemplazar las variables/etiquetas de campos por valores reales
                newBody = newBody.Replace("@rfc", dr("EmisorRFC").ToString.Trim)
                ' String.Replace is case-sensitive, so "@rfc" does not touch "@RfcReceptor" in the
                ' template.
                newBody = newBody.Replace("@razon", dr("EmisorRazonSocial").ToString.Trim)
                newBody = newBody.Replace("@folioserie", vSerieRecibida)

                ' A null or zero TotalAmount gives "0". Any other value is parsed and shown in the
                ' current culture's currency format with two decimals.
                newBody = newBody.Replace("@total", If(Not IsDBNull(dr("TotalAmount")) AndAlso CBool(dr("TotalAmount")), Double.Parse(dr("TotalAmount").ToString()).ToString("c2"), "0"))
                newBody = newBody.Replace("@fecha", dr("InvoiceDate").ToString.Trim)
                newBody = newBody.Replace("@uuid", dr("UUID").ToString.Trim)

                'para obtener la etiqueta TipoDeComprobante
                Dim match As Match = Regex.Match(dr("CFDXMLString").ToString().Trim, "TipoDeComprobante=""(\w)""")
                ' The value is empty when the XML has no TipoDeComprobante attribute of one word
                ' character.
                Dim vTipoComprobante As String = match.Groups(1).Value

                newBody = newBody.Replace("@RfcReceptor", dr("ReceptorRFC").ToString.Trim)
                newBody = newBody.Replace("@TypeVoucher", vTipoComprobante)

                ' A null Complemento shows "N/A". Otherwise the stored message appears, which
                ' SetVerificationStatus step 9 writes.
                newBody = newBody.Replace("@ComplementoCP", If(IsDBNull(dr("Complemento")), "N/A", dr("Complemento")))

                ' The tags are filled only when an operation was found. Otherwise they are
                ' replaced with empty strings.
                If Not IsNothing(vOperacionInfo) Then
                    newBody = newBody.Replace("@mpago", vOperacionInfo.MetodoPago.ToString.Trim)
                    newBody = newBody.Replace("@fpago", vOperacionInfo.FormaPago.ToString.Trim)
                Else
                    newBody = newBody.Replace("@mpago", "")
                    newBody = newBody.Replace("@fpago", "")
                End If


                newBody = newBody.Replace("@uuid", dr("InvoiceDate").ToString.Trim)
                newBody = newBody.Replace("@mpago", dr("InvoiceDate").ToString.Trim)
                newBody = newBody.Replace("@fpago", dr("InvoiceDate").ToString.Trim)

                ' ResultMessage holds the lines appended by SetVerificationStatus, each ending in
                ' a newline.
                newBody = newBody.Replace("@msg", dr("ResultMessage").ToString.Trim)

                'procedemos a procesar las verificaciones
                newBody = newBody.Replace("@row1", IIf(IsDBNull(dr("CFDStruct")) = False AndAlso dr("CFDStruct"), "Si", "No"))
                ' Each check shows "Si" only when its column is non-null and True. A DBNull check,
                ' one not run or reset by step 0, shows "No".
                newBody = newBody.Replace("@row2", IIf(IsDBNull(dr("OriginalString")) = False AndAlso dr("OriginalString"), "Si", "No"))
                newBody = newBody.Replace("@row3", IIf(IsDBNull(dr("Certificate")) = False AndAlso dr("Certificate"), "Si", "No"))
                newBody = newBody.Replace("@row4", IIf(IsDBNull(dr("Folios")) = False AndAlso dr("Folios"), "Si", "No"))
                newBody = newBody.Replace("@row5", IIf(IsDBNull(dr("DigitalSeal")) = False AndAlso dr("DigitalSeal"), "Si", "No"))
                newBody = newBody.Replace("@row6", IIf(IsDBNull(dr("BasicContent")) = False AndAlso dr("BasicContent"), "Si", "No"))
                ' @row7 reflects the overall IsValid flag set by step 777, not a single check.
                newBody = newBody.Replace("@row7", IIf(IsDBNull(dr("IsValid")) = False AndAlso dr("IsValid"), "Si", "No"))


                ' The Nordavel template omits the Imported line, so @row8 is only filled for the
                ' other templates.
                If Not NordavelLicencia Then
                    newBody = newBody.Replace("@row8", IIf(IsDBNull(dr("Imported")) = False AndAlso dr("Imported"), "Si", "No"))
                End If


                'colores para usar solo para nueva table, verde para exito y rojo para error en verificacion{@color1}
                newBody = newBody.Replace("@color1", IIf(IsDBNull(dr("CFDStruct")) = False AndAlso dr("CFDStruct"), "#00B050", "red"))
                ' The colour rule matches the Si/No rule: #00B050 when the check is non-null and
                ' True, and red otherwise, including DBNull.
                newBody = newBody.Replace("@color2", IIf(IsDBNull(dr("OriginalString")) = False AndAlso dr("OriginalString"), "#00B050", "red"))
                newBody = newBody.Replace("@color3", IIf(IsDBNull(dr("Certificate")) = False AndAlso dr("Certificate"), "#00B050", "red"))
                newBody = newBody.Replace("@color4", IIf(IsDBNull(dr("Folios")) = False AndAlso dr("Folios"), "#00B050", "red"))
                newBody = newBody.Replace("@color5", IIf(IsDBNull(dr("DigitalSeal")) = False AndAlso dr("DigitalSeal"), "#00B050", "red"))
                newBody = newBody.Replace("@color6", IIf(IsDBNull(dr("BasicContent")) = False AndAlso dr("BasicContent"), "#00B050", "red"))
                newBody = newBody.Replace("@color7", IIf(IsDBNull(dr("IsValid")) = False AndAlso dr("IsValid"), "#00B050", "red"))
                ' As with @row8, the Imported colour is skipped under the Nordavel license.
                If Not NordavelLicencia Then
                    newBody = newBody.Replace("@color8", IIf(IsDBNull(dr("Imported")) = False AndAlso dr("Imported"), "#00B050", "red"))
                End If


                'añadir al body antes construido
                newchar = newchar + "<br>" + newBody
            Next

            ' Each row's block is prefixed with "<br>". For example, two rows give "<br>" + table1
            ' + "<br>" + table2.
            vTableBody = newchar
            Return vTableBody

        Catch ex As Exception
            ' The rethrown exception carries only the original message, prefixed with the method
            ' name.
            Dim vMessage As String = String.Format("CLS_ImportCFDBALVilla.CreateHTMLResultBody: {0}", ex.Message)
            Console.WriteLine(vMessage)
            Throw New Exception(vMessage)
        End Try
    End Function

#End Region


End Class
End Namespace
