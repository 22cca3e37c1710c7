' Prunes a CFDI XML string held in CLS_ComprobanteInfo.CFDXML and reads the stamp UUID from an XML
' file. ConservarPagos and RemoveComplementosNode share one walk. Each parses CFDXML into an
' XmlDocument, prunes the children of the Complemento element and the ComplementoConcepto nodes
' under each Concepto, then writes the document back into CFDXML. Each returns True early, leaving
' CFDXML as received, when it meets the complement it preserves. Element names are matched by
' substring on uppercased qualified names. GetUUID removes the addenda and then calls
' RemoveComplementosNode on the file text before returning a UUID, or Nothing on any failure.
Imports System.Data
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports Comprobante = LORVAVEX.MINETRA.CFD.DAL.V40.Comprobante


Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CFDlibSerializer
Imports System.Linq


Namespace Business

    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Returns True at the first pago10:Pago or pagos10:Pago child under Complemento. Removals
        ''' made before that point live only in the discarded XmlDocument, so CFDXML keeps its input
        ''' text. Otherwise every other Complemento child and ComplementoConcepto is removed, CFDXML
        ''' is rewritten, and the function ends with no Return, which yields False.
        ''' </summary>
        Public Function ConservarPagos(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                    Dim XmlDoc As New XmlDocument
                    ' LoadXml throws on malformed text, and the catch below reports that error
                    ' with the prefixed message.
                    XmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                    Dim rootNode As XmlNode = XmlDoc.DocumentElement
                    If Not rootNode Is Nothing Then
                        For Each nodeLevel1 As XmlNode In rootNode.ChildNodes
                            ' Both the prefix and the name must appear, so an unprefixed
                            ' Complemento element does not match "CFDI:COMPLEMENTO".
                            If InStr(nodeLevel1.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0 AndAlso nodeLevel1.HasChildNodes Then
                                ' ToList takes a snapshot of the children, so RemoveChild inside
                                ' the loop does not change the sequence being walked. A Pago
                                ' placed after other complements is found only after those earlier
                                ' siblings have been removed.
                                For Each nodeLevel2 As XmlNode In nodeLevel1.ChildNodes.Cast(Of XmlNode)().ToList()
                                    If InStr(nodeLevel2.Name.ToString.ToUpper, "pago10:Pago".ToUpper) > 0 Or InStr(nodeLevel2.Name.ToString.ToUpper, "pagos10:Pago".ToUpper) > 0 Then
                                        Return True
                                    Else
                                        nodeLevel1.RemoveChild(nodeLevel2)
                                    End If
                                Next
                            End If
                            If InStr(nodeLevel1.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0 AndAlso nodeLevel1.HasChildNodes Then
                                For Each nodeLevel2 As XmlNode In nodeLevel1.ChildNodes
                                    If InStr(nodeLevel2.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0 Then
                                        For Each nodeLevel3 As XmlNode In nodeLevel2.ChildNodes
                                            If InStr(nodeLevel3.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0 Then
                                                nodeLevel2.RemoveChild(nodeLevel3)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Throw New System.Exception("El XML no es válido.")
                    End If
                    ' The pruned document is written through a StringWriter and replaces CFDXML.
                    ' This is the only place the caller's object changes.
                    Dim stringWriter = New StringWriter()
                    Dim xmlTextWriter = New XmlTextWriter(stringWriter)
                    XmlDoc.WriteTo(xmlTextWriter)
                    ComprobanteInfo.CFDXML = stringWriter.ToString()
                Else
                    Throw New System.Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every failure, including the parameter and root checks above, is rethrown as a
                ' plain Exception with a fixed prefix. The original exception is not attached as
                ' an inner exception.
                Dim msg As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Uses the same walk as ConservarPagos with a different kept set. It returns True at the
        ''' first nomina:Nomina or nomina12:Nomina child, leaving CFDXML unchanged.
        ''' TimbreFiscalDigital children are skipped so the stamp survives. Every other Complemento
        ''' child is removed, along with any ComplementoConcepto under a Concepto, and the method
        ''' then rewrites CFDXML and returns False.
        ''' </summary>
        Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                    Dim XmlDoc As New XmlDocument
                    XmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                    Dim rootNode As XmlNode = XmlDoc.DocumentElement
                    If Not rootNode Is Nothing Then
                        For Each nodeLevel1 As XmlNode In rootNode.ChildNodes
                            If InStr(nodeLevel1.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0 AndAlso nodeLevel1.HasChildNodes Then
                                For Each nodeLevel2 As XmlNode In nodeLevel1.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' The first InStr has no > 0, but its position is nonzero on a
                                    ' match, so the Or result is nonzero and the branch is taken.
                                    ' When neither name is present, the result is 0.
                                    If InStr(nodeLevel2.Name.ToString.ToUpper, "nomina:Nomina".ToUpper) Or InStr(nodeLevel2.Name.ToString.ToUpper, "nomina12:Nomina".ToUpper) > 0 Then
                                        Return True
                                    ElseIf InStr(nodeLevel2.Name.ToString.ToUpper, "tfd:TimbreFiscalDigital".ToUpper) > 0 Or InStr(nodeLevel2.Name.ToString.ToUpper, "TimbreFiscalDigital".ToUpper) > 0 Then
                                    Else
                                        ' Reached only for children that are neither Nomina nor
                                        ' TimbreFiscalDigital. For example, a Pagos complement
                                        ' beside the stamp is dropped.
                                        nodeLevel1.RemoveChild(nodeLevel2)
                                    End If
                                Next
                            End If
                            If InStr(nodeLevel1.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0 AndAlso nodeLevel1.HasChildNodes Then
                                For Each nodeLevel2 As XmlNode In nodeLevel1.ChildNodes
                                    If InStr(nodeLevel2.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0 Then
                                        For Each nodeLevel3 As XmlNode In nodeLevel2.ChildNodes
                                            ' The unprefixed test also catches ComplementoConcepto
                                            ' under any prefix, which the cfdi: test alone would
                                            ' miss.
                                            If InStr(nodeLevel3.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0 Or InStr(nodeLevel3.Name.ToString.ToUpper, "ComplementoConcepto".ToUpper) > 0 Then
                                                nodeLevel2.RemoveChild(nodeLevel3)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Throw New System.Exception("El XML no es válido.")
                    End If
                    Dim stringWriter = New StringWriter()
                    Dim xmlTextWriter = New XmlTextWriter(stringWriter)
                    XmlDoc.WriteTo(xmlTextWriter)
                    ComprobanteInfo.CFDXML = stringWriter.ToString()
                Else
                    Throw New System.Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>Devuelve el UUID del Timbre Fiscal Digital</summary>
        Public Overridable Function GetUUID(ByVal FilePath As String) As String
            ' Stays empty only if the stamp branch below is skipped. Every error path returns
            ' Nothing instead.
            Dim UUID As String = String.Empty
            Try
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ' Replaces the two-character sequences that a UTF-8 ü or Ü becomes when read as a
                ' single-byte encoding, so the text carries the proper letters before parsing.
                ComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
                Dim _addendaBAL As New CLS_AddendaBAL
                _addendaBAL.RemoveAddendaNode(ComprobanteInfo)
                Dim _ioxmlbal As New CLS_IoXMLBAL
                ' The True/False result is ignored, so a Nomina receipt continues with its
                ' complements unpruned.
                _ioxmlbal.RemoveComplementosNode(ComprobanteInfo)
                Dim stringFromString As New IO.StringReader(ComprobanteInfo.CFDXML)
                Dim dsFromString As New DataSet
                ' ReadXml maps the pruned XML into tables and throws on malformed text, which the
                ' catch turns into Nothing.
                dsFromString.ReadXml(stringFromString)
                ' IsValid and the XDocument load below both work on the file on disk, not on the
                ' pruned text.
                If Not IsValid(FilePath) Then
                    Return Nothing
                End If
                Dim tb As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(FilePath)

                If Not tb Is Nothing Then
                    ' The UUID comes from the UUID column of the first row in ActualDataSet's
                    ' TimbreFiscalDigital table. With no rows, ElementAtOrDefault yields Nothing
                    ' and the Item call throws, which also ends in Nothing.
                    If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                        UUID = CStr(ActualDataSet.Tables("TimbreFiscalDigital").AsEnumerable().ElementAtOrDefault(0).Item("UUID"))
                    Else
                        Throw New System.Exception("El XML no tiene Timbre Fiscal Digital")
                    End If
                End If
            Catch ex As Exception
                ' Swallows every exception, including the missing-stamp one above, so callers get
                ' Nothing alike for an unreadable file, an invalid file or a missing stamp.
                Return Nothing
            End Try
            Return UUID
        End Function

    End Class
End Namespace
