' Builds an HTML results table from imported CFDI data rows, and strips complement nodes out of a
' comprobante's XML. CreateHTMLResultBodyAdmin reads each DataRow's columns, HTML-encodes the text
' values and turns validation flags into "Si"/"No". Its column set depends on NordavelLicencia, a
' flag it can switch on and that then stays on for the instance. Update and UpdateOnly hand off
' directly to ImportCFDXMLDAO. RemoveComplementosNode rewrites ComprobanteInfo.CFDXML in place
' unless it finds a payroll complement.
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Web

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

#Region " Properties "
#End Region

#Region " Methods "
    ''' <summary>
    ''' Returns one HTML table string: a header row, then one row per DataRow. An empty Rows array
    ''' yields a table with only the header.
    ''' </summary>
    Public Function CreateHTMLResultBodyAdmin(ByVal Rows() As DataRow) As String
        ' NordavelLicencia is never set back to False here, so once True it stays True for this
        ' instance.
        If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "GRUP-OCYD-SA00-0000" Then
            NordavelLicencia = True
        End If
        ' Buffer is only read after the table has been fully built, because every failure inside
        ' the Try is rethrown.
        Dim Buffer As String = Nothing
        Try
            Dim NumControl As String
            Dim Sb As New StringBuilder()
            Sb.AppendLine("<table align=""center"" style=""border: 1px solid #000000; font-family: Arial; font-size: 10px; text-align: center; "" border=""1"">")
            Sb.AppendLine("<tr>")
            ' Licensed mode adds Receptor RFC and drops Registrada, so both modes have 19 columns;
            ' the row cells below must follow the same order.
            Sb.AppendLine("<td>No.Control</td>" &
                        "<td>Version</td>" &
                        "<td>Serie/Folio</td>" &
                        "<td>Fecha</td>" &
                        "<td>Emisor Clave</td>" &
                        "<td>Emisor RFC</td>" &
                        "<td>Emisor Razon Social</td>" &
                        IIf(NordavelLicencia, "<td>Receptor RFC</td>", "") &
                        "<td>Total</td>" &
                        "<td> Tipo de Comprobante</td> " &
                        "<td> Complemento </td> " &
                        "<td>Estructura</td>" &
                        "<td>Cadena</td>" &
                        "<td>Certificado</td>" &
                        "<td>Folios</td>" &
                        "<td>Sello</td>" &
                        "<td>Contenido</td>" &
                        "<td><b>Es Valida</b></td>" & IIf(NordavelLicencia, "", "<td>Registrada</td>") & "<td>Mensajes</td>")
            Sb.AppendLine("</tr>")
            For Each Row As DataRow In Rows
                ' Despite its name, this holds the emitter RFC. A blank value marks the row as
                ' unparseable, so it gets a single merged cell instead of the normal 19.
                Dim ReceptorRFC As String = Row("EmisorRFC").ToString().Trim()
                ' Takes the single word character inside the TipoDeComprobante attribute of the
                ' raw XML text. With no match, Groups(1).Value is an empty string, so the column
                ' is left blank.
                Dim TipoDeComprobante = System.Text.RegularExpressions.Regex.Match(Row("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").Groups(1).Value
                If String.IsNullOrEmpty(ReceptorRFC) Then
                    Sb.AppendLine("<tr>")
                    ' The colspan of 19 matches the header width in both license modes, so the
                    ' message spans the whole table.
                    Sb.AppendLine(String.Format("<td align=""center"" colspan=19>{0} ESTRUCTURA DEL XML INVALIDA</td>", System.Net.WebUtility.HtmlEncode(Row("FileName").ToString())))
                Else
                    Sb.AppendLine("<tr>")
                    ' A DBNull or empty NUM_DOC produces an empty cell instead of encoded text.
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("NUM_DOC")) AndAlso Not String.IsNullOrEmpty(CStr(Row.Item("NUM_DOC"))), System.Net.WebUtility.HtmlEncode(Row.Item("NUM_DOC").ToString().Trim()), "")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("Version")) AndAlso Not String.IsNullOrEmpty(CStr(Row.Item("Version"))), System.Net.WebUtility.HtmlEncode(Row.Item("Version").ToString().Trim()), "")))
                    ' The hyphen is inserted only when both parts are present. For example, Serie
                    ' "A" and Folio "15" give "A-15", while an empty Serie with Folio "15" gives
                    ' "15".
                    NumControl = Row("Serie").ToString().Trim() + IIf(Not String.IsNullOrEmpty(Row("Serie").ToString().Trim()) AndAlso Not String.IsNullOrEmpty(Row("Folio").ToString().Trim()), "-", "") + Row("Folio").ToString().Trim()
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(NumControl)))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("InvoiceDate").ToString().Trim())))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("EmisorClave").ToString().Trim())))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("EmisorRFC").ToString().Trim())))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("EmisorRazonSocial").ToString().Trim())))
                    If NordavelLicencia Then
                        ' This is the licensed-only cell and reads the real ReceptorRFC column.
                        ' Its position must match the extra header cell placed after Emisor Razon
                        ' Social.
                        Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("ReceptorRFC").ToString().Trim())))
                    End If
                    ' CBool on the amount is True for any nonzero number, so a DBNull or zero
                    ' total prints "0". Otherwise the value is parsed as a Double and shown as
                    ' currency with two decimals in the current culture.
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", If(Not IsDBNull(Row.Item("TotalAmount")) AndAlso CBool(Row.Item("TotalAmount")), Double.Parse(Row.Item("TotalAmount").ToString()).ToString("c2"), "0")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(TipoDeComprobante.ToString().Trim())))
                    ' A DBNull complement shows as "NCP". Any other value is encoded as it stands,
                    ' without trimming.
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", If(Not IsDBNull(Row.Item("Complemento")), System.Net.WebUtility.HtmlEncode(Row.Item("Complemento").ToString()), "NCP"))) ' COMPLAMENTO
                    ' Each of these flag columns shows "Si" only when the value is non-null and
                    ' converts to True. Otherwise it shows "No".
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("CFDStruct")) AndAlso CBool(Row.Item("CFDStruct")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("OriginalString")) AndAlso CBool(Row.Item("OriginalString")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("Certificate")) AndAlso CBool(Row.Item("Certificate")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("Folios")) AndAlso CBool(Row.Item("Folios")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("DigitalSeal")) AndAlso CBool(Row.Item("DigitalSeal")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("BasicContent")) AndAlso CBool(Row.Item("BasicContent")), "Si", "No")))
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("IsValid")) AndAlso CBool(Row.Item("IsValid")), "Si", "No")))
                    If Not NordavelLicencia Then
                        ' This column is omitted in licensed mode, which keeps the row aligned
                        ' with the header that drops Registrada.
                        Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row.Item("Imported")) AndAlso CBool(Row.Item("Imported")), "Si", "No")))
                    End If
                    Sb.AppendLine(String.Format("<td align=""center"">{0}</td>", System.Net.WebUtility.HtmlEncode(Row.Item("ResultMessage").ToString().Trim())))
                End If
                Sb.AppendLine("</tr>")
            Next
            Sb.AppendLine("</table>")
            Buffer = Sb.ToString()
        Catch Err As Exception
            Dim Message As String = String.Format("CLS_ImportCFDBALVilla.CreateHTMLResultBody: {0}", Err.Message)
            Console.WriteLine(Message)
            ' The caller receives a plain Exception whose message carries the prefix and the
            ' original message text.
            Throw New Exception(Message)
        End Try
        Return Buffer
    End Function
    ''' <summary>
    ''' Returns whatever integer ImportCFDXMLDAO.Update produces, with no added handling.
    ''' </summary>
    Public Function Update() As Integer
        Return ImportCFDXMLDAO.Update()
    End Function
    ''' <summary>
    ''' Same pass-through, but to ImportCFDXMLDAO.UpdateOnly.
    ''' </summary>
    Public Function UpdateOnly() As Integer
        Return ImportCFDXMLDAO.UpdateOnly()
    End Function
