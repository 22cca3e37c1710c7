' 008's one-argument InsertCCartaPorteByEDI and DeleteEmptyAttributes (called by 017/018), ported onto 010's class.
Imports System.Xml
Imports System.Xml.Linq
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace BusinessLayer
    Partial Public Class CLS_EDICartaPorte_BAL
        ''' <summary>
        ''' Loads the XML from whatever path or URI XmlDocument.Load accepts, then takes the same
        ''' route as the XmlDocument overload; a load or parse error is wrapped with this method's
        ''' name.
        ''' </summary>
        Public Function InsertCCartaPorteByEDI(EDICPXMLPath As String) As CLS_EDICartaPorte_Info
            Try
                Dim EDICPXML As New XmlDocument
                EDICPXML.Load(EDICPXMLPath)

                Return InsertCCartaPorteByEDI(EDICPXML)
            Catch ex As Exception
                Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
            End Try

        End Function

        Public Function InsertCCartaPorteByEDI(EDICPXML As XmlDocument) As CLS_EDICartaPorte_Info
            Try
                ' Empty attributes are removed first, so the conversion sees absent attributes
                ' instead of empty ones; the caller's document itself is changed.
                Dim EDICPXMLClear = DeleteEmptyAttributes(EDICPXML)
                ' 010's conversion and save; a new operation entity: saved unlinked, linked later by SetCartaPorteOperacionId.
                Return InsertCCartaPorteByEDI(XDocument.Parse(EDICPXMLClear.OuterXml, LoadOptions.PreserveWhitespace), New CLS_OperacionInfo())

            Catch ex As Exception
                Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
            End Try

        End Function

        ''' <summary>
        ''' Removes attributes whose value is exactly the empty string from the first element named
        ''' BookName and from every UbicacionParada, Mercancia, MercanciaUbicacion, seguros,
        ''' DatoContacto and TipoFigura element. It works on the document passed in, and attributes
        ''' holding only spaces are kept.
        ''' </summary>
        Public Shared Function DeleteEmptyAttributes(xdoc As Xml.XmlDocument) As Xml.XmlDocument
            Try
                Dim BookNamesNodeList As XmlNodeList
                'DeleteEmpty BookName
                BookNamesNodeList = xdoc.GetElementsByTagName(BookName)
                ' Only the first element carrying the book's name is cleaned; later elements with
                ' the same tag stay as they are.
                Dim MainBookName As XmlNode = BookNamesNodeList.Item(0)
                If Not (MainBookName Is Nothing) Then
                    Dim countMainBook As Integer = MainBookName.Attributes.Count
                    ' The upper bound is fixed when the loop starts, but each removal shifts later
                    ' attributes down, so the loop lowers i to read the same position again.
                    For i As Integer = 1 To countMainBook
                        'Os recorremos
                        Dim attrMainBook As XmlAttribute = MainBookName.Attributes.Item(i - 1)
                        If Not attrMainBook Is Nothing Then
                            If attrMainBook.Value = "" Then
                                MainBookName.Attributes.RemoveNamedItem(attrMainBook.Name)
                                ' Worked example with a="", b="x", c="" (count 3). At i=1, a is
                                ' removed and i drops to 0, so the next pass at i=1 reads b. At
                                ' i=2, c is removed and i becomes 1, which equals the one
                                ' attribute left, so the loop exits.
                                i -= 1
                            End If
                        End If
                        ' Stops once i reaches the number of attributes still present, since each
                        ' of them has then been read.
                        If i = MainBookName.Attributes.Count Then Exit For
                    Next
                End If
                'DeleteEmpty UbicacionParada
                BookNamesNodeList = xdoc.GetElementsByTagName("UbicacionParada")
                ' Only attributes change inside this loop, never elements, so the list of
                ' UbicacionParada elements stays the same while it is walked.
                For Each UbicParada As XmlNode In BookNamesNodeList
                    Dim count As Integer = UbicParada.Attributes.Count
                    ' There is no early exit here; once removals shorten the collection, Item
                    ' returns Nothing for positions past the end, and the null check skips them.
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = UbicParada.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr.Value = "" Then
                                UbicParada.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                    Next
                Next
                'DeleteEmpty Mercancia
                BookNamesNodeList = xdoc.GetElementsByTagName("Mercancia")
                ' Same pattern as the book element, including the early exit.
                For Each node As XmlNode In BookNamesNodeList
                    Dim count As Integer = node.Attributes.Count
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr.Value = "" Then
                                node.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                        If i = node.Attributes.Count Then Exit For
                    Next
                Next
                'DeleteEmpty MercanciaUbicacion
                BookNamesNodeList = xdoc.GetElementsByTagName("MercanciaUbicacion")
                For Each node As XmlNode In BookNamesNodeList
                    Dim count As Integer = node.Attributes.Count
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr?.Value = "" Then
                                node.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                        If i = node.Attributes.Count Then Exit For
                    Next
                Next

                'DeleteEmpty seguros
                BookNamesNodeList = xdoc.GetElementsByTagName("seguros")
                ' GetElementsByTagName is case-sensitive, so only the lower-case tag seguros
                ' matches.
                For Each node As XmlNode In BookNamesNodeList
                    Dim count As Integer = node.Attributes.Count
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr.Value = "" Then
                                node.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                        If i = node.Attributes.Count Then Exit For
                    Next
                Next

                'DeleteEmpty Datos Contacto
                BookNamesNodeList = xdoc.GetElementsByTagName("DatoContacto")
                For Each node As XmlNode In BookNamesNodeList
                    Dim count As Integer = node.Attributes.Count
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr.Value = "" Then
                                node.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                        If i = node.Attributes.Count Then Exit For
                    Next
                Next
                'DeleteEmpty FiguraTransporte
                BookNamesNodeList = xdoc.GetElementsByTagName("TipoFigura")
                ' Cleans the elements whose tag is TipoFigura.
                For Each node As XmlNode In BookNamesNodeList
                    Dim count As Integer = node.Attributes.Count
                    For i As Integer = 1 To count
                        'Os recorremos
                        Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                        If Not attr Is Nothing Then
                            If attr.Value = "" Then
                                node.Attributes.RemoveNamedItem(attr.Name)
                                i -= 1
                            End If
                        End If
                        If i = node.Attributes.Count Then Exit For
                    Next
                Next
                ' Returns the same document object it was given, now changed.
                Return xdoc
            Catch ex As Exception
                ' Adds the method name to the message and keeps the original exception as the
                ' inner one.
                Throw New Exception(String.Format("DeleteEmptyAttributes: {0}", ex.Message), ex)
            End Try
        End Function
    End Class
End Namespace
