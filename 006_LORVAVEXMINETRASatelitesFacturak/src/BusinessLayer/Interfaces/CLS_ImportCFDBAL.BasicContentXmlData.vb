' Fills an import row with header fields from a deserialized CFD comprobante, pulls certificate
' number, subtotal and transferred tax out of a raw CFD XML string, and emails a summary of the
' imported rows to administrators. ReadBasicContent picks the comprobante's concrete type from its
' version attribute and expects the row to already hold the raw XML in CFDXMLString and the
' version in Version. SendResultsToAdmin works from the class-level ImportCFDXMLTable. Each method
' logs any failure to the console and rethrows a new Exception that carries only the message text,
' so callers see neither the original exception type nor its stack trace.
Imports MinetraDAL = LORVAVEX.MINETRA.CoreFoundation.DAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports EFS = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports EFE = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer.Interfaces


    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Comprobante is typed Object, so Comprobante.version is resolved by late binding at run
        ''' time. A comprobante with no such member throws here and is reported through the Catch.
        ''' Each mapped column is written only when the row's table defines it, so callers can pass
        ''' tables holding any subset of these columns. The function never returns False: it either
        ''' returns True or throws.
        ''' </summary>
        Private Function ReadBasicContent(ByVal Row As DataRow, ByVal Comprobante As Object) As Boolean
            Try
                If Comprobante IsNot Nothing Then

                    ' The version is matched as an exact string, so a value such as "3.20" or "
                    ' 3.3" falls through to Case Else.
                    Select Case Comprobante.version
                        Case "2.0"
                            ' Version 2.0 has no Moneda, so Currency is left as it was, and no
                            ' UUID lookup is made.
                            With DirectCast(Comprobante, EntityObjects.cfdv2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .total

                            End With
                        Case "2.2"
                            With DirectCast(Comprobante, EntityObjects.cfdv2_2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .total
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = .Moneda
                            End With
                        Case "3.0"
                            With DirectCast(Comprobante, EntityObjects.cfdv3.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .total
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = .Moneda

                                ' The stamp is obtained by reparsing the row's CFDXMLString rather
                                ' than from the deserialized object, so the CFDXMLString column
                                ' must exist. UUID is written only when the handler returns a
                                ' stamp; otherwise it keeps its previous value.
                                Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = (New CFDLib.Bussines.FacturaHandler()).GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso Timbre IsNot Nothing Then Row("UUID") = Timbre.UUID
                            End With
                        Case "3.2"
                            With DirectCast(Comprobante, EntityObjects.cfdv3_2.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .total
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = .Moneda

                                Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = (New CFDLib.Bussines.FacturaHandler()).GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso Timbre IsNot Nothing Then Row("UUID") = Timbre.UUID
                            End With
                        Case "3.3"
                            With DirectCast(Comprobante, EntityObjects.cfdv3_3.Comprobante)
                                ' From 3.3 on, the entity classes use capitalised property names
                                ' (Fecha, Rfc, Total), which is why this branch cannot share code
                                ' with the earlier ones.
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .Fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.Rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.Nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.Rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.Nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .Serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .Folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .Total
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = .Moneda

                                Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = (New CFDLib.Bussines.FacturaHandler()).GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso Timbre IsNot Nothing Then Row("UUID") = Timbre.UUID
                            End With
                        Case "4.0"
                            ' Version 4.0 deserializes into a type from a different library, but
                            ' its UUID still comes from the same CFDLib handler that the 3.x
                            ' branches use.
                            With DirectCast(Comprobante, CFDlibSerializer.Entities.Cfd40.Comprobante)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = .Fecha
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = .Emisor.Rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = .Emisor.Nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = .Receptor.Rfc
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = .Receptor.Nombre
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = .Serie
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = .Folio
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = .Total
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = .Moneda

                                Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = (New CFDLib.Bussines.FacturaHandler()).GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)
                                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso Timbre IsNot Nothing Then Row("UUID") = Timbre.UUID
                            End With
                        Case Else
                            ' An unrecognised version stops the import of this row. The message
                            ' reaches the caller unchanged apart from the exception wrapping in
                            ' the Catch.
                            Throw New Exception("El atributo version del comprobante contiene un valor no válido.")

                    End Select
                Else
                    Throw New Exception("No es posible leer el contenido del documento.")
                End If

                'validacion de fecha
                If Row("Version") = "2.0" OrElse Row("Version") = "3.0" Then
                    ' The check reads the row's Version column, not Comprobante.version, and uses
                    ' a strict greater-than against midnight of the cutoff day. A 2.0 or 3.0
                    ' invoice stamped at 00:00:00 on that day passes, while one stamped later the
                    ' same day is rejected.
                    If Row("InvoiceDate") > New DateTime(2012, 7, 1) Then
                        Throw New Exception("Despues del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                    End If
                End If

                Return True
            Catch ex As Exception
                ' Every error raised above, including the version and date rejections, is printed
                ' and then rethrown with the same message.
                System.Console.WriteLine(String.Format("CLS_ComprobanteBAL.ReadBasicContent: {0}", ex.Message))
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Decodes HTML entities first and then strips line feeds. Line-feed-plus-space pairs are
        ''' removed before bare line feeds so that one indent space after a break disappears as
        ''' well. For example, "a&amp;amp;b" + LF + " c" becomes "a&amp;b" + LF + " c" and then
        ''' "a&amp;bc". Carriage returns are not removed.
        ''' </summary>
        Private Function CadenaEscape(ByVal Cadena As String) As String
            CadenaEscape = Replace(Replace(System.Web.HttpUtility.HtmlDecode(Cadena), vbLf & " ", ""), vbLf, "")
        End Function

        ''' <summary>
        ''' DataSet.ReadXml infers tables from element names and columns from attributes. The root
        ''' element therefore becomes the Comprobante table, and only its first row is read. The
        ''' result is always a new single-row table with the columns Certificado, Subtotal and IVA.
        ''' </summary>
        Public Function GetXmlData(XML As String) As DataTable
            Dim ds As DataSet = New DataSet
            Dim stream As System.IO.StringReader = New System.IO.StringReader(XML)
            ' Parsing happens outside the Try, so malformed XML reaches the caller. Failures after
            ' this point are logged and also reach the caller.
            ds.ReadXml(stream)
            Dim results As DataTable = New DataTable
            Try
                results.Columns.Add("Certificado")
                results.Columns.Add("Subtotal", System.Type.GetType("System.Double"))
                results.Columns.Add("IVA", System.Type.GetType("System.Double"))

                Dim row As DataRow
                row = results.NewRow
                ' A missing NoCertificado or Subtotal column, or a missing Comprobante table,
                ' throws. That error is rethrown with this method's prefix. DataTable column
                ' lookup by name falls back to case-insensitive matching, so attribute spellings
                ' such as SubTotal still resolve.
                row("Certificado") = ds.Tables("Comprobante").Rows(0)("NoCertificado").ToString
                row("Subtotal") = CDbl(ds.Tables("Comprobante").Rows(0)("Subtotal"))
                If ds.Tables.Contains("Impuestos") Then
                    ' Comprobante_Id is the relation column that schema inference adds to nested
                    ' tables. Filtering on 0 keeps only the Impuestos rows nested directly under
                    ' the first Comprobante row.
                    Dim Rows() As DataRow = ds.Tables("Impuestos").Select("Comprobante_Id = 0")
                    ' When Impuestos exists but has no matching row, or the attribute is absent or
                    ' null, IVA stays DBNull. It is not set to 0; only a document without any
                    ' Impuestos element gets 0.
                    If Rows IsNot Nothing AndAlso Rows.Length > 0 AndAlso ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados") AndAlso Not IsDBNull(Rows(0)("TotalImpuestosTrasladados")) Then
                        row("IVA") = CDbl(Rows(0)("TotalImpuestosTrasladados"))
                    End If
                Else
                    row("IVA") = 0
                End If

                results.Rows.Add(row)
                Return results
            Catch ex As Exception
                Dim exMessage As String = String.Format("CLS_ImportCFDBAL.GetXmlData: {0}", ex.Message)
                System.Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Function

        ''' <summary>
        ''' Returns 1 whenever no exception occurs, including when nothing was sent because the
        ''' table is empty, the address string is empty or the template is missing.
        ''' </summary>
        Public Function SendResultsToAdmin(ByVal AdminEmail As String, Optional ByVal folios As Boolean = False) As Integer
            Try
                ' With no imported rows the method skips the company, configuration and template
                ' lookups entirely.
                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
                    Dim CLS_Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo
                    ' An empty filter returns every current row, sorted ascending by EmisorRFC.
                    ' This order drives both the result table and the sequence of folios added to
                    ' the subject.
                    Dim Rows = ImportCFDXMLTable.Select("", "EmisorRFC", DataViewRowState.CurrentRows)
                    Dim EstuderConfiguration As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig
                    If Not String.IsNullOrEmpty(AdminEmail) Then
                        ' Split keeps empty entries, so a trailing ";" adds an empty string to the
                        ' recipient list. Split also returns at least one element for a non-empty
                        ' string, so the length check below always passes.
                        Dim ListAdm() As String = Split(AdminEmail, ";")
                        Dim mailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate).GetEmailTemplate("ResultAdminEmail")
                        ' A template with Id 0 or less is treated as not found, and in that case
                        ' no mail is sent.
                        If mailTemplate IsNot Nothing AndAlso mailTemplate.Id > 0 Then
                            Dim lstMailAdmin As New List(Of String)
                            If ListAdm IsNot Nothing AndAlso ListAdm.Length > 0 Then
                                For Each Email In ListAdm
                                    lstMailAdmin.Add(Email)
                                Next
                                If folios Then
                                    For Each row In Rows
                                        ' Each row's NUM_DOC is appended after a space. A subject
                                        ' "Resultados" with folios A1 and B2 becomes "Resultados
                                        ' A1 B2". This requires a NUM_DOC column in
                                        ' ImportCFDXMLTable.
                                        mailTemplate.Subject &= " " & row("NUM_DOC").ToString.Trim
                                    Next
                                End If
                                ' {@ResultTable} receives the output of CreateHTMLResultBodyAdmin
                                ' for the same sorted rows, and {@CompanyName} receives the
                                ' company's RazonSocial.
                                mailTemplate.Body = mailTemplate.Body.Replace("{@ResultTable}", CreateHTMLResultBodyAdmin(Rows)).Replace("{@CompanyName}", CLS_Compania.RazonSocial)
                                With EstuderConfiguration
                                    ' SMTP settings come from the client configuration. The sender
                                    ' display name is built from the company RFC as "<RFC> -
                                    ' Recepcion de Facturas.".
                                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, mailTemplate.EmailSender, String.Format("{0} - Recepcion de Facturas.", CLS_Compania.Rfc), lstMailAdmin, mailTemplate.Subject, mailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                End With
                            End If
                        End If
                    End If
                End If
                Return 1
            Catch ex As Exception
                ' The prefix names this method, so a failure in the company, configuration,
                ' template or mail step is identifiable in the console log and in the rethrown
                ' message.
                Dim exMessage As String = String.Format("CLS_ImportCFDBAL.SendResultsToAdmin: {0}", ex.Message)
                System.Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Function

    End Class


End Namespace
