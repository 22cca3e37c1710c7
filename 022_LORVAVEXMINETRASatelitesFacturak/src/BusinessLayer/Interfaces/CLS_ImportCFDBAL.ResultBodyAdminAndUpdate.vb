' Builds the HTML summary table that the administrator sees for a batch of imported CFD XML rows,
' and rewrites a comprobante's XML so that only the fiscal stamp stays inside its complements.
' CreateHTMLResultBodyAdmin reads one DataRow per file and turns the stored validation flags into
' "Si"/"No" cells; the NordavelLicencia flag, set at its start, decides which optional columns
' appear. Update and UpdateOnly hand persistence to ImportCFDXMLDAO. RemoveComplementosNode works
' on the ComprobanteInfo passed ByRef and replaces its CFDXML string in place.
#Region "Imports"

Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions
Imports System.Xml

Imports ClosedXML.Excel
Imports CFDI40 = Comprobante

Imports iTextSharp.text.pdf
Imports iTextSharp.text

Imports LORVAVEX.CFDLIB.Utilities
Imports LORVAVEX.CFDLib.Validation

Imports LORVAVEX.MINETRA.CORE.Configuration
Imports LORVAVEX.MINETRA.CORE.Logging
Imports LORVAVEX.MINETRA.DATA.DBAccess
Imports LORVAVEX.MINETRA.DATA.Exceptions
Imports LORVAVEX.MINETRA.LOGIC.BusinessObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.Common.Tools
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.ImportLib.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Mappers

Imports LORVAVEX.PROCNASA.BusinessObjects

Imports DevExpress.Image
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Preview
Imports DevExpress.XtraReports.UI

Imports SpreadsheetGear

Imports ThoughtWorks.QRCode.Codec

#End Region

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

#Region "Members"

#End Region

