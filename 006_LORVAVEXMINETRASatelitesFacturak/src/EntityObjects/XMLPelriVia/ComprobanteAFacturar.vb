' Maps five XML-bound data shapes onto classes that XmlSerializer reads and writes:
' ComprobanteEmisorExpedidoEn with a single pais attribute, ComprobanteReceptor with two
' attributes plus repeated Domicilio elements, ComprobanteReceptorDomicilio and
' ComprobanteConceptosConcepto made only of string attributes, and ComprobanteImpuestos with two
' wrapped lists and two total attributes. Every scalar value is a String, so no numeric parsing or
' checking happens anywhere here. Each class carries the same helper set: a lazily built
' serializer cached per type, Serialize to a string, three Deserialize overloads, SaveToFile and
' LoadFromFile pairs, and a shallow Clone. Saving always runs Serialize and then writes the
' string, and loading reads the whole file and then calls Deserialize, so the string methods are
' where XML is produced and parsed. The only state shared across instances is each class's cached
' serializer.
Namespace EntityObjects.XMLPelriVia

    ''' <summary>
    ''' With AnonymousType set, XmlSerializer treats this as an inline type of its parent element
    ''' rather than a named schema type; Serializable also lets its field travel through .NET binary
    ''' serialization.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteEmisorExpedidoEn

        ''' <summary>
        ''' Backing value for pais; Nothing leaves the attribute out of the written XML, while an
        ''' empty string writes it with an empty value.
        ''' </summary>
        Private paisField As String

        ''' <summary>
        ''' Mapped to an XML attribute, not a child element, so pais="ABC" on the element
        ''' round-trips into this property.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set(value As String)
                Me.paisField = value
            End Set
        End Property

#Region "Serializadores y Clone"

        ''' <summary>
        ''' One serializer per class, shared by every instance and built by the Serializer property
        ''' on first use; building an XmlSerializer is costly, so later calls reuse it.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' The first call to Serialize, Deserialize or LoadFromFile in the process pays for
                ' construction; every call after that gets the cached instance.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisorExpedidoEn))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Produces the XML text by serializing into an in-memory buffer and reading the buffer
        ''' back; the result is exactly what SaveToFile writes and what Deserialize accepts.
        ''' Exceptions from the serializer are not caught here and reach the caller.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim d As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' The serializer leaves the position at the end of what it wrote; without
                ' rewinding, ReadToEnd would start at the end and return an empty string.
                ms.Seek(0, IO.SeekOrigin.Begin)
                ' StreamReader decodes as UTF-8 and detects a byte order mark, which matches the
                ' UTF-8 output of XmlSerializer.Serialize on a stream.
                sr = New System.IO.StreamReader(ms)
                d = sr.ReadToEnd()
            Finally
                ' The reader is disposed first; that already closes the MemoryStream it wraps, and
                ' the second Dispose on the stream has no further effect.
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return d
        End Function

        ''' <summary>
        ''' Non-throwing form: both outputs are reset before parsing, so on failure obj is Nothing
        ''' and exception holds the cause, and the Boolean says which case happened. Any exception
        ''' type is caught, including a Nothing xml argument or malformed XML.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorExpedidoEn, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Delegates to the single-argument overload, which does the actual parsing.
                obj = ComprobanteEmisorExpedidoEn.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same as the three-argument form but drops the exception, leaving only the Boolean and
        ''' obj for callers that do not need the failure reason.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorExpedidoEn) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing form that the other overloads and LoadFromFile build on. A Nothing xml makes
        ''' the StringReader constructor throw ArgumentNullException; malformed XML or a root
        ''' element this serializer does not expect makes Deserialize throw
        ''' InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorExpedidoEn
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                ' The cast cannot fail after a successful parse, because a serializer built for
                ' this type only returns instances of it.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteEmisorExpedidoEn)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Non-throwing wrapper over SaveToFile: an I/O or serialization error comes back through
        ''' exception with False instead of escaping.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                ' Serializing before the file is opened means a serialization failure throws
                ' without creating or truncating the target file.
                Dim s As String = Serialize()
                Dim fi As New System.IO.FileInfo(fileName)
                ' CreateText truncates an existing file or creates a new one; a missing directory
                ' makes it throw DirectoryNotFoundException.
                sw = fi.CreateText()
                ' WriteLine appends a line terminator after the XML, so the file is one newline
                ' longer than the Serialize result; trailing whitespace after the root element is
                ' legal XML, so LoadFromFile still parses it.
                sw.WriteLine(s)
                ' Close flushes the buffered text; the Dispose in Finally covers the path where
                ' WriteLine threw before Close ran.
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Non-throwing load: outputs are reset, then any failure from opening, reading or parsing
        ''' the file is returned through exception with False.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorExpedidoEn, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Two-output variant that discards the failure reason.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorExpedidoEn) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the entire file into one string and hands it to Deserialize, so parsing rules and
        ''' exceptions match those for an XML string.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorExpedidoEn
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise; read access leaves the file contents untouched.
                fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim Xmlstr = sr.ReadToEnd()
                ' Both streams are closed before parsing, so the file handle is released before
                ' deserialization begins.
                sr.Close()
                fs.Close()
                Return Deserialize(Xmlstr)
            Finally
                ' Disposing again is harmless for streams already closed and still releases them
                ' when ReadToEnd throws before the Close calls.
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' MemberwiseClone copies field references; the only field is an immutable String, so the
        ''' copy behaves independently of the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisorExpedidoEn
            Return CType(Me.MemberwiseClone, ComprobanteEmisorExpedidoEn)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds rfc and nombre attributes plus any number of Domicilio child elements; the helper
    ''' methods follow the same pattern as ComprobanteEmisorExpedidoEn but use a serializer built
    ''' for this type.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteReceptor

        ''' <summary>
        ''' Not Nothing after construction, but the public setter can replace it with Nothing, in
        ''' which case no Domicilio elements are written.
        ''' </summary>
        Private domicilioField As List(Of ComprobanteReceptorDomicilio)

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' Creating the list here lets callers add addresses straight away without a Nothing check.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.domicilioField = New List(Of ComprobanteReceptorDomicilio)
        End Sub

        ''' <summary>
        ''' XmlElement on a list writes each item as its own Domicilio element directly under this
        ''' element, with no wrapper: two addresses give two sibling Domicilio elements, and an
        ''' empty list gives none. Unqualified form puts those child elements in no namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Domicilio", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Domicilio() As List(Of ComprobanteReceptorDomicilio)
            Get
                Return Me.domicilioField
            End Get
            Set(value As List(Of ComprobanteReceptorDomicilio))
                Me.domicilioField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as given; nothing in this class checks its length or format.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(value As String)
                Me.nombreField = value
            End Set
        End Property

