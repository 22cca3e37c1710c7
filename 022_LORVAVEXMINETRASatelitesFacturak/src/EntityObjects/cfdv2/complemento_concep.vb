' Defines XML-serializable classes for an address, a receptor, a line item and two of the line
' item's child elements, all bound by attributes to one XML namespace. Each class has a lazily
' built, shared XmlSerializer that its own Serialize, Deserialize, SaveToFile and LoadFromFile
' methods use. Text flows from object to string through a MemoryStream, and from string to object
' through a StringReader and XmlReader. The file methods are built on the string methods: saving
' serializes first and then writes, and loading reads the whole file and then deserializes. The
' Boolean overloads wrap the throwing versions and return any exception through a ByRef argument
' instead.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv2

    ''' <summary>
    ''' Address type whose ten String properties all map to XML attributes, so an instance
    ''' serializes as one element with no child content. It is used as ComprobanteReceptor.Domicilio
    ''' and can also be serialized on its own as a root element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", IsNullable:=True)> _
    Public Class t_Ubicacion

        ''' <summary>
        ''' The backing fields start as Nothing, and XmlSerializer writes no attribute for a Nothing
        ''' string, so unset parts of the address are simply absent from the output.
        ''' </summary>
        Private calleField As String

        Private noExteriorField As String

        Private noInteriorField As String

        Private coloniaField As String

        Private localidadField As String

        Private referenciaField As String

        Private municipioField As String

        Private estadoField As String

        Private paisField As String

        Private codigoPostalField As String

        ''' <summary>
        ''' Stored and written verbatim; no trimming or validation happens on get or set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property calle() As String
            Get
                Return Me.calleField
            End Get
            Set(ByVal value As String)
                Me.calleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noExterior() As String
            Get
                Return Me.noExteriorField
            End Get
            Set(ByVal value As String)
                Me.noExteriorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noInterior() As String
            Get
                Return Me.noInteriorField
            End Get
            Set(ByVal value As String)
                Me.noInteriorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property colonia() As String
            Get
                Return Me.coloniaField
            End Get
            Set(ByVal value As String)
                Me.coloniaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property localidad() As String
            Get
                Return Me.localidadField
            End Get
            Set(ByVal value As String)
                Me.localidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set(ByVal value As String)
                Me.referenciaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property municipio() As String
            Get
                Return Me.municipioField
            End Get
            Set(ByVal value As String)
                Me.municipioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property estado() As String
            Get
                Return Me.estadoField
            End Get
            Set(ByVal value As String)
                Me.estadoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set(ByVal value As String)
                Me.paisField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as String rather than a number, so the attribute text round-trips exactly,
        ''' including any leading zeros.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property codigoPostal() As String
            Get
                Return Me.codigoPostalField
            End Get
            Set(ByVal value As String)
                Me.codigoPostalField = value
            End Set
        End Property

        ''' <summary>
        ''' One serializer instance is shared by every t_Ubicacion, because building an
        ''' XmlSerializer reflects over the whole type graph and is costly to repeat.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        ''' <summary>
        ''' Creates the serializer on first access and returns the cached instance afterwards.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(t_Ubicacion))
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Serializes this instance into an in-memory stream and reads it back as a string, so the
        ''' result includes the XML declaration the serializer writes.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ' The serializer leaves the stream positioned at its end; without rewinding to 0,
                ' ReadToEnd would return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                ' Disposing the reader also disposes the stream it wraps, so the second Dispose is
                ' a harmless no-op that covers the case where the reader was never created.
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Non-throwing variant: returns True with obj set, or False with obj Nothing and exception
        ''' holding whatever Deserialize threw.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
            exception = Nothing
            ' Both outputs are cleared first, so a caller never sees a stale obj or exception from
            ' an earlier call after a failure.
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Same as the overload above, but the exception is discarded, leaving the caller only the
        ''' Boolean and a possibly Nothing obj.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' Parses a complete XML document held in a string; a Nothing string makes StringReader
        ''' throw, and malformed XML or an unexpected root element makes the serializer throw
        ''' InvalidOperationException.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String) As t_Ubicacion
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The serializer returns Object, so the cast is needed; it succeeds because this
                ' serializer only produces t_Ubicacion.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), t_Ubicacion)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Boolean wrapper over the throwing SaveToFile, reporting any I/O or serialization error
        ''' through exception.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Writes the serialized XML to fileName, replacing any existing file.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                ' Serialization runs before the file is opened, so a serialization failure leaves
                ' an existing file untouched.
                Dim xml As String = Serialize()
                Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' CreateText creates or truncates the file and writes UTF-8 text.
                sw = info.CreateText
                ' WriteLine appends a line terminator after the XML, so the file ends with a
                ' newline that the string returned by Serialize does not have.
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Boolean wrapper over the throwing LoadFromFile; obj is Nothing whenever False is
        ''' returned.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        ''' <summary>
        ''' Reads the whole file into memory and then parses it with Deserialize.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As t_Ubicacion
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist; a missing file throws
                ' FileNotFoundException, which the Boolean overloads catch.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                ' Both streams are closed before parsing, so the file is released even while a
                ' slow or failing deserialization runs.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Receptor element whose rfc and nombre are attributes and whose Domicilio is a nested
    ''' t_Ubicacion child element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteReceptor

        Private domicilioField As t_Ubicacion

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' Starting with an empty address means Domicilio is never Nothing on a new instance, and
        ''' Serialize emits an empty Domicilio element unless the caller sets it to Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' XmlSerializer also runs this constructor when reading, so XML without a Domicilio
            ' element still yields an empty t_Ubicacion rather than Nothing.
            Me.domicilioField = New t_Ubicacion
        End Sub

        ''' <summary>
        ''' Written as a child element, not an attribute; its own fields become attributes of that
        ''' child through t_Ubicacion's mapping.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property Domicilio() As t_Ubicacion
            Get
                Return Me.domicilioField
            End Get
            Set(ByVal value As t_Ubicacion)
                Me.domicilioField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain string attribute; omitted from the output when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property

        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' A separate cache from t_Ubicacion's; this serializer also maps the nested
                ' t_Ubicacion type, but it does not reuse the other class's instance.
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteReceptor))
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Same in-memory round trip as t_Ubicacion.Serialize, with the nested address written
        ''' inside the receptor element.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Non-throwing parse that reports any failure through the ByRef exception and leaves obj
        ''' Nothing.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' The root element must be the one this serializer maps for ComprobanteReceptor, or
        ''' deserialization throws.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteReceptor)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Like t_Ubicacion.SaveToFile, this overwrites fileName only after serialization has
        ''' succeeded.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()
                Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = info.CreateText
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        ''' <summary>
        ''' Reads the entire file before parsing, so the whole receptor document is held in memory
        ''' at once.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Line item with numeric and text attributes, plus a mixed list of child elements whose
    ''' element names decide their types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteConcepto

        ''' <summary>
        ''' Holds instances of four different classes in one list; the element attributes on Items
        ''' decide which classes are allowed.
        ''' </summary>
        Private itemsField As List(Of Object)

        Private cantidadField As Decimal

        Private unidadField As String

        Private noIdentificacionField As String

        Private descripcionField As String

        Private valorUnitarioField As Decimal

        Private importeField As Decimal

        ''' <summary>
        ''' Creates an empty Items list so callers can Add without a Nothing check; with an empty
        ''' list, no child elements are written.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.itemsField = New List(Of Object)
        End Sub

        ''' <summary>
        ''' Each entry is written as the element whose attribute lists its runtime type, for example
        ''' a ComprobanteConceptoCuentaPredial becomes CuentaPredial. On reading, the element name
        ''' picks the class. Entries keep list order, and an object of any other type makes
        ''' serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ComplementoConcepto", GetType(ComprobanteConceptoComplementoConcepto), Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("CuentaPredial", GetType(ComprobanteConceptoCuentaPredial), Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("InformacionAduanera", GetType(t_InformacionAduanera), Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("Parte", GetType(ComprobanteConceptoParte), Order:=0)> _
        Public Property Items() As List(Of Object)
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As List(Of Object))
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal value types are always written, so a new instance emits cantidad as 0;
        ''' XmlSerializer formats decimals with invariant culture, so 2.5 is written as 2.5 even
        ''' under a comma-decimal culture.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property cantidad() As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set(ByVal value As Decimal)
                Me.cantidadField = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes here, as in the other classes, are left out of the output while
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(ByVal value As String)
                Me.unidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(ByVal value As String)
                Me.noIdentificacionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(ByVal value As String)
                Me.descripcionField = value
            End Set
        End Property

        ''' <summary>
        ''' Written with the same invariant decimal formatting as cantidad, with no rounding applied
        ''' by this class.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property valorUnitario() As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set(ByVal value As Decimal)
                Me.valorUnitarioField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently: nothing here derives importe from cantidad and valorUnitario, so
        ''' cantidad 2 and valorUnitario 10.50 with importe never set serialize importe as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                Me.importeField = value
            End Set
        End Property

        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' This serializer's mapping covers all four Items types, so building it on first
                ' use also reflects over those classes.
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConcepto))
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Serializes the line item together with every Items entry, each as its mapped child
        ''' element.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Non-throwing parse; a False result means obj is Nothing and exception explains why.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' Rebuilds the Items list from the child elements, creating one object per element
        ''' according to its name.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteConcepto
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConcepto)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Serializes first and then overwrites fileName with the UTF-8 text plus a trailing
        ''' newline.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()
                Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = info.CreateText
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        ''' <summary>
        ''' Loads a whole line item document from disk; a missing file or bad XML throws here rather
        ''' than returning False.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConcepto
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Holder for arbitrary XML content inside a line item's ComplementoConcepto element, keeping
    ''' child elements whose schema this code does not model.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteConceptoComplementoConcepto

        ''' <summary>
        ''' Raw DOM elements, so their content is neither validated nor typed by this class.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)


        ''' <summary>
        ''' An empty list means a ComplementoConcepto written without added elements comes out as an
        ''' empty element.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.anyField = New List(Of System.Xml.XmlElement)
        End Sub

        ''' <summary>
        ''' XmlAnyElement gathers every child element on read and writes each stored XmlElement back
        ''' unchanged, in list order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)> _
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Built on first use and shared by all instances, as in the other classes.
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Output contains the wrapper element with the stored elements copied inside it.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' Parses XML whose root is this wrapper; its child elements, whatever their names, end up
        ''' in Any.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoComplementoConcepto
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Overwrites fileName with the serialized wrapper and its captured elements.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()
                Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = info.CreateText
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        ''' <summary>
        ''' Reads the file fully and then parses it, so any captured elements come back as
        ''' XmlElement instances.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoComplementoConcepto
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Child element of a line item carrying one numero attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteConceptoCuentaPredial

        Private numeroField As String


        ''' <summary>
        ''' Nothing to initialise: the only field is a string that stays Nothing until set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' When Nothing, the attribute is left out and the element is written with no attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Lazily created and reused by every later call on this class.
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Produces a standalone document whose root is this element.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' Fails with InvalidOperationException when the string is not well-formed XML for this
        ''' element.
        ''' </summary>
        Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoCuentaPredial)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' As with the other classes, an existing file at fileName is replaced only after
        ''' serialization succeeds.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()
                Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = info.CreateText
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        ''' <summary>
        ''' Opens the file read-only, reads it to the end and closes it, then parses the text.
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' Parsing happens after both streams are closed, so deserialization errors are
                ' raised with the file already released.
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function
    End Class

End Namespace
