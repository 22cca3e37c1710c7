' Prunes the complement sections of a CFDI held as an XML string in CLS_ComprobanteInfo.CFDXML,
' and reads the stamp UUID from a CFDI file. ConservarPagos and RemoveComplementosNode work the
' same way. Each parses the string and walks the root's children. It drops unwanted children of
' the Complemento node and every ComplementoConcepto inside each concept, then serializes the
' document back into CFDXML, unless it first meets the complement it looks for. GetUUID runs
' addenda removal and RemoveComplementosNode on a file's text, then takes the UUID from a
' TimbreFiscalDigital table, turning errors into Nothing.
Imports System.IO
Imports System.Linq
Imports System.Xml
Imports System.Xml.Serialization

Imports MinetraCore.TiposTools
Imports MinetraCore.Xml
Imports MinetraCore.CmnTools

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace Business

    Partial Public Class CLS_IoXMLBAL

#Region " Métodos "

        ''' <summary>
        ''' Returns True as soon as the Complemento node holds a payment complement. Otherwise it
        ''' strips all other complements and the concept-level complements, rewrites CFDXML and
        ''' returns False. Null input or an empty CFDXML throws.
        ''' </summary>
        Public Function ConservarPagos(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            ' Starts as False, which is what the method returns when no payment node is found.
            Dim _Resultado As Boolean
            Try

                If Not ComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then


                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.LoadXml(ComprobanteInfo.CFDXML)

                    Dim parentNode As XmlNode = xmlDoc.DocumentElement
                    If Not parentNode Is Nothing Then
                        For Each mainNode As XmlNode In parentNode.ChildNodes

                            ' Names are upper-cased and tested with InStr, which returns a 1-based
                            ' position or 0, so a match means the text appears anywhere in the
                            ' qualified name.
                            If (InStr(mainNode.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0) AndAlso (mainNode.HasChildNodes) Then
                                ' Children are copied to a list first because the loop removes
                                ' nodes from mainNode while iterating.
                                For Each childNode As XmlNode In mainNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' Substring matching also catches the container element. For
                                    ' "pago20:Pagos", "PAGO20:PAGOS" contains "PAGO20:PAGO" at
                                    ' position 1, so InStr gives 1 and the method returns True.
                                    If (InStr(childNode.Name.ToString.ToUpper, "pago10:Pago".ToUpper) > 0) Or (InStr(childNode.Name.ToString.ToUpper, "pagos10:Pago".ToUpper) > 0) Then
                                        ' Returning here skips the serialization below, so
                                        ' complements already removed in this loop are discarded
                                        ' and CFDXML keeps its original text.
                                        _Resultado = True
                                        Return _Resultado
                                    ElseIf (InStr(childNode.Name.ToString.ToUpper, "pago20:Pago".ToUpper) > 0) Or (InStr(childNode.Name.ToString.ToUpper, "pagos20:Pago".ToUpper) > 0) Then
                                        _Resultado = True
                                        Return _Resultado
                                    Else
                                        ' Every non-payment complement is removed here, including
                                        ' a TimbreFiscalDigital.
                                        mainNode.RemoveChild(childNode)
                                    End If
                                Next
                            End If

                            ' Second check on the same root child: inside each cfdi:Concepto,
                            ' ComplementoConcepto children are removed.
                            If (InStr(mainNode.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0) AndAlso (mainNode.HasChildNodes) Then
                                For Each childNode As XmlNode In mainNode.ChildNodes
                                    If (InStr(childNode.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0) Then
                                        For Each childNode2 As XmlNode In childNode.ChildNodes
                                            If (InStr(childNode2.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0) Then
                                                childNode.RemoveChild(childNode2)

                                            End If
                                        Next
                                    End If
                                Next
                            End If

                        Next
                    Else
                        Throw New Exception("El XML no es válido.")
                    End If

                    ' The pruned document is written to a string that replaces CFDXML, so the
                    ' caller sees the change through the object it passed.
                    Dim sw As New StringWriter()
                    Dim writer As New XmlTextWriter(sw)
                    xmlDoc.WriteTo(writer)
                    ComprobanteInfo.CFDXML = sw.ToString()
                Else
                    Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If

            Catch ex As Exception
                ' Any failure, including malformed XML in LoadXml, is printed to the console and
                ' rethrown as a new Exception with a fixed prefix; the original exception is not
                ' attached.
                Dim mensaje As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

            Return _Resultado
        End Function
        ''' <summary>
        ''' Same walk as ConservarPagos, but for payroll. It returns True, leaving CFDXML untouched,
        ''' when a Nomina complement exists. Otherwise it keeps the stamp, removes other complements
        ''' and all ComplementoConcepto nodes, and writes the result back.
        ''' </summary>
        Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Dim _Resultado As Boolean
            Try

                If Not ComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then


                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.LoadXml(ComprobanteInfo.CFDXML)

                    Dim parentNode As XmlNode = xmlDoc.DocumentElement
                    If Not parentNode Is Nothing Then
                        For Each mainNode As XmlNode In parentNode.ChildNodes

                            If (InStr(mainNode.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0) AndAlso (mainNode.HasChildNodes) Then
                                For Each childNode As XmlNode In mainNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' Both payroll names are tested because neither upper-cased
                                    ' form contains the other.
                                    If (InStr(childNode.Name.ToString.ToUpper, "nomina:Nomina".ToUpper) > 0 Or (InStr(childNode.Name.ToString.ToUpper, "nomina12:Nomina".ToUpper) > 0)) Then
                                        _Resultado = True
                                        Return _Resultado
                                    ElseIf ((InStr(childNode.Name.ToString.ToUpper, "tfd:TimbreFiscalDigital".ToUpper) > 0) Or (InStr(childNode.Name.ToString.ToUpper, "TimbreFiscalDigital".ToUpper) > 0)) Then

                                    Else
                                        mainNode.RemoveChild(childNode)
                                    End If
                                Next
                            End If

                            If (InStr(mainNode.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0) AndAlso (mainNode.HasChildNodes) Then
                                For Each childNode As XmlNode In mainNode.ChildNodes
                                    If (InStr(childNode.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0) Then
                                        For Each childNode2 As XmlNode In childNode.ChildNodes
                                            ' The unprefixed name likewise matches
                                            ' ComplementoConcepto under any prefix.
                                            If (InStr(childNode2.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0) Or (InStr(childNode2.Name.ToString.ToUpper, "ComplementoConcepto".ToUpper) > 0) Then
                                                childNode.RemoveChild(childNode2)

                                            End If
                                        Next
                                    End If
                                Next
                            End If

                        Next
                    Else
                        Throw New Exception("El XML no es válido.")
                    End If

                    Dim sw As New StringWriter()
                    Dim writer As New XmlTextWriter(sw)
                    xmlDoc.WriteTo(writer)
                    ComprobanteInfo.CFDXML = sw.ToString()
                Else
                    Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

            Return _Resultado
        End Function

        ''' <summary>
        ''' Returns the stamp UUID of the CFDI file at FilePath, or Nothing when reading, pruning,
        ''' parsing or the stamp lookup fails; exceptions rethrown by the pruning methods are caught
        ''' here too.
        ''' </summary>
        Public Overridable Function GetUUID(ByVal FilePath As String) As String
            Dim UUID As String = String.Empty
            Try
                Dim _ComprobanteInfo As CLS_ComprobanteInfo = New CLS_ComprobanteInfo

                ' The sequences "Ã¼" and "Ãœ" in the file text are replaced by ü and Ü before any
                ' parsing.
                _ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

                Dim addendaBal As BusinessLayer.CLS_AddendaBAL = New BusinessLayer.CLS_AddendaBAL
                addendaBal.RemoveAddendaNode(_ComprobanteInfo)

                Dim IoXMLBAL As New Business.CLS_IoXMLBAL
                ' Its return value is not checked, so a payroll CFDI continues with its text
                ' unpruned.
                IoXMLBAL.RemoveComplementosNode(_ComprobanteInfo)

                ' Reading the cleaned text into a DataSet throws when it is not readable XML,
                ' which the Catch turns into Nothing.
                Dim r As New StringReader(_ComprobanteInfo.CFDXML)
                Dim ds As New DataSet
                ds.ReadXml(r)

                If Not Me.IsValid(FilePath) Then Return Nothing

                ' Loads the original file from disk, not the cleaned string; malformed XML throws
                ' here.
                Dim xDoc As XDocument = XDocument.Load(FilePath)

                If xDoc IsNot Nothing Then
                    ' The UUID is the "UUID" column of the first row of ActualDataSet's
                    ' TimbreFiscalDigital table; without that table the method throws, which also
                    ' ends as Nothing.
                    If Me.ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                        UUID = CType(Me.ActualDataSet.Tables("TimbreFiscalDigital")(0).Item("UUID"), String)
                    Else
                        Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                    End If
                End If
            Catch ex As Exception
                ' Every error, including the missing-stamp exception, is reported to the caller
                ' only as Nothing.
                Return Nothing
            End Try
            Return UUID
        End Function

#End Region
    End Class


End Namespace
