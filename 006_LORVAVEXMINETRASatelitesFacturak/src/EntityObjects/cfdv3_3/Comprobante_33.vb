' Maps four small types to XML through XmlSerializer, all in one shared namespace: one holds a
' single Numero attribute, one gathers arbitrary child elements, one carries text and decimal
' attributes plus a list of the fourth type, and the fourth holds a single NumeroPedimento
' attribute. Each class repeats the same helper set. A lazily built serializer is cached in a
' shared field. Serialize turns the instance into a string by way of a memory stream, and
' Deserialize parses a string back. SaveToFile and LoadFromFile wrap the file system around those
' two. The overloads chain downward: the Boolean forms catch whatever the throwing forms raise,
' and UTF-8 fills in wherever no encoding is passed.
Namespace EntityObjects.cfdv3_3

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoCuentaPredial

        ''' <summary>
        ''' Backing store for the Numero attribute. Nothing leaves the attribute out of the written
        ''' XML, and it stays Nothing after reading XML that lacks the attribute.
        ''' </summary>
        Private numeroField As String

        ''' <summary>
        ''' Per-class cache of the serializer, shared by every instance and filled on first use by
        ''' the Serializer property below, so later calls reuse one object instead of constructing a
        ''' new one.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(value As String)
                Me.numeroField = value
            End Set
        End Property

        ''' <summary>
        ''' Every Serialize, Deserialize, SaveToFile and LoadFromFile path in this class reaches the
        ''' serializer through this property rather than through the field directly.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' The Nothing test runs on each access, but only the first call constructs; every
                ' later call returns the cached object built for exactly this type.
                If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Comprobante object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As Text.Encoding) As String

            ' Both variables are declared outside the Try so the Finally block can dispose
            ' whichever ones were actually created before an exception.
            Dim sr As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Try

                ' Output goes to memory first because the XmlWriter produces bytes in the chosen
                ' encoding; the string result comes from reading those bytes back.
                ms = New IO.MemoryStream
                Dim writerSettings As New System.Xml.XmlWriterSettings()
                ' The encoding controls the bytes written and the name in the XML declaration. For
                ' example, UTF-8 gives a declaration naming utf-8 and a byte order mark at the
                ' start of the stream.
                writerSettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)
                ' The root element is named after the class because no root attribute is declared.
                ' Numero becomes an attribute on it and is omitted when Numero is Nothing.
                Serializer.Serialize(writer, Me)

                ' Rewinds to the start. After serializing, the position sits at the end of the
                ' written bytes, so reading from there would return an empty string.
                ms.Seek(0, IO.SeekOrigin.Begin)

                ' StreamReader looks for a byte order mark, uses it to choose the decoding and
                ' drops it, so the returned string begins at the XML declaration.
                sr = New IO.StreamReader(ms)
                Return sr.ReadToEnd

            Finally
                ' Disposing the reader also closes the memory stream beneath it, so the second
                ' Dispose on ms has no further effect.
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Fixes UTF-8. Because it calls the Overridable encoding overload, a subclass that
        ''' overrides that overload changes this one too.
        ''' </summary>
        Public Overridable Function Serialize() As String

            Return Serialize(System.Text.Encoding.UTF8)

        End Function
        ''' <summary>
        ''' Deserializes workflow markup into an Comprobante object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            ' Both outputs are cleared first so a caller reusing variables never sees a stale
            ' object or error after a failed call.
            exception = Nothing
            obj = Nothing
            Try
                ' Any exception from the single-argument overload, such as malformed XML or a null
                ' string, lands in the Catch below instead of reaching the caller.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                ' Returns the failure through the ByRef parameter. obj stays Nothing on this path
                ' because the assignment above never completed.
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Drops the error details, so the caller learns only success or failure from the Boolean.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing form that the other Deserialize overloads build on. A null xml makes the
        ''' StringReader constructor throw ArgumentNullException, and unparsable or mismatched XML
        ''' surfaces as InvalidOperationException from the serializer.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
            Dim sr As IO.StringReader = Nothing
            Try
                sr = New IO.StringReader(xml)
                ' DirectCast is enough here because this serializer was built for exactly this
                ' type, so a successful read yields one of these objects.
                Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoCuentaPredial)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding, ByRef exception As Exception) As Boolean
            ' Cleared up front so a True result always pairs with a Nothing exception.
            exception = Nothing
            Try
                ' Delegates to the throwing Sub overload. Any I/O or serialization error becomes a
                ' False result with the exception passed back.
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Defaults the encoding to UTF-8 and keeps the exception-reporting behavior of the
        ''' overload above.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' Throwing form with UTF-8 as the default. Errors such as a missing directory or
            ' denied access propagate to the caller.
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)

        End Sub

        ''' <summary>
        ''' Does the actual file work for every SaveToFile overload: it serializes to a string
        ''' first, then writes that string out.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serializing before the file is opened means a serialization error leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize(encoding)
                ' False for append means an existing file is overwritten from the start. The
                ' writer's own encoding is fixed to UTF-8; the encoding argument only shapes the
                ' string produced by Serialize.
                streamWriter = New IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                ' WriteLine adds a line break after the closing tag, so the file ends with a
                ' newline that the serialized string itself does not contain.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text to the file. The Dispose in Finally only matters when an
                ' exception skipped this Close.
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an Comprobante object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            ' Resets both outputs before trying, so on failure obj is Nothing and exception holds
            ' what went wrong.
            exception = Nothing
            obj = Nothing
            Try
                ' Exceptions from opening, reading or parsing the file are all caught here and
                ' reported through the Boolean.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            ' Supplies UTF-8 as the decoding and forwards to the four-argument form.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            ' Hides the exception; only the Boolean reports whether loading worked.
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
            ' Throwing form with UTF-8 decoding. Errors from opening, reading or parsing propagate
            ' unchanged.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Reads the whole file into a string and hands it to Deserialize, so parsing a file and
        ''' parsing a string share one path.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoCuentaPredial
            Dim fs As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Try
                ' Open mode requires the file to exist and raises FileNotFoundException otherwise.
                ' Read access guarantees the file is not modified.
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The given encoding acts as a fallback: this StreamReader constructor still
                ' honors a byte order mark if the file begins with one.
                sr = New IO.StreamReader(fs, encoding)
                Dim xmlString As String = sr.ReadToEnd
                ' Both streams are closed as soon as the text is in memory, so the file handle is
                ' released before parsing begins and a parse error does not hold the file open.
                sr.Close()

                fs.Close()

                Return Deserialize(xmlString)
            Finally
                ' Cleanup for paths where an exception skipped the Close calls. Disposing an
                ' already closed stream has no further effect.
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoComplementoConcepto
        ''' <summary>
        ''' Holds every child element that no other member maps. This class has no other mapped
        ''' members, so that means all child elements of the container.
        ''' </summary>
        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' Serializer cache for this class alone. Each class keeps its own because each serializer
        ''' is built for one type.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            ' The list is created here so callers can add elements straight away, and so a read
            ' with no children still leaves an empty list rather than Nothing.
            Me.anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)
        End Sub

        '''<remarks/>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)> _
          Public Property Any() As System.Collections.Generic.List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(value As System.Collections.Generic.List(Of System.Xml.XmlElement))
                ' Replacing the list swaps the whole collection. The serializer writes each
                ' element in it, in list order, and writes no children for an empty list.
                Me.anyField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Built for this type, so any child content is read through the XmlAnyElement
                ' mapping on Any.
                If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Comprobante object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As Text.Encoding) As String

            ' Same in-memory round trip as the other Serialize methods, with this class's
            ' serializer as the only difference.
            Dim sr As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Try

                ms = New IO.MemoryStream
                Dim writerSettings As New System.Xml.XmlWriterSettings()
                writerSettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)
                ' Each XmlElement in Any is written as a child of the root element, keeping its
                ' own name, namespace and attributes.
                Serializer.Serialize(writer, Me)

                ' The position must go back to zero before the just-written bytes can be read.
                ms.Seek(0, IO.SeekOrigin.Begin)

                sr = New IO.StreamReader(ms)
                Return sr.ReadToEnd

            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try

        End Function

        Public Overridable Function Serialize() As String

            ' UTF-8 default; routed through the Overridable overload so subclasses see one entry
            ' point.
            Return Serialize(System.Text.Encoding.UTF8)

        End Function
        ''' <summary>
        ''' Deserializes workflow markup into an Comprobante object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            ' Outputs are reset first, matching the other Boolean forms.
            exception = Nothing
            obj = Nothing
            Try
                ' For XML with no child elements, the result has an empty Any list.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As Exception = Nothing
            ' The exception is discarded; only the Boolean result remains.
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoComplementoConcepto
            Dim sr As IO.StringReader = Nothing
            Try
                sr = New IO.StringReader(xml)
                ' Child elements of any name or namespace are accepted into Any, so only malformed
                ' XML or a root element that does not match this type causes a failure.
                Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding, ByRef exception As Exception) As Boolean
            ' Cleared first so the Boolean and the exception always agree.
            exception = Nothing
            Try
                ' Errors from the throwing overload are turned into a False return.
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' Fills in UTF-8 for callers that want the error reported rather than thrown.
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' Throwing form; failures reach the caller directly.
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)

        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialization happens before the file is touched, so a failure here leaves the
                ' target file as it was.
                Dim xmlString As String = Serialize(encoding)
                ' Overwrites any existing file, writing UTF-8 text.
                streamWriter = New IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                streamWriter.WriteLine(xmlString)
                ' The explicit Close pushes the buffered text to disk on the normal path.
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an Comprobante object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            ' Both outputs are cleared before the attempt.
            exception = Nothing
            obj = Nothing
            Try
                ' Any failure from the throwing overload is captured and reported as False.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            ' UTF-8 is the assumed file encoding for this overload.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As Exception = Nothing
            ' Discards the exception and returns only success or failure.
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoComplementoConcepto
            ' Throwing form with UTF-8 decoding.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoComplementoConcepto
            Dim fs As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Try
                ' Fails with FileNotFoundException when the path does not exist; the file is
                ' opened for reading only.
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New IO.StreamReader(fs, encoding)
                Dim xmlString As String = sr.ReadToEnd
                ' The reader and file are closed before parsing so the handle is free even if
                ' Deserialize throws.
                sr.Close()

                fs.Close()

                ' Parsing goes through the string Deserialize, so errors surface the same way as
                ' for direct string input.
                Return Deserialize(xmlString)
            Finally
                ' Runs only to release streams left open when an exception skipped the Close calls
                ' above.
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoParte
        ''' <summary>
        ''' Written as repeated InformacionAduanera elements directly under this element, with no
        ''' wrapping element. Order 0 places them before any other mapped child elements.
        ''' </summary>
        Private informacionAduaneraField As System.Collections.Generic.List(Of ComprobanteConceptoParteInformacionAduanera)
        ''' <summary>
        ''' Text attributes such as this one are simply left out of the XML while their value is
        ''' Nothing.
        ''' </summary>
        Private claveProdServField As String
        Private noIdentificacionField As String
        ''' <summary>
        ''' Cantidad has no Specified flag, so it is always written, even as 0 when never set.
        ''' </summary>
        Private cantidadField As Decimal
        Private unidadField As String
        Private descripcionField As String
        ''' <summary>
        ''' ValorUnitario and Importe each pair with a Specified flag, and the flag, not the value,
        ''' decides whether the attribute appears.
        ''' </summary>
        Private valorUnitarioField As Decimal
        ''' <summary>
        ''' Defaults to False, so ValorUnitario stays out of the XML until this is set True. Reading
        ''' XML that carries the attribute sets it True.
        ''' </summary>
        Private valorUnitarioFieldSpecified As Boolean
        Private importeField As Decimal
        ''' <summary>
        ''' Same pairing for Importe: False by default, and set True by the serializer when the
        ''' attribute is present in the input.
        ''' </summary>
        Private importeFieldSpecified As Boolean

        ''' <summary>
        ''' This cache covers the nested customs entries as well, since the serializer for this type
        ''' maps the whole tree beneath it.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            ' Created here so entries can be added immediately; an empty list produces no child
            ' elements.
            Me.informacionAduaneraField = New System.Collections.Generic.List(Of ComprobanteConceptoParteInformacionAduanera)
        End Sub

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera", Order:=0)> _
         Public Property InformacionAduanera() As System.Collections.Generic.List(Of ComprobanteConceptoParteInformacionAduanera)
            Get
                Return Me.informacionAduaneraField
            End Get
            Set(value As System.Collections.Generic.List(Of ComprobanteConceptoParteInformacionAduanera))
                ' Assigning Nothing drops every customs entry from the output.
                Me.informacionAduaneraField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
          Public Property ClaveProdServ() As String
            Get
                Return Me.claveProdServField
            End Get
            Set(value As String)
                Me.claveProdServField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NoIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(value As String)
                Me.noIdentificacionField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Cantidad() As Decimal
            Get
                ' Decimals are written with invariant formatting, so 2.5 appears as 2.5 whatever
                ' the machine's regional settings, and the scale is kept, so 2.50 stays 2.50.
                Return Me.cantidadField
            End Get
            Set(value As Decimal)
                Me.cantidadField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(value As String)
                Me.unidadField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(value As String)
                Me.descripcionField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property ValorUnitario() As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set(value As Decimal)
                Me.valorUnitarioField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValorUnitarioSpecified() As Boolean
            Get
                ' XmlIgnore keeps this flag out of the XML. The serializer recognizes the member
                ' name plus Specified pattern and checks this flag when writing ValorUnitario.
                Return Me.valorUnitarioFieldSpecified
            End Get
            Set(value As Boolean)
                Me.valorUnitarioFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                ' Worked case: Importe set to 150.00 with ImporteSpecified left False gives no
                ' Importe attribute. Reading that XML back yields Importe 0 with the flag still
                ' False.
                Me.importeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ImporteSpecified() As Boolean
            Get
                Return Me.importeFieldSpecified
            End Get
            Set(value As Boolean)
                ' Must be set True whenever Importe should be written; the Importe setter does not
                ' change it.
                Me.importeFieldSpecified = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Built for this type; the list property pulls the customs type into the same
                ' serializer map.
                If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoParte))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Comprobante object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As Text.Encoding) As String

            Dim sr As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Try

                ms = New IO.MemoryStream
                Dim writerSettings As New System.Xml.XmlWriterSettings()
                writerSettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)
                ' Attributes go on the root element's start tag and customs entries become its
                ' children. Attributes whose value is Nothing, or whose Specified flag is False,
                ' are skipped.
                Serializer.Serialize(writer, Me)

                ' Rewinds so the reader starts at the first byte written.
                ms.Seek(0, IO.SeekOrigin.Begin)

                sr = New IO.StreamReader(ms)
                Return sr.ReadToEnd

            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try

        End Function

        Public Overridable Function Serialize() As String

            ' UTF-8 default, reached through the Overridable overload.
            Return Serialize(System.Text.Encoding.UTF8)

        End Function
        ''' <summary>
        ''' Deserializes workflow markup into an Comprobante object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' Both outputs start cleared, as in the other Boolean overloads.
            exception = Nothing
            obj = Nothing
            Try
                ' Any failure while parsing the part or its nested entries is caught below.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            ' The caller receives only the Boolean; the exception is dropped.
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
            Dim sr As IO.StringReader = Nothing
            Try
                sr = New IO.StringReader(xml)
                ' Nested InformacionAduanera elements become list items, and ValorUnitario and
                ' Importe attributes that are present set their Specified flags.
                Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoParte)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding, ByRef exception As Exception) As Boolean
            ' Reset first so success always pairs with a Nothing exception.
            exception = Nothing
            Try
                ' Errors from serializing or writing the file come back as a False result.
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' UTF-8 default for the exception-reporting form.
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' Throwing form with UTF-8.
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)

        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' The full tree, including customs entries, is serialized before the file is
                ' opened.
                Dim xmlString As String = Serialize(encoding)
                ' Existing content is replaced; the file text is UTF-8.
                streamWriter = New IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an Comprobante object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' Outputs are cleared before the attempt.
            exception = Nothing
            obj = Nothing
            Try
                ' Exceptions from opening, reading or parsing are captured here.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' Assumes UTF-8 when no encoding is given.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            ' Reports only the Boolean, without the exception.
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
            ' Throwing form with UTF-8 decoding.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoParte
            Dim fs As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Try
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' A byte order mark in the file takes precedence over the encoding passed in.
                sr = New IO.StreamReader(fs, encoding)
                Dim xmlString As String = sr.ReadToEnd
                ' Closed before parsing so the file is released whatever Deserialize does.
                sr.Close()

                fs.Close()

                Return Deserialize(xmlString)
            Finally
                ' Releases streams on paths where an exception came before the Close calls.
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoParteInformacionAduanera
        ''' <summary>
        ''' The only mapped value of this class, written as the NumeroPedimento attribute. Nothing
        ''' omits it and leaves an empty element.
        ''' </summary>
        Private numeroPedimentoField As String

        ''' <summary>
        ''' Separate cache used only by the standalone methods below; nested entries are handled by
        ''' the parent class's serializer.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NumeroPedimento() As String
            Get
                Return Me.numeroPedimentoField
            End Get
            Set(value As String)
                Me.numeroPedimentoField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Built for this type alone, with the class name as the expected root element.
                If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoParteInformacionAduanera))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Comprobante object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As Text.Encoding) As String

            Dim sr As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Try

                ms = New IO.MemoryStream
                Dim writerSettings As New System.Xml.XmlWriterSettings()
                writerSettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)
                ' Standalone output uses the class name as its root element, unlike the nested
                ' form, where the parent names each entry InformacionAduanera.
                Serializer.Serialize(writer, Me)

                ' Rewinds before reading back the serialized bytes.
                ms.Seek(0, IO.SeekOrigin.Begin)

                sr = New IO.StreamReader(ms)
                Return sr.ReadToEnd

            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try

        End Function

        Public Overridable Function Serialize() As String

            ' UTF-8 default through the Overridable overload.
            Return Serialize(System.Text.Encoding.UTF8)

        End Function
        ''' <summary>
        ''' Deserializes workflow markup into an Comprobante object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
            ' Outputs cleared first, as elsewhere.
            exception = Nothing
            obj = Nothing
            Try
                ' A mismatched root element or bad XML lands in the Catch below.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera) As Boolean
            Dim exception As Exception = Nothing
            ' Drops the exception; the Boolean alone reports the outcome.
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParteInformacionAduanera
            Dim sr As IO.StringReader = Nothing
            Try
                sr = New IO.StringReader(xml)
                ' Expects the standalone root element. XML taken from a parent document, where the
                ' element is named InformacionAduanera, does not match and fails.
                Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoParteInformacionAduanera)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding, ByRef exception As Exception) As Boolean
            ' Cleared up front so True always comes with a Nothing exception.
            exception = Nothing
            Try
                ' File and serialization errors are converted into a False return.
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' UTF-8 default for the exception-reporting form.
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' Throwing form with UTF-8.
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)

        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serializes first so a failure leaves any existing file untouched.
                Dim xmlString As String = Serialize(encoding)
                ' Overwrites the target file with UTF-8 text.
                streamWriter = New IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an Comprobante object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Comprobante object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
            ' Both outputs are reset before trying.
            exception = Nothing
            obj = Nothing
            Try
                ' Any exception from the throwing overload is captured and returned as False.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
            ' UTF-8 is assumed for the file contents.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera) As Boolean
            Dim exception As Exception = Nothing
            ' Exception discarded; only the Boolean is returned.
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParteInformacionAduanera
            ' Throwing form with UTF-8 decoding.
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoParteInformacionAduanera
            Dim fs As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Try
                ' Requires an existing file and opens it for reading only.
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New IO.StreamReader(fs, encoding)
                Dim xmlString As String = sr.ReadToEnd
                ' Both streams are closed before parsing, so the file is released early.
                sr.Close()

                fs.Close()

                ' The text must hold the standalone root element described at the string
                ' Deserialize above.
                Return Deserialize(xmlString)
            Finally
                ' Final cleanup for streams that an exception left open.
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
    End Class

End Namespace