#Region "Methods Custom"

        ''' <summary>
        ''' Returns one complete table: a header row followed by one row per DataRow. A Nothing
        ''' array throws inside the Try and is rethrown with the method prefix; an empty array gives
        ''' a table holding only the header.
        ''' </summary>
        Public Function CreateHTMLResultBodyAdmin(ByVal Rows As DataRow()) As String
            ' The flag is only ever set True here, when the configured license serial equals this
            ' literal; it is never set back to False in this method.
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "GRUP-OCYD-SA00-0000" Then
                NordavelLicencia = True
            End If

            Dim Result As String = Nothing
            Try
                Dim Html As New Text.StringBuilder
                Dim Serie_Folio As String
                Dim TipoComprobante As String

                'Paso los Datos.
                Html.AppendLine("<table align=""center"" style=""border: 1px solid #000000; font-family: Arial; font-size: 10px; text-align: center; "" border=""1"">")
                Html.AppendLine("<tr>")
                ' Exactly one of the two optional columns is emitted (Receptor RFC with the flag,
                ' Registrada without it), so the header always has 19 cells, which matches the
                ' colspan used for invalid rows.
                Html.AppendLine("<td>No.Control</td><td>Version</td><td>Serie/Folio</td><td>Fecha</td><td>Emisor Clave</td><td>Emisor RFC</td><td>Emisor Razon Social</td>" & IIf(NordavelLicencia, "<td>Receptor RFC</td>", "") & "<td>Total</td><td> Tipo de Comprobante</td> <td> Complemento </td> <td>Estructura</td><td>Cadena</td><td>Certificado</td><td>Folios</td><td>Sello</td><td>Contenido</td><td><b>Es Valida</b></td>" & IIf(NordavelLicencia, "", "<td>Registrada</td>") & "<td>Mensajes</td>")
                Html.AppendLine("</tr>")

                For Each Row As DataRow In Rows
                    Dim EmisorRFC As String = Row("EmisorRFC").ToString.Trim
                    Dim CFDXMLString As String = Row("CFDXMLString").ToString.Trim
                    ' Takes the single word character inside the TipoDeComprobante attribute of
                    ' the raw XML, for example "I" from TipoDeComprobante="I". When there is no
                    ' match, Groups(1).Value is an empty string, so the cell is left blank.
                    TipoComprobante = Regex.Match(CFDXMLString, "TipoDeComprobante=""(\w)""").Groups(1).Value

                    ' An empty EmisorRFC means the XML could not be read, so the row shows only
                    ' the file name in a single cell spanning all 19 columns.
                    If String.IsNullOrEmpty(EmisorRFC) Then
                        Html.AppendLine("<tr>")
                        Html.AppendLine(String.Format("<td align=""center"" colspan=19>{0} ESTRUCTURA DEL XML INVALIDA</td>", WebUtility.HtmlEncode(Row("FileName").ToString)))
                    Else
                        Html.AppendLine("<tr>")
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(CStr(IIf(Not IsDBNull(Row("NUM_DOC")) AndAlso Not String.IsNullOrEmpty(CStr(Row("NUM_DOC"))), Row("NUM_DOC").ToString.Trim, "")))))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(CStr(IIf(Not IsDBNull(Row("Version")) AndAlso Not String.IsNullOrEmpty(CStr(Row("Version"))), Row("Version").ToString.Trim, "")))))
                        ' The hyphen is added only when both parts are non-empty: Serie "A" and
                        ' Folio "123" give "A-123", while Serie "" and Folio "123" give "123".
                        Serie_Folio = CStr(Row("Serie").ToString.Trim + IIf(Not String.IsNullOrEmpty(Row("Serie").ToString.Trim) AndAlso Not String.IsNullOrEmpty(Row("Folio").ToString.Trim), "-", "") + Row("Folio").ToString.Trim)
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Serie_Folio)))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("InvoiceDate").ToString.Trim)))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("EmisorClave").ToString.Trim)))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("EmisorRFC").ToString.Trim)))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("EmisorRazonSocial").ToString.Trim)))
                        If NordavelLicencia Then Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("ReceptorRFC").ToString.Trim)))
                        ' CBool on the amount is False for zero, so both null and 0 print "0". Any
                        ' other value is parsed and printed as currency with two decimals using
                        ' the current culture.
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", If(Not IsDBNull(Row("TotalAmount")) AndAlso CBool(Row("TotalAmount")), Double.Parse(Row("TotalAmount").ToString()).ToString("c2"), "0")))

                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(TipoComprobante.ToString.Trim)))

                        ' A null Complemento prints "NCP". Any other value, including an empty
                        ' string, is printed as stored.
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(If(Not IsDBNull(Row("Complemento")), Row("Complemento").ToString, "NCP"))))

                        ' Each validation column follows the same rule: a non-null value that
                        ' converts to True prints "Si", and null or False prints "No".
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("CFDStruct")) AndAlso CBool(Row("CFDStruct")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("OriginalString")) AndAlso CBool(Row("OriginalString")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("Certificate")) AndAlso CBool(Row("Certificate")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("Folios")) AndAlso CBool(Row("Folios")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("DigitalSeal")) AndAlso CBool(Row("DigitalSeal")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("BasicContent")) AndAlso CBool(Row("BasicContent")), "Si", "No")))


                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("IsValid")) AndAlso CBool(Row("IsValid")), "Si", "No")))
                        ' Registrada is shown only without the flag, mirroring the header so that
                        ' every row keeps 19 cells.
                        If Not NordavelLicencia Then Html.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not IsDBNull(Row("Imported")) AndAlso CBool(Row("Imported")), "Si", "No")))
                        Html.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(Row("ResultMessage").ToString.Trim)))
                    End If
                    Html.AppendLine("</tr>")
                Next
                Html.AppendLine("</table>")

                Result = Html.ToString
            Catch ex As Exception
                ' Any failure is logged to the console and rethrown as a new exception that
                ' carries only the message, so the original stack trace is not kept.
                Dim ErrMessage As String = String.Format("CLS_ImportCFDBAL.CreateHTMLResultBody: {0}", ex.Message)
                Console.WriteLine(ErrMessage)
                Throw New Exception(ErrMessage)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Returns the integer result from the data-access object unchanged; no work is done here.
        ''' </summary>
        Public Function Update() As Integer
            Return ImportCFDXMLDAO.Update
        End Function

        ''' <summary>
        ''' Also a direct pass-through to the data-access object's UpdateOnly.
        ''' </summary>
        Public Function UpdateOnly() As Integer
            Return ImportCFDXMLDAO.UpdateOnly
        End Function

        ''' <summary>
        ''' Remueve los complementos del XML.
        ''' </summary>
        ''' <param name="ComprobanteInfo">El XML que se recibe para quitar los complementos no necesarios.</param>
        ''' <remarks>Si el XML tiene Complemento de Nómina no se modifica.</remarks>
        Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean

            Try
                ' A Nothing object or empty XML throws the "missing parameters" exception, which
                ' the Catch below wraps again.
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then

                    Dim NewXML As New XmlDocument
                    NewXML.LoadXml(ComprobanteInfo.CFDXML)

                    Dim Comprobante As XmlNode = NewXML.DocumentElement
                    If Comprobante IsNot Nothing Then

                        ' Only grandchildren are removed inside this loop, never the direct
                        ' children being enumerated, so iterating the live ChildNodes list stays
                        ' valid.
                        For Each ComprobanteNode As Xml.XmlNode In Comprobante.ChildNodes

                            ' Names are compared upper-cased with InStr, so this is a
                            ' case-insensitive substring test on the qualified name, not an exact
                            ' match.
                            If InStr(ComprobanteNode.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0 AndAlso ComprobanteNode.HasChildNodes Then

                                ' Children are copied to a list first because RemoveChild is
                                ' called during the loop, and removing from the live node list
                                ' would skip siblings.
                                For Each ComprobanteChildNode As Xml.XmlNode In ComprobanteNode.ChildNodes.Cast(Of Xml.XmlNode)().ToList()

                                    ' Finding a payroll complement returns True at once, before
                                    ' serialization, so CFDXML keeps its original text even if
                                    ' earlier siblings were already removed from the in-memory
                                    ' document.
                                    If InStr(ComprobanteChildNode.Name.ToString.ToUpper, "nomina:Nomina".ToUpper) > 0 Then
                                        Return True
                                    Else

                                        ' The second test already matches any prefix, so every
                                        ' TimbreFiscalDigital node is kept. Each other complement
                                        ' is removed; for example, a Complemento holding the stamp
                                        ' and a payments node keeps only the stamp.
                                        If InStr(ComprobanteChildNode.Name.ToString.ToUpper, "tfd:TimbreFiscalDigital".ToUpper) > 0 Or InStr(ComprobanteChildNode.Name.ToString.ToUpper, "TimbreFiscalDigital".ToUpper) > 0 Then
                                        Else
                                            'Remuevo el Complemento del CFD, si es el caso.
                                            ComprobanteNode.RemoveChild(ComprobanteChildNode)
                                        End If

                                    End If

                                Next

                            End If

                            ' Within each Concepto, only ComplementoConcepto children are dropped;
                            ' all other concept data stays as it is.
                            If InStr(ComprobanteNode.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0 AndAlso ComprobanteNode.HasChildNodes Then

                                For Each ConceptosNode As Xml.XmlNode In ComprobanteNode.ChildNodes

                                    If InStr(ConceptosNode.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0 Then
                                        ' A list copy is used again so that removing a
                                        ' ComplementoConcepto node does not disturb this
                                        ' enumeration.
                                        For Each ConceptoNode As Xml.XmlNode In ConceptosNode.ChildNodes.Cast(Of Xml.XmlNode)().ToList()
                                            If InStr(ConceptoNode.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0 Then
                                                'Remuevo el Complemento del CFD, si es el caso.
                                                ConceptosNode.RemoveChild(ConceptoNode)
                                            End If
                                        Next
                                    End If

                                Next

                            End If

                        Next

                    Else
                        Throw New System.Exception("El XML no es válido.")
                    End If

                    ' The whole modified document, declaration included, is written to a string
                    ' that replaces CFDXML. The method then reaches its end without an explicit
                    ' Return, so it yields False on this path.
                    Dim W As IO.StringWriter = New IO.StringWriter
                    Dim xmltw As XmlTextWriter = New XmlTextWriter(W)
                    NewXML.WriteTo(xmltw)
                    ComprobanteInfo.CFDXML = W.ToString

                Else
                    Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Errors from loading bad XML or from missing input are logged and rethrown with
                ' this prefix, and the caller gets no Boolean result.
                Dim ErrMessage As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(ErrMessage)
                Throw New Exception(ErrMessage)
            End Try

        End Function

#End Region

    End Class
End Namespace
