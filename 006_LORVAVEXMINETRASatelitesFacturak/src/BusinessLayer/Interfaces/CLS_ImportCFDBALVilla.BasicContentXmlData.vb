' Copies the header fields of a parsed invoice object into a DataRow, pulls certificate, subtotal
' and tax figures out of raw invoice XML, and emails administrators a summary of the rows in
' ImportCFDXMLTable. ReadBasicContent picks a typed view of the object by its version string,
' writes only the columns the row's table has, and reads the stamp UUID from the row's own
' CFDXMLString text. GetXmlData works on XML text alone, through a DataSet, and returns a one-row
' table. SendResultsToAdmin builds the message from a stored template and SMTP settings. Each
' method logs any failure to the console and rethrows a new Exception carrying only the message
' text.
Imports CFDlibSerializer
Imports CFDLib.Entities
Imports CFDLib.Bussines
Imports System.IO
Imports System.Web
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Linq

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBALVilla

        ''' <summary>
        ''' Returns True or throws; it never returns False. Comprobante is typed Object, so its
        ''' version is read by late binding, which in VB ignores case and so also reaches the
        ''' Version property of the 3.3 and 4.0 classes. A column that the row's table lacks is
        ''' skipped, and that field stays unwritten.
        ''' </summary>
        Private Function ReadBasicContent(ByVal Row As DataRow, ByVal Comprobante As Object) As Boolean
            Try
                If Comprobante IsNot Nothing Then
                    ' The match is on the exact string, so any text not listed here, such as
                    ' "3.30", goes to Case Else and fails.
                    Select Case Comprobante.version
                        Case "2.0"
                            ' DirectCast needs the object to really be this class; a mismatched
                            ' object raises an InvalidCastException, which the Catch turns into a
                            ' plain Exception.
                            Dim CFD As cfdv2.Comprobante = DirectCast(Comprobante, cfdv2.Comprobante)

                            ' The 2.0 branch writes no Currency, so for this version that column
                            ' keeps whatever value it already had.
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD.fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD.Emisor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD.Emisor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD.Receptor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD.Receptor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD.serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD.folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD.total

                            ' Setting the local to Nothing only clears this variable; the caller's
                            ' object is not touched.
                            CFD = Nothing

                        Case "2.2"
                            Dim CFD2 As cfdv2_2.Comprobante = DirectCast(Comprobante, cfdv2_2.Comprobante)

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD2.fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD2.Emisor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD2.Emisor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD2.Receptor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD2.Receptor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD2.serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD2.folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD2.total
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = CFD2.Moneda

                            CFD2 = Nothing

                        Case "3.0"
                            Dim CFD3 As cfdv3.Comprobante = DirectCast(Comprobante, cfdv3.Comprobante)
                            Dim timbre As TimbreFiscalDigitalEntity = Nothing

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD3.fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD3.Emisor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD3.Emisor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD3.Receptor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD3.Receptor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD3.serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD3.folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD3.total
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = CFD3.Moneda

                            ' The stamp is parsed again from the raw XML text in CFDXMLString, not
                            ' from the typed object, so that column must exist on the row or the
                            ' indexer throws.
                            timbre = New FacturaHandler().GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim)

                            ' UUID is written only when a stamp was found; a document without one
                            ' leaves the column's earlier value in place.
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso timbre IsNot Nothing Then Row("UUID") = timbre.UUID

                            CFD3 = Nothing

                        Case "3.2"
                            Dim CFD32 As cfdv3_2.Comprobante = DirectCast(Comprobante, cfdv3_2.Comprobante)
                            Dim timbre As TimbreFiscalDigitalEntity = Nothing

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD32.fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD32.Emisor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD32.Emisor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD32.Receptor.rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD32.Receptor.nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD32.serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD32.folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD32.total
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = CFD32.Moneda

                            timbre = New FacturaHandler().GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim)

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso timbre IsNot Nothing Then Row("UUID") = timbre.UUID

                            CFD32 = Nothing

                        Case "3.3"
                            Dim CFD33 As cfdv3_3.Comprobante = DirectCast(Comprobante, cfdv3_3.Comprobante)
                            Dim timbre As TimbreFiscalDigitalEntity = Nothing

                            ' From 3.3 on, the classes use capitalized property names, so these
                            ' branches cannot share code with the older ones.
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD33.Fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD33.Emisor.Rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD33.Emisor.Nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD33.Receptor.Rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD33.Receptor.Nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD33.Serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD33.Folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD33.Total
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = CFD33.Moneda

                            timbre = New FacturaHandler().GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim)

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso timbre IsNot Nothing Then Row("UUID") = timbre.UUID

                            CFD33 = Nothing

                        Case "4.0"
                            ' Version 4.0 takes its class from the CFDlibSerializer.Entities
                            ' namespace instead of the per-version namespaces used above.
                            Dim CFD40 As CFDlibSerializer.Entities.Cfd40.Comprobante = DirectCast(Comprobante, CFDlibSerializer.Entities.Cfd40.Comprobante)
                            Dim timbre As TimbreFiscalDigitalEntity = Nothing

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("InvoiceDate") Then Row("InvoiceDate") = CFD40.Fecha
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRFC") Then Row("EmisorRFC") = CFD40.Emisor.Rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorRazonSocial") Then Row("EmisorRazonSocial") = CFD40.Emisor.Nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRFC") Then Row("ReceptorRFC") = CFD40.Receptor.Rfc
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("ReceptorRazonSocial") Then Row("ReceptorRazonSocial") = CFD40.Receptor.Nombre
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Serie") Then Row("Serie") = CFD40.Serie
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Folio") Then Row("Folio") = CFD40.Folio
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("TotalAmount") Then Row("TotalAmount") = CFD40.Total
                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("Currency") Then Row("Currency") = CFD40.Moneda

                            timbre = New FacturaHandler().GetTimbreFiscalDigital(Row("CFDXMLString").ToString().Trim)

                            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso timbre IsNot Nothing Then Row("UUID") = timbre.UUID

                            CFD40 = Nothing

                        Case Else
                            ' The text means the version attribute holds an invalid value; the
                            ' caller sees this message through the Catch.
                            Throw New Exception("El atributo version del comprobante contiene un valor no válido.")
                    End Select
                Else
                    ' A Nothing document is rejected here, so the version checks below never run
                    ' on it.
                    Throw New Exception("No es posible leer el contenido del documento.")
                End If

                ' This runs after the fields are copied and reads the row's Version column, not
                ' the object's attribute. InvoiceDate is compared with a strict greater-than, so a
                ' 2.0 or 3.0 document dated exactly at the cutoff passes, while one dated a day
                ' later throws.
                If Row("Version") = "2.0" OrElse Row("Version") = "3.0" Then
                    If Row("InvoiceDate") > New Date(2012, 7, 1) Then
                        Throw New Exception("Despues del 01/07/2012 no puede utilizar versiones 2.0 o 3.0")
                    End If
                End If

                Return True

            Catch ex As Exception
                ' The log names CLS_ComprobanteBAL, not this class; the rethrown exception keeps
                ' only the message and drops the inner stack trace.
                Console.WriteLine(String.Format("CLS_ComprobanteBAL.ReadBasicContent: {0}", ex.Message))
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' HTML entities are decoded first, then newline-plus-space pairs are removed, then any
        ''' newlines left. For "A&amp;amp;" + vbLf + " B" + vbLf + "C" the result is "A&amp;BC".
        ''' Reversing the two Replace calls would leave the space behind and give "A&amp; BC".
        ''' </summary>
        Private Function CadenaEscape(ByVal Cadena As String) As String
            Return Replace(Replace(HttpUtility.HtmlDecode(Cadena), vbLf + " ", ""), vbLf, "")
        End Function

        ''' <summary>
        ''' DataSet.ReadXml infers one table per element name, and the root element's attributes
        ''' become columns of the Comprobante table. Nested Impuestos rows get a Comprobante_Id
        ''' column that links them to their parent row. The returned table always has exactly one
        ''' row, or the method throws.
        ''' </summary>
        Public Function GetXmlData(ByVal XML As String) As DataTable
            Dim dsCFD As New DataSet
            Dim stgReader As New System.IO.StringReader(XML)
            Dim xmlTable As DataTable

            ' Parsing happens outside the Try, so malformed XML reaches the caller without the
            ' console log line.
            dsCFD.ReadXml(stgReader)
            xmlTable = New DataTable

            Try
                xmlTable.Columns.Add("Certificado")
                ' Subtotal and IVA are typed as Double, so a value stored into them must convert
                ' to a number or the assignment fails.
                xmlTable.Columns.Add("Subtotal", Type.GetType("System.Double"))
                xmlTable.Columns.Add("IVA", Type.GetType("System.Double"))

                Dim xmlRow As DataRow
                Dim IVA As DataRow()

                ' The row is added only after every field is read. Any failure inside the Try
                ' is therefore thrown to the caller instead of returning a table with zero rows.
                xmlRow = xmlTable.NewRow()
                ' Only the first Comprobante row is read. If the NoCertificado attribute is
                ' missing, the column lookup throws and the Catch rethrows it.
                xmlRow("Certificado") = dsCFD.Tables("Comprobante").Rows(0)("NoCertificado").ToString()
                ' A lookup by column name falls back to a case-insensitive match, so this finds an
                ' inferred column whether it is spelled Subtotal or SubTotal. CDbl then converts
                ' the string attribute.
                xmlRow("Subtotal") = CDbl(dsCFD.Tables("Comprobante").Rows(0)("Subtotal"))

                If dsCFD.Tables.Contains("Impuestos") Then
                    ' ReadXml numbers parent rows from 0, so this filter keeps only the Impuestos
                    ' rows nested under the first Comprobante row.
                    IVA = dsCFD.Tables("Impuestos").Select("Comprobante_Id = 0")
                    ' If Impuestos exists but no row matches or has no TotalImpuestosTrasladados, IVA
                    ' stays DBNull rather than 0.
                    If IVA IsNot Nothing AndAlso IVA.Length > 0 AndAlso dsCFD.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados") AndAlso Not IsDBNull(IVA(0)("TotalImpuestosTrasladados")) Then xmlRow("IVA") = CDbl(IVA(0)("TotalImpuestosTrasladados"))
                Else
                    ' When the document has no Impuestos element at all, IVA is set to zero.
                    xmlRow("IVA") = 0
                End If

                ' Adding the row only at the end means a caller never receives a half-filled row.
                xmlTable.Rows.Add(xmlRow)

                Return xmlTable
            Catch ex As Exception
                Console.WriteLine(String.Format("CLS_ImportCFDBALVilla.GetXmlData: {0}", ex.Message))
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Returns 1 on every path that does not throw, including when nothing is sent: an empty
        ''' table, a blank address, or a missing template. When folios is True, the subject is
        ''' extended with each row's NUM_DOC.
        ''' </summary>
        Public Function SendResultsToAdmin(ByVal AdminEmail As String, Optional folios As Boolean = False) As Integer
            Try
                If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
                    ' Company info is loaded before the address is checked, so this lookup runs
                    ' even when no mail will go out.
                    Dim emp As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo

                    ' An empty filter keeps all current rows, which leaves out deleted ones,
                    ' sorted by EmisorRFC. The same ordered array feeds both the subject and the
                    ' HTML table.
                    Dim rowsAudited As DataRow() = Me.ImportCFDXMLTable.Select("", "EmisorRFC", DataViewRowState.CurrentRows)

                    Dim estuderConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

                    If AdminEmail IsNot Nothing AndAlso AdminEmail <> String.Empty Then
                        ' Entries are neither trimmed nor filtered, so "a@x;b@y;" gives three
                        ' recipients, the last one empty.
                        Dim AdminList As String() = Split(AdminEmail, ";")

                        Dim EmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo =
                            New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate() _
                                .GetEmailTemplate("ResultAdminEmail")

                        ' With no template named ResultAdminEmail, or one whose Id is 0 or less,
                        ' the method sends nothing and still returns 1.
                        If EmailTemplate IsNot Nothing AndAlso EmailTemplate.Id > 0 Then
                            Dim DestList As New List(Of String)

                            If AdminList IsNot Nothing AndAlso AdminList.Length > 0 Then
                                For Each item In AdminList
                                    DestList.Add(item)
                                Next

                                ' Each NUM_DOC is appended after a space, in EmisorRFC order. A
                                ' subject "Resultados" with rows A1 and B2 becomes "Resultados A1
                                ' B2". The template is fetched fresh on each call, so these
                                ' changes do not build up across calls.
                                If folios = True Then
                                    For Each Row As DataRow In rowsAudited
                                        With EmailTemplate
                                            .Subject += " " + Row("NUM_DOC").ToString.Trim
                                        End With
                                    Next

                                End If

                                ' Both placeholders must appear literally in the stored body; a
                                ' missing placeholder leaves the body unchanged at that spot. The
                                ' row table is rendered by CreateHTMLResultBodyAdmin.
                                EmailTemplate.Body = EmailTemplate.Body _
                                    .Replace("{@ResultTable}", CreateHTMLResultBodyAdmin(rowsAudited)) _
                                    .Replace("{@CompanyName}", emp.RazonSocial)

                                With estuderConfig
                                    ' The SMTP server, port, credentials and SSL flag all come
                                    ' from the client configuration. The sender is taken from the
                                    ' template, and the second text argument is built from the
                                    ' company RFC.
                                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, EmailTemplate.EmailSender,
                                                                                      String.Format("{0} - Recepcion de Facturas.", emp.Rfc), DestList,
                                                                                      EmailTemplate.Subject, EmailTemplate.Body,
                                                                                      False, True, Nothing, .SmtpSSL)
                                End With
                            End If
                        End If
                    End If
                End If

                Return 1
            Catch ex As Exception
                ' Unlike the other methods, this rethrows with the method name prefixed to the
                ' message.
                Dim strError As String = String.Format("CLS_ImportCFDBALVilla.SendResultsToAdmin: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

    End Class
End Namespace
