' Sends each invoice issuer an email with the validation results for the CFDI XML rows held in
' ImportCFDXMLTable, and can attach a PDF receipt for each invoice. EnviaAcuseAProveedores walks
' the table and gathers every row that shares the current row's issuer RFC. It fills the
' "ResultSupplierEmail" template, using CreateHTMLResultBody to build the per-invoice HTML result
' table, and sends the message through the configured SMTP server. It then records the outcome on
' each row with SetVerificationStatus. A row with no issuer RFC gets a shorter "invalid XML
' structure" message. CreateHTMLResultBody depends on the class's ConnectionString and
' NordavelLicencia members.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.SQLCLIENT
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.EntityObjects
Imports System.Xml
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation

' ReSharper disable once CheckNamespace
Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL
        ' ReSharper disable once InconsistentNaming

        Public Function EnviaAcuseAProveedores() As Integer
            ' Every failure inside this block, including a non-numeric EmisorClave or a missing
            ' column, reaches the outer catch and stops the whole run. Emails already sent stay
            ' sent.
            Try
                ' Goes up by one for each email sent, not for each invoice row. A supplier with
                ' three invoice rows adds 1 here.
                Dim nVoucherSent As Integer = 0

                ' The returned table is discarded, so this call only has an effect through
                ' GetCertificadosTable itself.
                Call (New CLS_CertificadoBAL()).GetCertificadosTable()

                ' If ImportCFDXMLTable is Nothing, nothing is sent and the method returns 0.
                If Not ImportCFDXMLTable Is Nothing Then
                    ' se carga siempre el valor de la compañia
                    Dim oCompaniaInfo As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo =
                        (New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()).GetCompaniaInfo()

                    ' Clears IsResultSent on every row before the send loop. A row is skipped
                    ' later only if the column is set again during this run.
                    For Each oRow As DataRow In ImportCFDXMLTable.Rows
                        oRow("IsResultSent") = DBNull.Value
                    Next

                    ' SMTP server, port, login, password and SSL flag for every email sent below
                    ' come from this configuration object.
                    Dim oConfigInfo As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = (New Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig

                    Dim oImportBAL As New eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL()
                    Dim sEmisorRFC, sEmisorRazon, sEmisorSerie, sEmisorFolio, sTypeVoucher As String
                    Dim oBodyTemplate As eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo

                    ' The current row decides which path is taken. If it has an issuer RFC, every
                    ' row with that RFC is reported together. If not, the row is reported alone as
                    ' structurally invalid.
                    For Each oRow As DataRow In ImportCFDXMLTable.Rows
                        ' Si ya se envio algun mensaje, ya no se envia
                        If IsDBNull(oRow("IsResultSent")) Then
                            sEmisorRFC = oRow("EmisorRFC").ToString().Trim()
                            sEmisorRazon = oRow("EmisorRazonSocial").ToString().Trim()
                            sEmisorSerie = oRow("Serie").ToString().Trim()
                            sEmisorFolio = oRow("Folio").ToString().Trim()
                            ' Takes the single word character from the TipoDeComprobante
                            ' attribute. For example, XML containing TipoDeComprobante="I" gives
                            ' "I". If the attribute is absent, Groups(1).Value is an empty string.
                            sTypeVoucher = Regex.Match(oRow("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").Groups _
                                (1).Value

                            ' The template is loaded again for each row, so the in-place Replace
                            ' calls below always start from a fresh Body and Subject and never
                            ' from a previous supplier's filled text.
                            oBodyTemplate =
                                (New eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate(
                                    "ResultSupplierEmail")
                            ' An empty RFC means no issuer could be read for this row. That case
                            ' goes to the invalid-XML branch at the end.
                            If Not String.IsNullOrEmpty(sEmisorRFC) Then
                                ' Se obtienen los registros de importacion para el proveedor
                                Dim aproviderRows As DataRow() =
                                        ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", sEmisorRFC), "",
                                                                 DataViewRowState.CurrentRows)
                                ' Takes the issuer email from the first row that matches the RFC
                                ' filter. All of that supplier's invoices share one recipient
                                ' list.
                                Dim sEmisorEmail As String = aproviderRows(0)("EmisorEmail").ToString().Trim()
                                ' A template that is missing or has an Id of 0 or less counts as
                                ' not configured, and the supplier's rows are marked as failed
                                ' instead.
                                If (Not oBodyTemplate Is Nothing AndAlso oBodyTemplate.Id > 0) Then
                                    If (Not String.IsNullOrEmpty(sEmisorEmail)) Then
                                        Dim aEmailAddress As String() = Split(sEmisorEmail, ";")
                                        Dim oEmisorEmailsAddressesList As New List(Of String)
                                        If (Not aEmailAddress Is Nothing AndAlso aEmailAddress.Length > 0) Then
                                            For Each item As String In aEmailAddress
                                                oEmisorEmailsAddressesList.Add(item)
                                            Next

                                            Dim oProviderBal As New eBook.BusinessLayer.DefaultBooks.EndUserSupplier()
                                            Dim oProviderEmailsCollection As New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()

                                            ' Contact credentials are looked up only when
                                            ' EmisorClave holds a value. CInt throws on a
                                            ' non-numeric key, and that aborts the whole run
                                            ' through the outer catch.
                                            If (Not String.IsNullOrEmpty(
                                                    If(IsDBNull(oRow("EmisorClave")), "", oRow("EmisorClave")))) Then
                                                oProviderEmailsCollection =
                                                    oProviderBal.GetContactInfoByClaveSupplier(CInt(oRow("EmisorClave").ToString().Trim()))
                                            Else
                                                oProviderEmailsCollection = Nothing
                                            End If

                                            ' {@ResultTable} becomes the HTML rows built for all
                                            ' of this supplier's invoices. Folio, serie and
                                            ' voucher type come from the current row only.
                                            oBodyTemplate.Body =
                                                oBodyTemplate.Body.Replace("{@ResultTable}",
                                                                           CreateHTMLResultBody(aproviderRows)).Replace(
                                                    "{@CompanyName}", oCompaniaInfo.RazonSocial)
                                            ' Values placed in the HTML body are HTML-encoded.
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@EmisorRFC}", WebUtility.HtmlEncode(sEmisorRFC))
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@EmisorRazonSocial}", WebUtility.HtmlEncode(sEmisorRazon))
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@FolioNumber}", WebUtility.HtmlEncode(sEmisorFolio))
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@FolioSerie}", WebUtility.HtmlEncode(sEmisorSerie))
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@TypeVoucher}", WebUtility.HtmlEncode(sTypeVoucher))

                                            ' The subject gets the raw serie and folio values,
                                            ' with no HTML encoding.
                                            oBodyTemplate.Subject = oBodyTemplate.Subject.Replace("{@FolioNumber}", sEmisorFolio)
                                            oBodyTemplate.Subject = oBodyTemplate.Subject.Replace("{@FolioSerie}", sEmisorSerie)

                                            ' If the supplier has contact info, its UserName and
                                            ' Password go into the body. Otherwise both
                                            ' placeholders are replaced with empty strings so the
                                            ' literal tokens never reach the recipient.
                                            If (Not IsNothing(oProviderEmailsCollection)) Then
                                                oBodyTemplate.Body =
                                                    oBodyTemplate.Body.Replace("{@UserName}",
                                                                               oProviderEmailsCollection.UserName)
                                                oBodyTemplate.Body =
                                                    oBodyTemplate.Body.Replace("{@Password}",
                                                                               oProviderEmailsCollection.Password)
                                            Else
                                                oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@UserName}", "")
                                                oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@Password}", "")

                                            End If

                                            ' Holds the paths of the PDFs exported for this
                                            ' supplier. The same list is used to attach them and
                                            ' then to delete them after sending.
                                            Dim aReportPdfAttachments As New List(Of String)

                                            ' Llena los PDFs con el acuse de validacion
                                            For Each providerRow As DataRow In ImportCFDXMLTable.Rows
                                                ' Uses the same trimmed-RFC match as the Select
                                                ' above, so each of the supplier's invoices gets its
                                                ' own receipt.
                                                If sEmisorRFC = providerRow("EmisorRFC").ToString().Trim() Then

                                                    ' The configuration is loaded the first time it is
                                                    ' needed and reused afterwards.
                                                    If (gInterfaseBetaConfig Is Nothing) Then
                                                        gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL()).LoadConfiguration
                                                    End If
                                                    ' When AttachResultFile is off, no PDFs are made and
                                                    ' the email is sent with no attachments.
                                                    If gInterfaseBetaConfig.AttachResultFile Then
                                                        ' Any error while building one receipt is caught and
                                                        ' ignored. That invoice gets no attachment, and the
                                                        ' other invoices and the email still go ahead.
                                                        Try
                                                            Dim oCFDData As DataTable _
                                                                = GetXmlData(providerRow("CFDXMLString").ToString())
                                                            Dim oReportBal As New eBook.BusinessLayer.CLS_ReportBAL()
                                                            Dim oReportInfo As eBook.EntityObjects.CLS_ReportInfo _
                                                                = oReportBal.GetReport("GetResultFileValidation")
                                                            Dim oParams As New Hashtable()
                                                            oParams.Add("@RFCEMISOR", sEmisorRFC)
                                                            oParams.Add("@UUID", providerRow("UUID").ToString())
                                                            oParams.Add("@CERTIFICADO", oCFDData.Rows(0)("Certificado").ToString())
                                                            oParams.Add("@SUBTOTAL", oCFDData.Rows(0)("Subtotal"))
                                                            oParams.Add("@IVA", oCFDData.Rows(0)("IVA"))

                                                            ' PDFs are written to an Rpt folder under the
                                                            ' process's current directory, which is created on
                                                            ' first use.
                                                            Dim sDestinationPath _
                                                                As String = $"{Environment.CurrentDirectory}\Rpt"

                                                            If (Not Directory.Exists(sDestinationPath)) Then
                                                                Directory.CreateDirectory(sDestinationPath)
                                                            End If

                                                            Dim sFilePath _
                                                                As String = oReportBal.GetRPTFilePath(sDestinationPath,
                                                                                                      oReportInfo.Id)
                                                            ' The file is named after the invoice UUID. UUID
                                                            ' "ABC" gives "<current
                                                            ' dir>\Rpt\AcuseValidacion_ABC.PDF", so two rows
                                                            ' with the same UUID write to the same file.
                                                            Dim sFileName _
                                                            As String = $"AcuseValidacion_{providerRow("UUID").ToString()}.PDF"
                                                            Dim sFullPath _
                                                            As String = $"{sDestinationPath}\{sFileName}"
                                                            ' The Using block disposes the Crystal Reports
                                                            ' document after export, whether or not the export
                                                            ' succeeds.
                                                            Using vFile As CrystalDecisions.CrystalReports.Engine.ReportDocument =
                                                                eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(sFilePath,
                                                                                                          oParams,
                                                                                                          PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                                                                vFile.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat,
                                                                                   sFullPath)
                                                            End Using
                                                            ' A path is added only after ExportToDisk returns,
                                                            ' so every entry names a file that was written in
                                                            ' this call.
                                                            aReportPdfAttachments.Add(sFullPath)
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                End If
                                            Next

                                            ' Fills in the trade name from the legal name. The
                                            ' change is made to the shared oCompaniaInfo object,
                                            ' so it also applies to every later email in this run.
                                            If (String.IsNullOrWhiteSpace(oCompaniaInfo.NombreComercial)) Then
                                                oCompaniaInfo.NombreComercial = oCompaniaInfo.RazonSocial
                                            End If
                                            ' The two calls differ only in the attachment
                                            ' argument: the PDF list when at least one receipt was
                                            ' exported, and Nothing otherwise. SmtpLogin fills two
                                            ' argument positions, and the display name is
                                            ' "<NombreComercial> - Recepcion de Facturas.".
                                            With oConfigInfo
                                                If (aReportPdfAttachments.Count > 0) Then
                                                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                                                        .SmtpServer, .SmtpPort, .SmtpLogin,
                                                        .SmtpPass, .SmtpLogin,
                                                        String.Format("{0} - Recepcion de Facturas.",
                                                                      oCompaniaInfo.NombreComercial),
                                                        oEmisorEmailsAddressesList, oBodyTemplate.Subject,
                                                        oBodyTemplate.Body,
                                                        False, True,
                                                        aReportPdfAttachments, .SmtpSSL)
                                                Else
                                                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                                                        .SmtpServer, .SmtpPort, .SmtpLogin,
                                                        .SmtpPass, .SmtpLogin,
                                                        String.Format("{0} - Recepcion de Facturas.",
                                                                      oCompaniaInfo.NombreComercial),
                                                        oEmisorEmailsAddressesList, oBodyTemplate.Subject,
                                                        oBodyTemplate.Body,
                                                        False, True, Nothing, .SmtpSSL)
                                                End If
                                            End With

                                            ' Deletes the temporary PDFs after sending. Because
                                            ' the loop is inside the Try, the first failed delete
                                            ' leaves the remaining files in place.
                                            Try
                                                For Each path As String In aReportPdfAttachments
                                                    File.Delete(path)
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            ' Marca como enviado
                                            For Each oKRow As DataRow In aproviderRows
                                                SetVerificationStatus(oKRow, CFD_Validations.ResultSupplierSendFlag, True,
                                                                      "Envio de resultados: Enviado correctamente a proveedor.")
                                            Next
                                            nVoucherSent += 1
                                        End If

                                    Else
                                        ' The template exists but the supplier has no email, so
                                        ' each of its rows records a failed send with that reason.
                                        For Each oKRow As DataRow In aproviderRows
                                            SetVerificationStatus(oKRow, CFD_Validations.ResultSupplierSendFlag, False,
                                                                  "Envio de resultados: El proveedor no tiene configurado un correo electrónico.")
                                        Next
                                    End If
                                Else
                                    ' No usable template was found, so each of the supplier's rows
                                    ' records a failed send with that reason.
                                    For Each oKRow As DataRow In aproviderRows
                                        SetVerificationStatus(oKRow, CFD_Validations.ResultSupplierSendFlag, False,
                                                              "Envio de resultados: No se encontró la plantilla de correo para envio de respuesta.")
                                    Next
                                End If
                            Else
                                ' XML Structure invalid
                                Dim sEmisorEmail As String = oRow("EmisorEmail").ToString().Trim()
                                ' This branch needs only a non-null template, not an Id above 0.
                                ' It uses the current row's own EmisorEmail and fills the folio
                                ' and serie values read from that row.
                                If (Not String.IsNullOrEmpty(sEmisorEmail) AndAlso Not oBodyTemplate Is Nothing) Then
                                    Dim aEmailAddress As String() = Split(sEmisorEmail, ";")
                                    Dim oEmisorEmailsAddressesList As New List(Of String)
                                    If (Not aEmailAddress Is Nothing AndAlso aEmailAddress.Length > 0) Then
                                        For Each item As String In aEmailAddress
                                            oEmisorEmailsAddressesList.Add(item)
                                        Next

                                        Dim oProviderBal As New eBook.BusinessLayer.DefaultBooks.EndUserSupplier()
                                        Dim oProviderEmailsCollection As New eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()

                                        ' The same credential lookup as for suppliers with an RFC.
                                        ' A key that is whitespace only is treated here as no key.
                                        If (Not IsDBNull(oRow("EmisorClave")) AndAlso Not String.IsNullOrEmpty(oRow("EmisorClave").ToString().Trim())) Then
                                            oProviderEmailsCollection =
                                                    oProviderBal.GetContactInfoByClaveSupplier(CInt(oRow("EmisorClave").ToString().Trim()))
                                        Else
                                            oProviderEmailsCollection = Nothing
                                        End If

                                        ' In place of a result table, the body shows the
                                        ' HTML-encoded file name followed by "Estructura Invalida
                                        ' del XML".
                                        oBodyTemplate.Body =
                                            oBodyTemplate.Body.Replace("{@ResultTable}",
                                                                       $"{WebUtility.HtmlEncode(oRow("FileName").ToString())} Estructura Invalida del XML").
                                                Replace("{@CompanyName}", oCompaniaInfo.RazonSocial)


                                        ' The UserName and Password placeholders follow the same
                                        ' fill-or-blank rule as in the supplier branch.
                                        If (Not IsNothing(oProviderEmailsCollection)) Then
                                            oBodyTemplate.Body =
                                                oBodyTemplate.Body.Replace("{@UserName}",
                                                                           oProviderEmailsCollection.UserName)
                                            oBodyTemplate.Body =
                                                oBodyTemplate.Body.Replace("{@Password}",
                                                                           oProviderEmailsCollection.Password)
                                        Else
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@UserName}", "")
                                            oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@Password}", "")

                                        End If

                                        ' This branch does not replace {@EmisorRFC},
                                        ' {@EmisorRazonSocial} or {@TypeVoucher}, so any of those
                                        ' tokens stay in the body as written.
                                        oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@FolioNumber}", WebUtility.HtmlEncode(sEmisorFolio))
                                        oBodyTemplate.Body = oBodyTemplate.Body.Replace("{@FolioSerie}", WebUtility.HtmlEncode(sEmisorSerie))

                                        oBodyTemplate.Subject = oBodyTemplate.Subject.Replace("{@FolioNumber}",
                                                                                              sEmisorFolio)
                                        oBodyTemplate.Subject = oBodyTemplate.Subject.Replace("{@FolioSerie}",
                                                                                              sEmisorSerie)
                                        ' Always sent with no attachments. The trade-name fallback
                                        ' runs only in the supplier branch, so the sender name
                                        ' uses NombreComercial exactly as loaded unless an earlier
                                        ' row already replaced it.
                                        With oConfigInfo
                                            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer,
                                                                                              .SmtpPort,
                                                                                              .SmtpLogin,
                                                                                              .SmtpPass, .SmtpLogin,
                                                                                              String.Format(
                                                                                                  "{0} - Recepcion de Facturas.",
                                                                                                  oCompaniaInfo.NombreComercial),
                                                                                              oEmisorEmailsAddressesList,
                                                                                              oBodyTemplate.Subject,
                                                                                              oBodyTemplate.Body, False,
                                                                                              True, Nothing, .SmtpSSL)
                                        End With
                                        ' Counts as a sent voucher even though
                                        ' SetVerificationStatus is not called for this row.
                                        nVoucherSent += 1
                                    End If
                                End If

                            End If
                        End If
                    Next
                End If

                Return nVoucherSent

            Catch exc As Exception
                ' Callers receive a new exception that carries only this prefixed message.
                Dim sError As String = $"CLS_ImportCFDBAL.SendResponseToProviders: {exc.Message}"
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function


        Public Function CreateHTMLResultBody(ByVal Rows() As DataRow) As String
            Dim sOutput As String = Nothing

            Try
                Dim oSerieBal As New CLS_SerieBAL
                ' Both lookup objects use the class's ConnectionString, which must be set before
                ' this method is called.
                oSerieBal.ConnectionString = ConnectionString

                Dim sSerieFolio As String
                Dim oSerieInfo As New CLS_SerieInfo
                Dim oOperacionBAL As New CLS_OperacionBAL

                oOperacionBAL.ConnectionString = ConnectionString

                ' The "Recibidas" series is looked up once and reused for the UUID query of every
                ' row.
                oSerieInfo = oSerieBal.GetSeriesBySerie("Recibidas")
                Dim oOperacionPolizaRecibidasInfo As CLS_OperacionInfo = Nothing
                Dim body As String = ""

                ' NordavelLicencia is only ever set to True here, never reset. Once set, it
                ' chooses the tabla_valida_ template and skips the @row8 and @color8 tokens for
                ' every later row.
                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0000" Then
                    NordavelLicencia = True
                End If

                For Each row As DataRow In Rows
                    Dim sUUID As String = row("UUID").ToString().Trim()
                    ' Reset for each row so that a row with an empty UUID never reuses the
                    ' previous row's payment data.
                    oOperacionPolizaRecibidasInfo = Nothing
                    If (Not String.IsNullOrEmpty(sUUID)) Then
                        oOperacionPolizaRecibidasInfo = New CLS_OperacionInfo()
                        oOperacionPolizaRecibidasInfo = oOperacionBAL.GetOperacionPolizaCXCByUUID(oSerieInfo, sUUID)
                    End If
                    Dim sBodyRow As String
                    ' The template is chosen per row: tabla_valida_ when NordavelLicencia is set,
                    ' tabla_valida otherwise. When IsEnabledAdjustSupplierResponse returns True,
                    ' tabla_valida_NH replaces either choice.
                    If NordavelLicencia Then
                        sBodyRow = My.Resources.tabla_valida_
                    Else
                        sBodyRow = My.Resources.tabla_valida
                    End If

                    If IsEnabledAdjustSupplierResponse() Then
                        sBodyRow = My.Resources.tabla_valida_NH
                    End If
                    ' The dash is added only when both parts are non-empty. "A" and "123" give
                    ' "A-123", "" and "123" give "123", and "A" and "" give "A".
                    sSerieFolio = row("Serie").ToString().Trim() + IIf(Not String.IsNullOrEmpty(row("Serie").ToString().Trim()) AndAlso Not String.IsNullOrEmpty(row("Folio").ToString().Trim()), "-", "") + row("Folio").ToString().Trim()

                    ' String.Replace is case-sensitive, so replacing "@rfc" here does not touch
                    ' the later "@RfcReceptor" token.
                    sBodyRow = sBodyRow.Replace("@rfc", WebUtility.HtmlEncode(row("EmisorRFC").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@razon", WebUtility.HtmlEncode(row("EmisorRazonSocial").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@folioserie", WebUtility.HtmlEncode(sSerieFolio))
                    ' A null or zero TotalAmount gives the literal "0". Any other value is parsed
                    ' and formatted as currency with two decimals in the current culture, so
                    ' 1160.5 gives "1,160.50" with that culture's currency symbol.
                    sBodyRow = sBodyRow.Replace("@total",
                                                If((Not IsDBNull(row("TotalAmount")) AndAlso CBool(row("TotalAmount"))),
                                                    Double.Parse(row("TotalAmount").ToString()).ToString("c2"), "0"))
                    sBodyRow = sBodyRow.Replace("@fecha", WebUtility.HtmlEncode(row("InvoiceDate").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@uuid", WebUtility.HtmlEncode(row("UUID").ToString().Trim()))


                    ' Uses the same TipoDeComprobante extraction as the email subject path and
                    ' gives an empty string when the attribute is missing.
                    Dim sTypeVoucher As String = Regex.Match(row("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").
                        Groups(1).Value

                    sBodyRow = sBodyRow.Replace("@RfcReceptor", WebUtility.HtmlEncode(row("ReceptorRFC").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@TypeVoucher", WebUtility.HtmlEncode(sTypeVoucher))
                    ' A null Complemento is shown as "N/A".
                    sBodyRow = sBodyRow.Replace("@ComplementoCP", WebUtility.HtmlEncode(If(IsDBNull(row("Complemento")), "N/A", row("Complemento").ToString())))

                    ' Payment method and form come from the operation found by UUID. If no
                    ' operation was found, both tokens are left blank.
                    If Not IsNothing(oOperacionPolizaRecibidasInfo) Then
                        sBodyRow = sBodyRow.Replace("@mpago", WebUtility.HtmlEncode(oOperacionPolizaRecibidasInfo.MetodoPago.ToString().Trim()))
                        sBodyRow = sBodyRow.Replace("@fpago", WebUtility.HtmlEncode(oOperacionPolizaRecibidasInfo.FormaPago.ToString().Trim()))
                    Else
                        sBodyRow = sBodyRow.Replace("@mpago", "")
                        sBodyRow = sBodyRow.Replace("@fpago", "")
                    End If

                    sBodyRow = sBodyRow.Replace("@uuid", WebUtility.HtmlEncode(row("InvoiceDate").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@mpago", WebUtility.HtmlEncode(row("InvoiceDate").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@fpago", WebUtility.HtmlEncode(row("InvoiceDate").ToString().Trim()))
                    sBodyRow = sBodyRow.Replace("@msg", WebUtility.HtmlEncode(row("ResultMessage").ToString().Trim()))

                    ' Each validation flag becomes "Si" only when it is non-null and true. Null or
                    ' false gives "No".
                    sBodyRow = sBodyRow.Replace("@row1",
                                                IIf((Not IsDBNull(row("CFDStruct")) AndAlso CBool(row("CFDStruct"))),
                                                    "Si", "No"))
                    sBodyRow = sBodyRow.Replace("@row2",
                                                IIf(
                                                    (Not IsDBNull(row("OriginalString")) AndAlso
                                                     CBool(row("OriginalString"))), "Si", "No"))
                    sBodyRow = sBodyRow.Replace("@row3",
                                                IIf(
                                                    (Not IsDBNull(row("Certificate")) AndAlso CBool(row("Certificate"))),
                                                    "Si", "No"))
                    sBodyRow = sBodyRow.Replace("@row4",
                                                IIf((Not IsDBNull(row("Folios")) AndAlso CBool(row("Folios"))), "Si",
                                                    "No"))
                    sBodyRow = sBodyRow.Replace("@row5",
                                                IIf(
                                                    (Not IsDBNull(row("DigitalSeal")) AndAlso CBool(row("DigitalSeal"))),
                                                    "Si", "No"))
                    sBodyRow = sBodyRow.Replace("@row6",
                                                IIf(
                                                    (Not IsDBNull(row("BasicContent")) AndAlso CBool(row("BasicContent"))),
                                                    "Si", "No"))
                    sBodyRow = sBodyRow.Replace("@row7",
                                                IIf((Not IsDBNull(row("IsValid")) AndAlso CBool(row("IsValid"))), "Si",
                                                    "No"))
                    ' When NordavelLicencia is set, @row8 is left in the row text untouched.
                    If Not NordavelLicencia Then
                        sBodyRow = sBodyRow.Replace("@row8",
                                                    IIf(
                                                        (Not IsDBNull(row("Imported")) AndAlso CBool(row("Imported"))),
                                                        "Si", "No"))
                    End If


                    ' Each colour follows its matching flag: "#00B050" when the check passed and
                    ' "red" otherwise, so a row's colour and its Si/No text always agree.
                    sBodyRow = sBodyRow.Replace("@color1",
                                                IIf((Not IsDBNull(row("CFDStruct")) AndAlso CBool(row("CFDStruct"))),
                                                    "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color2",
                                                IIf(
                                                    (Not IsDBNull(row("OriginalString")) AndAlso
                                                     CBool(row("OriginalString"))), "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color3",
                                                IIf(
                                                    (Not IsDBNull(row("Certificate")) AndAlso CBool(row("Certificate"))),
                                                    "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color4",
                                                IIf((Not IsDBNull(row("Folios")) AndAlso CBool(row("Folios"))),
                                                    "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color5",
                                                IIf(
                                                    (Not IsDBNull(row("DigitalSeal")) AndAlso CBool(row("DigitalSeal"))),
                                                    "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color6",
                                                IIf(
                                                    (Not IsDBNull(row("BasicContent")) AndAlso
                                                     CBool(row("BasicContent"))), "#00B050", "red"))
                    sBodyRow = sBodyRow.Replace("@color7",
                                                IIf((Not IsDBNull(row("IsValid")) AndAlso CBool(row("IsValid"))),
                                                    "#00B050", "red"))
                    ' When NordavelLicencia is set, @color8 is left untouched, in the same way as
                    ' @row8.
                    If Not NordavelLicencia Then
                        sBodyRow = sBodyRow.Replace("@color8",
                                                    IIf(
                                                        (Not IsDBNull(row("Imported")) AndAlso CBool(row("Imported"))),
                                                        "#00B050", "red"))
                    End If

                    ' Each row is prefixed with "<br>", so two rows give "<br>row1<br>row2". An
                    ' empty Rows array returns "".
                    body = body & "<br>" & sBodyRow

                Next
                sOutput = body
            Catch ex As Exception
                ' Any failure replaces the original exception with a new one that carries only
                ' this prefixed message, so the method never returns a partial body.
                Dim sError As String = $"CLS_ImportCFDBAL.CreateHTMLResultBody: {ex.Message}"
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

            Return sOutput
        End Function

    End Class
End Namespace