#End Region


#Region " Methods "

    ''' <summary>
    ''' Returns True, leaving CFDXML untouched, as soon as a nomina:Nomina child is found under a
    ''' Complemento. Otherwise it rewrites CFDXML and returns False. Matching uses upper-cased
    ''' substring search, so prefixes and case do not need to match exactly.
    ''' </summary>
    Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            ' A null ComprobanteInfo or an empty CFDXML is rejected with an exception instead of
            ' being returned as False.
            If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                Dim XmlDoc As New XmlDocument()
                XmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                'Turn the XML Document into an XML Element
                Dim XmlElement As XmlNode = XmlDoc.DocumentElement
                If Not XmlElement Is Nothing Then
                    ' Only direct children of the root element are examined, so Complemento or
                    ' Conceptos nodes nested deeper are not touched.
                    For Each xmlNode As XmlNode In XmlElement.ChildNodes
                        If (InStr(xmlNode.Name.ToString.ToUpper, ("cfdi:Complemento").ToUpper) > 0 AndAlso xmlNode.HasChildNodes) Then
                            ' The children are copied to a list first, so calling RemoveChild
                            ' during the loop does not disturb the enumeration.
                            For Each xmlChildNode As XmlNode In xmlNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                If (InStr(xmlChildNode.Name.ToString.ToUpper, ("nomina:Nomina").ToUpper) > 0) Then
                                    ' Any nodes removed from the in-memory document before this
                                    ' point are discarded, because the serialization below is
                                    ' skipped.
                                    Return True
                                ElseIf Not ((InStr(xmlChildNode.Name.ToString.ToUpper, ("tfd:TimbreFiscalDigital").ToUpper) > 0) Or (InStr(xmlChildNode.Name.ToString.ToUpper, ("TimbreFiscalDigital").ToUpper) > 0)) Then
                                    ' Every complement child except the TimbreFiscalDigital stamp
                                    ' is removed. The stamp is the one child kept.
                                    xmlNode.RemoveChild(xmlChildNode)
                                End If
                            Next
                        End If
                        If (InStr(xmlNode.Name.ToString.ToUpper, ("cfdi:Conceptos").ToUpper) > 0 AndAlso xmlNode.HasChildNodes) Then
                            ' This loop only deletes grandchildren, so enumerating the live
                            ' ChildNodes collection stays consistent.
                            For Each xmlChild As XmlNode In xmlNode.ChildNodes
                                If (InStr(xmlChild.Name.ToString.ToUpper, ("cfdi:Concepto").ToUpper) > 0) Then
                                    For Each xmlChildNode As XmlNode In xmlChild.ChildNodes.Cast(Of XmlNode)().ToList()
                                        If (InStr(xmlChildNode.Name.ToString.ToUpper, ("cfdi:ComplementoConcepto").ToUpper) > 0) Then
                                            ' ComplementoConcepto blocks are removed from each
                                            ' Concepto. The rest of the concept data is kept.
                                            xmlChild.RemoveChild(xmlChildNode)
                                        End If
                                    Next
                                End If
                            Next
                        End If

                    Next

                Else
                    Throw New Exception("El XML no es válido.")
                End If

                Dim XmlSW As New StringWriter()
                Dim XmlTW As New XmlTextWriter(XmlSW)
                ' The edited document is serialized through XmlTextWriter into a StringWriter. The
                ' resulting text replaces the object's CFDXML.
                XmlDoc.WriteTo(XmlTW)
                ComprobanteInfo.CFDXML = XmlSW.ToString()
            Else
                Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
            End If
        Catch Err As Exception
            ' As in the method above, failures are logged to the console and rethrown as a plain
            ' Exception with a prefixed message.
            Dim Message As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", Err.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return False
    End Function
#End Region

End Class
End Namespace
