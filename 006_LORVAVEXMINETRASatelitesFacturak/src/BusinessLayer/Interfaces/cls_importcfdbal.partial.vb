' Builds an HTML summary table of comprobante validation results and strips complement nodes from
' a comprobante's XML, and passes update calls through to the import DAO.
' CreateHTMLResultBodyAdmin reads one table row per DataRow and turns Boolean check columns into
' "Si"/"No" cells. RemoveComplementosNode edits the CFDXML string of a CLS_ComprobanteInfo in
' place. In both methods, any exception is replaced by a new one whose message carries a method
' prefix, after that message is written to the console.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Objects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.GLOBAL.TYPES

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL


        ''' <summary>
        ''' CreateHTMLResultBodyAdmin
        '''       Crea una tabla en formato HTML con los resultados de la validación
        '''           y la condición del comprobante respecto al sistema.        
        ''' </summary>
        ''' <param name="Rows">Tabla TB_ModuleResults con los resultados de la validación</param>
        ''' <returns>Regresa un mensaje en formato HTML con el resultado de las validaciones.</returns>
        Public Function CreateHTMLResultBodyAdmin(ByVal Rows() As DataRow) As String

            ' When the configured serial equals this literal, NordavelLicencia is set, which adds
            ' a Receptor RFC column and drops the Registrada column in both the header and every
            ' data row.
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "LICE-ESPE-CIAL-0000" Then
                NordavelLicencia = True
            End If

            Dim ReturnValue As String = Nothing
            Dim SerieFolio As String
            Try

                Dim ResultBody As New Text.StringBuilder
                ResultBody.AppendLine("<table align=""center"" style=""border: 1px solid #000000; font-family: Arial; font-size: 10px; text-align: center; "" border=""1"">")
                ResultBody.AppendLine("<tr>")
                ' Both header layouts give 19 columns: the base list has 18, and the Nordavel
                ' layout adds Receptor RFC and drops Registrada. That is why an invalid row spans
                ' colspan=19.
                ResultBody.AppendLine("<td>No.Control</td><td>Version</td><td>Serie/Folio</td><td>Fecha</td><td>Emisor Clave</td><td>Emisor RFC</td><td>Emisor Razon Social</td>" & IIf(NordavelLicencia, "<td>Receptor RFC</td>", "") & "<td>Total</td><td> Tipo de Comprobante</td> <td> Complemento </td> <td>Estructura</td><td>Cadena</td><td>Certificado</td><td>Folios</td><td>Sello</td><td>Contenido</td><td><b>Es Valida</b></td>" & IIf(NordavelLicencia, "", "<td>Registrada</td>") & "<td>Mensajes</td>")
                ResultBody.AppendLine("</tr>")

                For Each row As DataRow In Rows
                    Dim RFC As String = row("EmisorRFC").ToString().Trim()
                    ' Captures the single word character after TipoDeComprobante=" in the raw XML.
                    ' If the attribute is absent, Groups(1).Value is an empty string and the cell
                    ' is left blank.
                    Dim TipoComprobante As String = System.Text.RegularExpressions.Regex.Match(row("CFDXMLString").ToString().Trim(), "TipoDeComprobante=""(\w)""").Groups(1).Value

                    ' A row with an empty EmisorRFC is treated as an unparseable XML and gets one
                    ' full-width cell with the file name instead of the per-check cells.
                    If (String.IsNullOrEmpty(RFC)) Then
                        ResultBody.AppendLine("<tr>")
                        ResultBody.AppendLine(String.Format("<td align=""center"" colspan=19>{0} ESTRUCTURA DEL XML INVALIDA</td>", WebUtility.HtmlEncode(row("FileName").ToString())))
                    Else
                        ResultBody.AppendLine("<tr>")

                        ' No. control
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("NUM_DOC"))) AndAlso Not (String.IsNullOrEmpty(CType(row("NUM_DOC"), String))), WebUtility.HtmlEncode(row("NUM_DOC").ToString().Trim()), "")))

                        'Version
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("Version"))) AndAlso Not (String.IsNullOrEmpty(CType(row("Version"), String))), WebUtility.HtmlEncode(row("Version").ToString().Trim()), "")))

                        ' Serie-Folio
                        SerieFolio = row("Serie").ToString().Trim() + IIf(Not (String.IsNullOrEmpty(row("Serie").ToString().Trim())) AndAlso Not (String.IsNullOrEmpty(row("Folio").ToString().Trim())), "-", "") + row("Folio").ToString().Trim()
                        ' Joins Serie and Folio with a dash only when both are non-empty: Serie
                        ' "A" and Folio "123" give "A-123", while an empty Serie with Folio "123"
                        ' gives just "123".
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(SerieFolio)))

                        ' Fecha de factura 
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("InvoiceDate").ToString().Trim())))

                        ' Emisor Clave
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("EmisorClave").ToString().Trim())))

                        ' Emisor RFC
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("EmisorRFC").ToString().Trim())))

                        ' Emisor Razon Social
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("EmisorRazonSocial").ToString().Trim())))
                        ' Must stay in step with the header's conditional Receptor RFC column, or
                        ' the cells shift under the wrong headings.
                        If NordavelLicencia Then
                            ' Receptor RFC
                            ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("ReceptorRFC").ToString().Trim())))

                        End If

                        ' Total
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", If(Not (IsDBNull(row("TotalAmount"))) AndAlso row("TotalAmount"), Double.Parse(row("TotalAmount").ToString()).ToString("c2"), "0")))

                        ' Tipo de Comprobante
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", TipoComprobante.ToString().Trim))

                        'Complemento
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", If(Not (IsDBNull(row("Complemento"))), WebUtility.HtmlEncode(row("Complemento").ToString), "NCP")))

                        ' Estructura
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("CFDStruct"))) AndAlso row("CFDStruct"), "Si", "No")))

                        ' Cadena
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("OriginalString"))) AndAlso row("OriginalString"), "Si", "No")))

                        ' Certificado
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("Certificate"))) AndAlso row("Certificate"), "Si", "No")))

                        ' Folios
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("Folios"))) AndAlso row("Folios"), "Si", "No")))

                        ' Sello
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("DigitalSeal"))) AndAlso row("DigitalSeal"), "Si", "No")))

                        ' Contenido Basico
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("BasicContent"))) AndAlso row("BasicContent"), "Si", "No")))

                        ' Es valida
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("IsValid"))) AndAlso row("IsValid"), "Si", "No")))

                        ' 'Registrada' En caso de éxito o 'No registrada' en caso de error
                        If Not NordavelLicencia Then
                            ' Registrada appears only without NordavelLicencia, mirroring the
                            ' header. Like the other flag cells, DBNull or False yields "No".
                            ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", IIf(Not (IsDBNull(row("Imported"))) AndAlso row("Imported"), "Si", "No")))
                        End If
                        ' Mensajes
                        ResultBody.AppendLine(String.Format("<td align=""center"">{0}</td>", WebUtility.HtmlEncode(row("ResultMessage").ToString().Trim())))
                    End If

                    ' Closes the row for both the invalid-structure branch and the full-detail
                    ' branch.
                    ResultBody.AppendLine("</tr>")

                Next

                ResultBody.AppendLine("</table>")
                ' On success the built HTML is returned. On failure the catch block throws, so
                ' Nothing is never returned from an exception path.
                ReturnValue = ResultBody.ToString()

            Catch pException As System.Exception
                Dim pMsg = String.Format("CLS_ImportCFDBAL.CreateHTMLResultBody: {0}", pException.Message)
                Console.WriteLine(pMsg)
                Throw New System.Exception(pMsg)
            End Try

            Return ReturnValue

        End Function


        ''' <summary>
        '''     Update.
        '''         Ejecuta el método Update del DAO de CLS_ImportCFDXMLDAO
        ''' </summary>
        ''' <returns>Regresa el número de registros afectados.</returns>
        Public Function Update() As Int32

            ' Returns the DAO's affected-record count unchanged.
            Return ImportCFDXMLDAO.Update()

        End Function


        ''' <summary>
        '''     UpdateOnly.
        '''         Ejecuta el método UpdateOnly del DAO de CLS_ImportCFDXMLDAO
        ''' </summary>
        ''' <returns>Regresa el número de registros afectados.</returns>
        Public Function UpdateOnly() As Int32

            ' Same pass-through as Update, but for the DAO's UpdateOnly operation.
            Return ImportCFDXMLDAO.UpdateOnly()

        End Function


        ''' <summary>
        '''     RemoveComplementosNode.
        ''' </summary>
        Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean

            ' Defaults to False. It becomes True only when a nomina:Nomina complement is found,
            ' and in that case the XML is left unchanged.
            Dim ReturnValue As Boolean

            Try

                If (Not ComprobanteInfo Is Nothing) AndAlso (Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML)) Then

                    Dim XmlDoc As New XmlDocument
                    ' Throws on malformed XML. The catch block then rewraps it with the method
                    ' prefix.
                    XmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                    Dim xRoot As XmlNode = XmlDoc.DocumentElement

                    If (Not xRoot Is Nothing) Then

                        Dim writer As StringWriter
                        Dim xw As XmlTextWriter

                        ' Only direct children of the root are inspected. Names are compared by
                        ' case-insensitive substring with InStr and ToUpper, including their
                        ' prefixes as written.
                        For Each XmlNode As XmlNode In xRoot.ChildNodes 'cfdi:Comprobante

                            'cfdi:Complemento
                            If InStr(XmlNode.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0 AndAlso XmlNode.HasChildNodes Then

                                ' Iterates a copied list rather than the live ChildNodes, so
                                ' RemoveChild inside the loop does not disturb the enumeration.
                                For Each XmlNodeChild As XmlNode In XmlNode.ChildNodes.Cast(Of XmlNode)().ToList() 'cfdi:Complemento

                                    'nomina:Nomina
                                    If InStr(XmlNodeChild.Name.ToString.ToUpper, "nomina:Nomina".ToUpper) > 0 Then

                                        ReturnValue = True
                                        ' Exit Try skips the serialization below, so
                                        ' ComprobanteInfo.CFDXML keeps its original text even if
                                        ' earlier siblings were already removed from the in-memory
                                        ' document.
                                        Exit Try

                                    ElseIf InStr(XmlNodeChild.Name.ToString.ToUpper, "tfd:TimbreFiscalDigital".ToUpper) > 0 _
                                        Or InStr(XmlNodeChild.Name.ToString.ToUpper, "TimbreFiscalDigital".ToUpper) > 0 Then

                                    Else

                                        ' Every complement other than the timbre is dropped. For
                                        ' example, a Complemento holding tfd:TimbreFiscalDigital
                                        ' and a pagos node ends up holding only the timbre. The
                                        ' timbre test without a prefix also keeps a timbre written
                                        ' with any other prefix.
                                        XmlNode.RemoveChild(XmlNodeChild)

                                    End If

                                Next

                            End If

                            'cfdi:Conceptos
                            If InStr(XmlNode.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0 AndAlso XmlNode.HasChildNodes Then

                                ' Inside each cfdi:Concepto, any cfdi:ComplementoConcepto child is
                                ' removed, while the Concepto itself is kept.
                                For Each XmlNodeChild As XmlNode In XmlNode.ChildNodes 'cfdi:Conceptos

                                    'cfdi:Concepto
                                    If InStr(XmlNodeChild.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0 Then

                                        'cfdi:ComplementoConcepto
                                        For Each XmlNodeChildChild As XmlNode In XmlNodeChild.ChildNodes 'cfdi:Concepto

                                            If InStr(XmlNodeChildChild.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0 Then
                                                XmlNodeChild.RemoveChild(XmlNodeChildChild)
                                            End If

                                        Next

                                    End If

                                Next

                            End If

                        Next

                        ' Serializes the edited document back into the caller's object. Because
                        ' the parameter is ByRef and the property is assigned, the change is
                        ' visible to the caller.
                        writer = New StringWriter
                        xw = New XmlTextWriter(writer)
                        XmlDoc.WriteTo(xw)
                        ComprobanteInfo.CFDXML = writer.ToString()

                    Else

                        ' Reached only when LoadXml produced a document without a root element.
                        Throw New System.Exception("El XML no es válido.")

                    End If

                Else

                    ' A missing ComprobanteInfo or an empty CFDXML is rejected before any parsing.
                    Throw New System.Exception("No recibí todos los parámetros para ejecutar esta función.")

                End If

            Catch pException As System.Exception
                ' The message prefix names CLS_AddendaBAL.DeleteAddendaNodeFromCFD rather than
                ' this method, so callers or logs that match on it see that text.
                Dim pMsg = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", pException.Message)
                Console.WriteLine(pMsg)
                Throw New System.Exception(pMsg)
            End Try

            ' Returns False after a normal strip-and-save, and True when a nomina complement
            ' stopped processing early.
            Return ReturnValue

        End Function

    End Class
End Namespace