#Region "Serializadores y Clone"

        ''' <summary>
        ''' Separate from the other classes' caches, because an XmlSerializer is bound to one root
        ''' type; this one writes ComprobanteReceptor together with its Domicilio items.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteReceptor))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Domicilio entries appear in the XML in list order, since the serializer walks the list
        ''' when writing.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim d As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                d = sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return d
        End Function

        ''' <summary>
        ''' As in the other classes, obj and exception are reset before parsing, so a False result
        ''' always comes with obj set to Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteReceptor.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteReceptor)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim s As String = Serialize()
                Dim fi As New System.IO.FileInfo(fileName)
                sw = fi.CreateText()
                sw.WriteLine(s)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' A file whose root element belongs to another type opens and reads fine here and only
        ''' fails inside Deserialize.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim Xmlstr = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(Xmlstr)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Shallow copy: the clone and the original share one Domicilio list and its items, so
        ''' adding or removing an address through either is seen by both; the string fields stay
        ''' independent.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteReceptor
            Return CType(Me.MemberwiseClone, ComprobanteReceptor)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Six string attributes, all optional on the wire: any left Nothing is omitted from the XML
    ''' and comes back as Nothing after parsing, so a round trip does not turn missing values into
    ''' empty strings.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteReceptorDomicilio

        Private calleField As String

        Private coloniaField As String

        Private municipioField As String

        Private estadoField As String

        Private paisField As String

        ''' <summary>
        ''' Kept as a String, so leading zeros, as in "01000", survive serialization unchanged.
        ''' </summary>
        Private codigoPostalField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property calle() As String
            Get
                Return Me.calleField
            End Get
            Set(value As String)
                Me.calleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property colonia() As String
            Get
                Return Me.coloniaField
            End Get
            Set(value As String)
                Me.coloniaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property municipio() As String
            Get
                Return Me.municipioField
            End Get
            Set(value As String)
                Me.municipioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property estado() As String
            Get
                Return Me.estadoField
            End Get
            Set(value As String)
                Me.estadoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set(value As String)
                Me.paisField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property codigoPostal() As String
            Get
                Return Me.codigoPostalField
            End Get
            Set(value As String)
                Me.codigoPostalField = value
            End Set
        End Property

#Region "Serializadores y Clone"

        ''' <summary>
        ''' Built for this type alone, so a Domicilio serialized on its own gets a root element from
        ''' this type rather than the Domicilio name that ComprobanteReceptor's attribute gives it;
        ''' the two XML forms are not interchangeable.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteReceptorDomicilio))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize() As String
            Dim d As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                d = sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return d
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptorDomicilio, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteReceptorDomicilio.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptorDomicilio) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptorDomicilio
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteReceptorDomicilio)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A file saved here holds one address only and can be read back by this class's
        ''' LoadFromFile, not by ComprobanteReceptor's.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim s As String = Serialize()
                Dim fi As New System.IO.FileInfo(fileName)
                sw = fi.CreateText()
                sw.WriteLine(s)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptorDomicilio, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptorDomicilio) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptorDomicilio
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim Xmlstr = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(Xmlstr)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Every field is a string, so this shallow copy is independent of the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteReceptorDomicilio
            Return CType(Me.MemberwiseClone, ComprobanteReceptorDomicilio)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds one line item as five string attributes; quantities and amounts stay text, so this
    ''' class does no numeric parsing, rounding or culture formatting.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteConceptosConcepto

        ''' <summary>
        ''' cantidad, valorUnitario and importe are not linked: with cantidad "2" and valorUnitario
        ''' "10.50", importe keeps whatever text was set, whether "21.00" or anything else.
        ''' </summary>
        Private cantidadField As String

        Private unidadField As String

        Private descripcionField As String

        Private valorUnitarioField As String

        Private importeField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property cantidad() As String
            Get
                Return Me.cantidadField
            End Get
            Set(value As String)
                Me.cantidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(value As String)
                Me.unidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(value As String)
                Me.descripcionField = value
            End Set
        End Property

        ''' <summary>
        ''' A value such as "1,234.50" is written exactly as given; any decimal separator rule has
        ''' to be applied by whoever sets the property.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property valorUnitario() As String
            Get
                Return Me.valorUnitarioField
            End Get
            Set(value As String)
                Me.valorUnitarioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As String
            Get
                Return Me.importeField
            End Get
            Set(value As String)
                Me.importeField = value
            End Set
        End Property

