' Pulls the key fields out of imported CFD invoice documents and reports the import results by
' email. ReadBasicContent takes an object for a comprobante and branches on its version attribute
' to the matching entity type. It copies the date, parties, series, folio, total, currency and
' stamp UUID into whichever of those columns the caller's DataRow has, and it rejects 2.0 and 3.0
' documents dated after a fixed cutoff. GetXmlData works on raw XML instead and reduces it to a
' one-row table with the certificate number, subtotal and transferred tax. SendResultsToAdmin
' reads the class's ImportCFDXMLTable, which must be filled beforehand, sorts it by the same
' EmisorRFC column, renders it into a stored email template and mails it to a semicolon-separated
' address list. Each of these three methods logs a failure to the console and rethrows it as a
' plain Exception.
Imports System.Data.SqlClient
Imports System.IO
Imports CFDLib.Util
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports CFDLib.Bussines
Imports CFDLib.Entities
Imports CFDLib.Util.XML
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataLayer
Imports CFDlibSerializer.Entities.Cfd40.FireBird

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Procedimiento que lee los atributos del Comprobante, ocupado para las validaciones
        ''' </summary>
        Private Function ReadBasicContent(ByVal Row As DataRow, ByVal Comprobante As Object) As Boolean
            ' Declared outside the version cases so the 3.x and 4.0 branches can share it; it
            ' stays Nothing for 2.0 and 2.2, which never look up a stamp.
            Dim oTimbreFiscalDigital As TimbreFiscalDigitalEntity

            ' Any exception below ends in the Catch, including the version, null and date checks.
            Try
                If Comprobante IsNot Nothing Then
                    ' Comprobante is typed Object, so version is resolved by late binding at run
                    ' time, and Visual Basic member lookup ignores case, so it reaches the
                    ' property whatever its casing in each entity type. The match is exact text,
                    ' so a value such as "3.30" falls to Case Else.
                    Select Case Comprobante.version
                        Case "2.0"
                            ' Each branch casts to the entity class for its version and writes a
                            ' field only when its table has that column, so a caller can pass a
                            ' table holding any subset of these columns. The 2.0 branch copies
                            ' neither Currency nor UUID.
                            With CType(Comprobante, EntityObjects.cfdv2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .total
                                End If
                            End With
                        ' 2.2 adds Currency to the 2.0 fields but, like 2.0, takes no stamp UUID.
                        Case "2.2"
                            With CType(Comprobante, EntityObjects.cfdv2_2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .total
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then
                                    Row("Currency") = .Moneda
                                End If
                            End With
                        ' From 3.0 on, the UUID comes from the TimbreFiscalDigital that
                        ' FacturaHandler extracts from the row's trimmed CFDXMLString text, not
                        ' from the comprobante object. That column must therefore already hold the
                        ' XML before this call.
                        Case "3.0"
                            With CType(Comprobante, EntityObjects.cfdv3.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .total
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then
                                    Row("Currency") = .Moneda
                                End If
                                Dim oFacturaHndl As New FacturaHandler()
                                oTimbreFiscalDigital = oFacturaHndl.GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim())
                                ' When no stamp is found, the UUID column keeps whatever value it
                                ' had instead of being cleared.
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso oTimbreFiscalDigital IsNot Nothing Then
                                    Row("UUID") = oTimbreFiscalDigital.UUID
                                End If
                            End With
                        Case "3.2"
                            With CType(Comprobante, EntityObjects.cfdv3_2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .total
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then
                                    Row("Currency") = .Moneda
                                End If
                                Dim oFacturaHndl As New FacturaHandler()
                                oTimbreFiscalDigital = oFacturaHndl.GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim())
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso oTimbreFiscalDigital IsNot Nothing Then
                                    Row("UUID") = oTimbreFiscalDigital.UUID
                                End If
                            End With
                        ' Same fields as 3.2, read through the capitalized member names of the 3.3
                        ' entity class.
                        Case "3.3"
                            With CType(Comprobante, EntityObjects.cfdv3_3.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .Fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.Rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.Nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.Rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.Nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .Serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .Folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .Total
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then
                                    Row("Currency") = .Moneda
                                End If
                                Dim oFacturaHndl As New FacturaHandler()
                                oTimbreFiscalDigital = oFacturaHndl.GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim())
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso oTimbreFiscalDigital IsNot Nothing Then
                                    Row("UUID") = oTimbreFiscalDigital.UUID
                                End If
                            End With
                        ' 4.0 is cast to the CFDlibSerializer entity rather than to a type under
                        ' EntityObjects; the row receives the same fields as 3.3.
                        Case "4.0"
                            With CType(Comprobante, CFDlibSerializer.Entities.Cfd40.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then
                                    Row("InvoiceDate") = .Fecha
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then
                                    Row("EmisorRFC") = .Emisor.Rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then
                                    Row("EmisorRazonSocial") = .Emisor.Nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then
                                    Row("ReceptorRFC") = .Receptor.Rfc
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then
                                    Row("ReceptorRazonSocial") = .Receptor.Nombre
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then
                                    Row("Serie") = .Serie
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then
                                    Row("Folio") = .Folio
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then
                                    Row("TotalAmount") = .Total
                                End If
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then
                                    Row("Currency") = .Moneda
                                End If
                                Dim oFacturaHndl As New FacturaHandler()
                                oTimbreFiscalDigital = oFacturaHndl.GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim())
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso oTimbreFiscalDigital IsNot Nothing Then
                                    Row("UUID") = oTimbreFiscalDigital.UUID
                                End If
                            End With
                        ' Any version outside the six listed cases, such as "3.1", is rejected
                        ' here.
                        Case Else
                            Throw New Exception("El atributo version del comprobante contiene un valor no válido.")
                    End Select
                Else
                    ' A Nothing comprobante is reported as unreadable content, not as a bad
                    ' version.
                    Throw New Exception("No es posible leer el contenido del documento.")
                End If

                ' The version is read back from the row's Version column, not from the
                ' comprobante, and the date comes from InvoiceDate as just filled, so the row's
                ' table needs both columns. The test is strict: an invoice dated exactly at
                ' midnight on the cutoff day passes, while one an hour later throws. Versions 2.2,
                ' 3.2, 3.3 and 4.0 are never restricted here.
                If (Row("Version") = "2.0" OrElse Row("Version") = "3.0") AndAlso _
                    Row("InvoiceDate") > New Date(2012, 7, 1) Then
                    Throw New Exception("Despues del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                Else
                    ' True is the only value this method returns, so callers can treat any return
                    ' as success and any failure as an exception.
                    Return True
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteBAL.ReadBasicContent: {0}", ex.Message)
                Console.WriteLine(msg)
                ' Only ex.Message is carried into the new exception, so callers see the original
                ' text without the method prefix, and the original exception type is not kept.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reverses the five predefined XML entity escapes and then strips line feeds. &amp;amp; is
        ''' decoded last so text is unescaped only once: "&amp;amp;lt;" passes the first four
        ''' replacements unchanged and only then becomes "&amp;lt;", not "&lt;".
        ''' </summary>
        Private Function CadenaEscape(ByVal Cadena As String) As String
            CadenaEscape = Cadena
            CadenaEscape = Replace(CadenaEscape, "&apos;", "'")
            CadenaEscape = Replace(CadenaEscape, "&quot;", """")
            CadenaEscape = Replace(CadenaEscape, "&lt;", "<")
            CadenaEscape = Replace(CadenaEscape, "&gt;", ">")
            CadenaEscape = Replace(CadenaEscape, "&amp;", "&")
            ' A line feed followed by one space is removed first, together with that single space;
            ' then any remaining bare line feeds go. "a", line feed, two spaces, "b" becomes "a
            ' b", because only the first space after the break is removed. Carriage returns are
            ' kept.
            CadenaEscape = Replace(CadenaEscape, Chr(10) & " ", "")
            CadenaEscape = Replace(CadenaEscape, Chr(10), "")
        End Function
        Public Function GetXmlData(ByVal XML As String) As DataTable
            Dim _DataSet As New DataSet
            Dim _Reader As New StringReader(XML)
            ' Parsing happens before the Try, so malformed XML surfaces as ReadXml throws it,
            ' without the GetXmlData prefix or the console log.
            _DataSet.ReadXml(_Reader)
            Dim Comprobante As New DataTable
            Try
                Comprobante.Columns.Add("Certificado")
                ' Subtotal and IVA are typed Double, so the values are converted on the way in
                ' rather than stored as text.
                Comprobante.Columns.Add("Subtotal", Type.GetType("System.Double"))
                Comprobante.Columns.Add("IVA", Type.GetType("System.Double"))
                Dim NuevaFila As DataRow = Comprobante.NewRow
                ' Only the first Comprobante row is read. NoCertificado and Subtotal must be
                ' attributes of that element or the column lookup throws.
                NuevaFila.Item("Certificado") = _DataSet.Tables("Comprobante")(0).Item("NoCertificado").ToString
                NuevaFila.Item("Subtotal") = CType(_DataSet.Tables("Comprobante")(0).Item("Subtotal"), Double)

                If _DataSet.Tables.Contains("Impuestos") Then
                    ' ReadXml numbers parent rows from 0, so Comprobante_Id = 0 keeps the
                    ' Impuestos elements nested directly under the first Comprobante. It leaves
                    ' out Impuestos nested under other elements, whose rows do not carry that
                    ' parent id.
                    Dim Filtro As DataRow() = _DataSet.Tables("Impuestos").Select("Comprobante_Id = 0")
                    ' When an Impuestos table exists but none of its rows belongs to the root or has
                    ' TotalImpuestosTrasladados, IVA stays DBNull rather than 0.
                    If Filtro IsNot Nothing AndAlso Filtro.Length > 0 AndAlso _DataSet.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados") AndAlso Not IsDBNull(Filtro(0).Item("TotalImpuestosTrasladados")) Then
                        NuevaFila.Item("IVA") = CType(Filtro(0).Item("TotalImpuestosTrasladados"), Double)
                    End If
                Else
                    ' With no Impuestos element anywhere in the document, the tax is taken as 0.
                    NuevaFila.Item("IVA") = 0
                End If

                ' Rows.Add is the last step of the Try, so any failure before it, such as a missing
                ' attribute or a non-numeric amount, is logged and reaches the caller.
                Comprobante.Rows.Add(NuevaFila)

                Return Comprobante
            Catch ex As Exception
                ' The prefixed message is both logged and passed on, unlike ReadBasicContent,
                ' which passes on the bare message.
                Dim exMessage As String = String.Format("CLS_ImportCFDBAL.GetXmlData: {0}", ex.Message)
                System.Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Function

        ''' <summary>
        ''' Mails the contents of ImportCFDXMLTable to the given addresses using the
        ''' "ResultAdminEmail" template, and appends each row's NUM_DOC to the subject when folios
        ''' is True. It returns 1 whether or not a message was sent: an empty table, an empty
        ''' address string or a missing template each skip sending silently, and failures are
        ''' rethrown.
        ''' </summary>
        Public Function SendResultsToAdmin(ByVal AdminEmail As String, Optional ByVal folios As Boolean = False) As Integer
            Try
                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
                    ' Company info is fetched before the address check, so it is loaded even when
                    ' no email goes out. Its Rfc and RazonSocial feed the sender text and the
                    ' body.
                    Dim _CompaniaInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                    ' An empty filter with sort EmisorRFC returns every current row, leaving out
                    ' deleted ones, ordered by issuer RFC. Both the result table and the subject
                    ' list therefore group documents by issuer.
                    Dim Filas As DataRow() = ImportCFDXMLTable.Select("", "EmisorRFC", DataViewRowState.CurrentRows)

                    ' The SMTP server, port, credentials and SSL flag for the send come from this
                    ' client configuration, not from the template.
                    Dim objStuderBAL As New CLS_ClientConfiguration()
                    Dim objStuder As CLS_EstuderConfigurationInfo = objStuderBAL.GetConfig()

                    If Not String.IsNullOrEmpty(AdminEmail) Then
                        ' Split keeps empty entries and does not trim, so a list ending in a
                        ' semicolon adds a final empty address to the recipients.
                        Dim AdminEmailSplit As String() = Split(AdminEmail, ";", , CompareMethod.Text)
                        Dim _EmailTemplateBAL As CLS_EmailTemplate = New CLS_EmailTemplate()
                        Dim EmailTemplate As CLS_EmailTemplateInfo = _EmailTemplateBAL.GetEmailTemplate("ResultAdminEmail")
                        ' A template that is missing or has an Id of 0 or less skips the send.
                        If EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0 Then
                            Dim _EmailList As New List(Of String)
                            If AdminEmailSplit IsNot Nothing AndAlso AdminEmailSplit.Length > 0 Then
                                For Each email As String In AdminEmailSplit
                                    _EmailList.Add(email)
                                Next
                                ' Each NUM_DOC is appended with a leading space in the sorted row
                                ' order, so a subject "Resultados" with rows A1 and B2 becomes
                                ' "Resultados A1 B2". The change is made on the template object
                                ' returned above.
                                If folios = True Then
                                    For Each Fila As DataRow In Filas
                                        With EmailTemplate
                                            .Subject += " " + Fila("NUM_DOC").ToString.Trim
                                        End With
                                    Next
                                End If
                                ' {@ResultTable} is filled with the HTML that
                                ' CreateHTMLResultBodyAdmin builds from the sorted rows, then
                                ' {@CompanyName} with the company's RazonSocial. Placeholders
                                ' absent from the body are simply left out.
                                EmailTemplate.Body = EmailTemplate.Body.Replace("{@ResultTable}", CreateHTMLResultBodyAdmin(Filas)).Replace("{@CompanyName}", _CompaniaInfo.RazonSocial)
                                'Cambia por el envio de estuder
                                With objStuder
                                    ' One message goes to all collected addresses at once. The
                                    ' sender address comes from the template, and the text passed
                                    ' after it is built from the company RFC.
                                    CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, EmailTemplate.EmailSender, _
                                                  String.Format("{0} - Recepcion de Facturas.", _CompaniaInfo.Rfc), _EmailList, EmailTemplate.Subject, _
                                                  EmailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                End With

                            End If


                        End If
                    End If
                End If
                Return 1
            Catch ex As Exception
                ' Unlike ReadBasicContent, the rethrown exception carries the method prefix in its
                ' message.
                Dim msg As String = String.Format("CLS_ImportCFDBAL.SendResultsToAdmin: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