#Region "Serializadores y Clone"

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' Dedicated to ComprobanteConceptosConcepto, so a standalone concept document
                    ' has this type's root element.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptosConcepto))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize() As String
            Dim d As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                d = sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return d
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptosConcepto, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteConceptosConcepto.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptosConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Attribute values are copied into the properties as raw text; a non-numeric cantidad such
        ''' as "abc" parses without error.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptosConcepto
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptosConcepto)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim s As String = Serialize()
                Dim fi As New System.IO.FileInfo(fileName)
                sw = fi.CreateText()
                sw.WriteLine(s)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptosConcepto, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptosConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptosConcepto
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim Xmlstr = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(Xmlstr)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' A shallow copy is enough here, since every field is an immutable string.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteConceptosConcepto
            Return CType(Me.MemberwiseClone, ComprobanteConceptosConcepto)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds a tax summary: two lists written inside wrapper elements and two totals kept as text.
    ''' Nothing here sums the list entries to produce the totals; they are set independently.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteImpuestos

        ''' <summary>
        ''' Created in the constructor together with retencionesField, so a new instance starts with
        ''' both lists empty rather than Nothing.
        ''' </summary>
        Private trasladosField As List(Of ComprobanteImpuestosTrasladosTraslado)

        Private retencionesField As List(Of ComprobanteImpuestosRetencionesRetencion)

        Private totalImpuestosRetenidosField As String

        Private totalImpuestosTrasladadosField As String

        ''' <summary>
        ''' Because both lists start empty, Serialize writes empty Traslados and Retenciones wrapper
        ''' elements for a fresh instance; assigning Nothing to a list leaves its wrapper out.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.retencionesField = new list(Of ComprobanteImpuestosRetencionesRetencion)
            Me.trasladosField = new list(Of ComprobanteImpuestosTrasladosTraslado)
        End Sub

        ''' <summary>
        ''' XmlArray adds a wrapper: two items give a Traslados element holding two Traslado
        ''' elements. Only ComprobanteImpuestosTrasladosTraslado is declared as the item type for
        ''' this array.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
         System.Xml.Serialization.XmlArrayItemAttribute("Traslado", GetType(ComprobanteImpuestosTrasladosTraslado), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property Traslados() As List(Of ComprobanteImpuestosTrasladosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set(value As List(Of ComprobanteImpuestosTrasladosTraslado))
                Me.trasladosField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper layout, with Retenciones holding Retencion elements of
        ''' ComprobanteImpuestosRetencionesRetencion.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
         System.Xml.Serialization.XmlArrayItemAttribute("Retencion", GetType(ComprobanteImpuestosRetencionesRetencion), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property Retenciones() As List(Of ComprobanteImpuestosRetencionesRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set(value As List(Of ComprobanteImpuestosRetencionesRetencion))
                Me.retencionesField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text and not derived from Retenciones; a caller that changes that list must
        ''' update this value itself.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosRetenidos() As String
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set(value As String)
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property

        ''' <summary>
        ''' Likewise independent of Traslados; for example, adding a Traslado does not change this
        ''' string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosTrasladados() As String
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set(value As String)
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property

#Region "Serializadores y Clone"

        ''' <summary>
        ''' Built for ComprobanteImpuestos, and it also covers the two item types reached through
        ''' the list properties, so they are written as part of this document.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize() As String
            Dim d As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                d = sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return d
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestos.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' An absent Traslados or Retenciones wrapper leaves that property as the empty list set by
        ''' the constructor, not Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestos)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The file receives both lists and both totals exactly as they stand; nothing is
        ''' recalculated before writing.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim s As String = Serialize()
                Dim fi As New System.IO.FileInfo(fileName)
                sw = fi.CreateText()
                sw.WriteLine(s)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim Xmlstr = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(Xmlstr)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Shallow copy: the clone shares both lists with the original, so changes to Traslados or
        ''' Retenciones through one are visible through the other; assigning a new list on the clone
        ''' ends the sharing for that list only.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestos
            Return CType(Me.MemberwiseClone, ComprobanteImpuestos)
        End Function

#End Region

    End Class

End Namespace
