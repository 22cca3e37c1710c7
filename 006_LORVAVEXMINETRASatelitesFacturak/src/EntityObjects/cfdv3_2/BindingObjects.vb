Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2

    ''' <summary>
    ''' Representa los impuestos del comprobante
    ''' </summary>

    <System.Serializable(), _
    System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"), _
    System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ComprobanteImpuestos
        Inherits Object

        ''' <summary>
        ''' Backing list for the Retenciones array. The constructor fills it with an empty list, so
        ''' callers can Add without a null check. The setter accepts Nothing, and then the
        ''' serializer leaves out the Retenciones wrapper element.
        ''' </summary>
        Private retencionesField As List(Of ComprobanteImpuestosRetencion)

        ''' <summary>
        ''' Backing list for the Traslados array, in the same role as retencionesField. It is also
        ''' created empty in the constructor and can be replaced through the setter.
        ''' </summary>
        Private trasladosField As List(Of ComprobanteImpuestosTraslado)

        ''' <summary>
        ''' Value of the totalImpuestosRetenidos attribute. It is written only when
        ''' totalImpuestosRetenidosFieldSpecified is True, so a 0 here with the flag False produces
        ''' no attribute at all.
        ''' </summary>
        Private totalImpuestosRetenidosField As Decimal

        ''' <summary>
        ''' Presence flag for totalImpuestosRetenidos, found by XmlSerializer through the
        ''' XxxSpecified naming rule. It is False by default, so the total is left out until a
        ''' caller sets the flag.
        ''' </summary>
        Private totalImpuestosRetenidosFieldSpecified As Boolean

        ''' <summary>
        ''' Value of the totalImpuestosTrasladados attribute, gated by
        ''' totalImpuestosTrasladadosFieldSpecified in the same way as the retained total.
        ''' </summary>
        Private totalImpuestosTrasladadosField As Decimal

        ''' <summary>
        ''' Presence flag for totalImpuestosTrasladados. It works like
        ''' totalImpuestosRetenidosFieldSpecified and is also False on a new object.
        ''' </summary>
        Private totalImpuestosTrasladadosFieldSpecified As Boolean

        ''' <summary>
        ''' Both lists are created up front, so a new object already has non-null Retenciones and
        ''' Traslados. Code that appends entries and then calls Serialize needs no extra setup.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.trasladosField = New List(Of ComprobanteImpuestosTraslado)
            Me.retencionesField = New List(Of ComprobanteImpuestosRetencion)
        End Sub

        ''' <summary>
        ''' XmlArrayItem makes the list serialize as a Retenciones wrapper element with one
        ''' Retencion child per entry, in list order. IsNullable False means a Nothing entry is not
        ''' written as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)> _
        Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set(ByVal value As List(Of ComprobanteImpuestosRetencion))
                Me.retencionesField = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as a Traslados wrapper with one Traslado child per list entry. For example, a
        ''' list of two entries gives two Traslado elements inside a single Traslados element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)> _
        Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set(ByVal value As List(Of ComprobanteImpuestosTraslado))
                Me.trasladosField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute of the containing element using invariant-culture number
        ''' formatting. It appears only when totalImpuestosRetenidosSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosRetenidos() As Decimal
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. XmlSerializer still uses its name to decide
        ''' whether totalImpuestosRetenidos is emitted, and sets it to True when the attribute is
        ''' present while reading. Example: setting totalImpuestosRetenidos to 150.00 without
        ''' setting this to True yields XML with no totalImpuestosRetenidos attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosRetenidosSpecified() As Boolean
            Get
                Return Me.totalImpuestosRetenidosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosRetenidosFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional total attribute gated by totalImpuestosTrasladadosSpecified. After reading XML
        ''' that lacks the attribute, the value stays 0 and the flag stays False, which lets callers
        ''' tell a missing total from an explicit 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosTrasladados() As Decimal
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property

        ''' <summary>
        ''' Companion flag for totalImpuestosTrasladados. It is not XML content, but XmlSerializer
        ''' checks it when writing and sets it when reading.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosTrasladadosSpecified() As Boolean
            Get
                Return Me.totalImpuestosTrasladadosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosTrasladadosFieldSpecified = value
            End Set
        End Property

#Region "Serializer"
        ''' <summary>
        ''' Shared by all ComprobanteImpuestos instances. It starts as Nothing and is filled on
        ''' first use by the Serializer property, so the XmlSerializer for this type is built once
        ''' and then reused.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' The first Serialize or Deserialize call builds the serializer for
                ' ComprobanteImpuestos, and later calls reuse the cached instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Returns this object as XML text. The method is Overridable and SaveToFile calls it, so a
        ''' subclass that overrides it also changes what SaveToFile writes.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xmlReader As IO.StreamReader = Nothing
            Dim memStream As IO.MemoryStream = Nothing
            Try
                memStream = New IO.MemoryStream
                ' Serializing to a Stream writes UTF-8 with an XML declaration and leaves the
                ' stream position at the end of the written bytes.
                Serializer.Serialize(memStream, Me)
                ' Rewinding is required. Without it the reader would start at the end of the
                ' stream, and ReadToEnd would return an empty string.
                memStream.Seek(0, IO.SeekOrigin.Begin)
                ' StreamReader decodes the bytes into the returned string and honours a byte-order
                ' mark if one was written.
                xmlReader = New IO.StreamReader(memStream)
                Return (xmlReader.ReadToEnd)
            Finally
                ' Disposing the reader also disposes the memory stream it wraps. The second
                ' Dispose on memStream is then a harmless repeat, and it covers the case where
                ' Serialize threw before the reader existed.
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
                If (memStream IsNot Nothing) Then memStream.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Non-throwing wrapper. On success it returns True with obj set. On failure it returns
        ''' False, leaves obj as Nothing and puts the caught exception in exception, for example for
        ''' malformed XML or a Nothing input string.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            ' Both ByRef outputs are cleared first, so after a failure a caller reusing its
            ' variables never sees values from an earlier call.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Convenience overload that reports only success or failure; the exception detail from the
        ''' three-argument overload is discarded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return (Deserialize(xml, obj, exception))
        End Function
        ''' <summary>
        ''' Throwing form that every other Deserialize and LoadFromFile overload ends up calling. A
        ''' document XmlSerializer cannot map to ComprobanteImpuestos raises
        ''' InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim xmlReader As IO.StringReader = Nothing
            Try
                ' A Nothing xml makes the StringReader constructor throw ArgumentNullException,
                ' which the Boolean overloads turn into a False result.
                xmlReader = New IO.StringReader(xml)
                ' The string is parsed through an XmlReader, and the Object returned by
                ' Deserialize is cast back to ComprobanteImpuestos.
                Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestos))
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns True once the file is written, or False with the exception captured. The file
        ''' may not exist when False is returned.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Writes the XML text produced by Serialize to fileName, creating the file or overwriting
        ''' an existing one.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialization runs before the file is opened. A serialization error is therefore
                ' thrown before CreateText runs, and an existing file is not truncated in that
                ' case.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New IO.FileInfo(fileName)
                ' CreateText opens the file for UTF-8 text and replaces any previous content.
                streamWriter = xmlFile.CreateText
                ' WriteLine adds a line terminator after the XML, so the file ends with one more
                ' newline than the Serialize string.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the buffered text. The Dispose in Finally only matters when an
                ' exception skipped this line.
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then streamWriter.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Non-throwing file load. It returns True with obj filled, or False with obj Nothing and
        ''' the exception stored, for example when the file is missing or its content does not fit
        ''' this type.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Reports only whether fileName could be loaded; the exception detail is dropped.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return (LoadFromFile(fileName, obj, exception))
        End Function
        ''' <summary>
        ''' Reads the entire file into memory and only then parses it, so the file handle is closed
        ''' before deserialization starts.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim file As IO.FileStream = Nothing
            Dim streamReader As IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires an existing file, so a missing one raises
                ' FileNotFoundException. FileAccess.Read leaves the file unchanged.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' StreamReader detects the encoding from a byte-order mark and otherwise reads
                ' UTF-8, which matches what SaveToFile writes.
                streamReader = New IO.StreamReader(file)
                Dim xmlString As String = streamReader.ReadToEnd
                streamReader.Close()
                file.Close()
                ' Parsing goes through Deserialize(String), so loading from a file and loading
                ' from a string share the same rules and failures.
                Return (Deserialize(xmlString))
            Finally
                ' These Dispose calls only do work when an exception interrupted the Close calls
                ' above.
                If (file IsNot Nothing) Then file.Dispose()
                If (streamReader IsNot Nothing) Then streamReader.Dispose()
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Representa una retencion de impuestos del comprobante
    ''' </summary>

    <System.Serializable(), _
    System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"), _
    System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ComprobanteImpuestosRetencion
        Inherits Object

        ''' <summary>
        ''' Holds the impuesto attribute value. No Specified flag is paired with it, so it is part
        ''' of every serialization of this object.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        ''' <summary>
        ''' Amount written as the importe attribute. With no Specified flag it is always emitted, so
        ''' a value never set appears as importe="0".
        ''' </summary>
        Private importeField As Decimal

        ''' <summary>
        ''' Attribute of each Retencion element written when this object is an entry of
        ''' ComprobanteImpuestos.Retenciones.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosRetencionImpuesto)
                Me.impuestoField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal attribute formatted with invariant culture. For example, 1234.5 is written as
        ''' "1234.5" even when the current culture uses a comma separator.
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

#Region "Serializer"
        ''' <summary>
        ''' Cached serializer for this class, separate from the one in ComprobanteImpuestos, created
        ''' the first time Serializer is read.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Same memory-stream round trip as in ComprobanteImpuestos, applied to a single
        ''' ComprobanteImpuestosRetencion.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xmlReader As IO.StreamReader = Nothing
            Dim memStream As IO.MemoryStream = Nothing
            Try
                memStream = New IO.MemoryStream
                Serializer.Serialize(memStream, Me)
                ' The rewind lets ReadToEnd see the whole document instead of returning an empty
                ' string.
                memStream.Seek(0, IO.SeekOrigin.Begin)
                xmlReader = New IO.StreamReader(memStream)
                Return (xmlReader.ReadToEnd)
            Finally
                ' Disposing the reader already closes memStream. The extra Dispose is allowed and
                ' covers an exception thrown before the reader was created.
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
                If (memStream IsNot Nothing) Then memStream.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns False instead of throwing. On failure obj is Nothing and exception holds the
        ''' cause.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Success-only overload; the exception is captured internally and discarded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return (Deserialize(xml, obj, exception))
        End Function
        ''' <summary>
        ''' Throws on malformed XML or content that does not fit this type. Callers that want a
        ''' Boolean result use the overloads above.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim xmlReader As IO.StringReader = Nothing
            Try
                xmlReader = New IO.StringReader(xml)
                ' The Object from XmlSerializer.Deserialize is cast to
                ' ComprobanteImpuestosRetencion; the string reader is released in Finally.
                Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestosRetencion))
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns False, with the exception set, when serializing or writing the file fails.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' The XML string is built before the file is touched, so a failure here leaves any
                ' existing file as it was.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New IO.FileInfo(fileName)
                ' Overwrites fileName if it exists, otherwise creates it.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then streamWriter.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Loads fileName without throwing. On any error obj is Nothing, and exception is set in
        ''' this overload.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return (LoadFromFile(fileName, obj, exception))
        End Function
        ''' <summary>
        ''' Reads the whole file into a string, closes it, then parses the string through
        ''' Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim file As IO.FileStream = Nothing
            Dim streamReader As IO.StreamReader = Nothing
            Try
                ' A missing file raises FileNotFoundException, which only the Boolean overloads
                ' catch.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                streamReader = New IO.StreamReader(file)
                Dim xmlString As String = streamReader.ReadToEnd
                streamReader.Close()
                file.Close()
                ' Reached only after both Close calls succeed; parse errors surface from here.
                Return (Deserialize(xmlString))
            Finally
                If (file IsNot Nothing) Then file.Dispose()
                If (streamReader IsNot Nothing) Then streamReader.Dispose()
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Representa un traslado de impuestos del comprobante
    ''' </summary>

    <System.Serializable(), _
    System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"), _
    System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ComprobanteImpuestosTraslado
        Inherits Object

        ''' <summary>
        ''' Holds the impuesto attribute of a Traslado entry. No Specified flag is paired with it,
        ''' so it is written every time.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

        ''' <summary>
        ''' Rate written as the tasa attribute, always emitted. It is stored independently of
        ''' importe; nothing in this class derives importe from tasa.
        ''' </summary>
        Private tasaField As Decimal

        ''' <summary>
        ''' Amount written as the importe attribute. A value never set is serialized as importe="0".
        ''' </summary>
        Private importeField As Decimal

        ''' <summary>
        ''' Attribute of each Traslado element when this object is an entry of
        ''' ComprobanteImpuestos.Traslados.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosTrasladoImpuesto)
                Me.impuestoField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal rate written in invariant-culture form, e.g. 0.16 becomes "0.16" whatever the
        ''' current culture.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property tasa() As Decimal
            Get
                Return Me.tasaField
            End Get
            Set(ByVal value As Decimal)
                Me.tasaField = value
            End Set
        End Property

        ''' <summary>
        ''' Traslado amount attribute; because there is no Specified flag, XML lacking it
        ''' deserializes to 0 with no way to tell absence from zero.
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

#Region "Serializer"
        ''' <summary>
        ''' Per-class cached serializer for ComprobanteImpuestosTraslado, created lazily by the
        ''' Serializer property.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTraslado))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Serializes one ComprobanteImpuestosTraslado through a memory stream and returns the
        ''' decoded text.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xmlReader As IO.StreamReader = Nothing
            Dim memStream As IO.MemoryStream = Nothing
            Try
                memStream = New IO.MemoryStream
                Serializer.Serialize(memStream, Me)
                ' Without returning to position 0 the reader would produce an empty string.
                memStream.Seek(0, IO.SeekOrigin.Begin)
                xmlReader = New IO.StreamReader(memStream)
                Return (xmlReader.ReadToEnd)
            Finally
                ' Disposal of the reader also closes the memory stream; the second Dispose is a
                ' permitted repeat.
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
                If (memStream IsNot Nothing) Then memStream.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Clears both outputs, then returns True with obj set, or False with the exception
        ''' captured.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Boolean-only overload; the failure cause is not returned.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Dim exception As System.Exception = Nothing
            Return (Deserialize(xml, obj, exception))
        End Function
        ''' <summary>
        ''' Throwing parser used by the other Deserialize and LoadFromFile overloads of this class.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
            Dim xmlReader As IO.StringReader = Nothing
            Try
                xmlReader = New IO.StringReader(xml)
                ' Casts the deserialized Object to ComprobanteImpuestosTraslado; a Nothing xml has
                ' already failed in the StringReader constructor.
                Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestosTraslado))
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Wraps SaveToFile(String) and reports failure through the return value and exception
        ''' instead of throwing.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialization happens first, so an error here is raised before the target file
                ' is created or truncated.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New IO.FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                ' A line terminator follows the XML in the written file.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then streamWriter.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Non-throwing load. obj is Nothing whenever False is returned.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Dim exception As System.Exception = Nothing
            Return (LoadFromFile(fileName, obj, exception))
        End Function
        ''' <summary>
        ''' Reads the full file, closes it, and hands the text to Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
            Dim file As IO.FileStream = Nothing
            Dim streamReader As IO.StreamReader = Nothing
            Try
                ' Opens read-only; FileMode.Open fails if the file does not exist.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                streamReader = New IO.StreamReader(file)
                Dim xmlString As String = streamReader.ReadToEnd
                streamReader.Close()
                file.Close()
                Return (Deserialize(xmlString))
            Finally
                ' Only effective when an exception skipped the Close calls.
                If (file IsNot Nothing) Then file.Dispose()
                If (streamReader IsNot Nothing) Then streamReader.Dispose()
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Representa la clase de la Parte
    ''' </summary>

    <System.Serializable(), _
    System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"), _
    System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ComprobanteConceptoParte
        Inherits Object

        ''' <summary>
        ''' Backing list for repeated InformacionAduanera elements. The constructor creates it
        ''' empty, and the setter may replace it, including with Nothing.
        ''' </summary>
        Private informacionAduaneraField As List(Of t_InformacionAduanera)

        ''' <summary>
        ''' Value of the cantidad attribute. It has no Specified flag, so it is always written, as
        ''' "0" if never set.
        ''' </summary>
        Private cantidadField As Decimal

        ''' <summary>
        ''' String attributes such as unidad are omitted from the XML when Nothing and read back as
        ''' Nothing when absent.
        ''' </summary>
        Private unidadField As String

        Private noIdentificacionField As String

        Private descripcionField As String

        ''' <summary>
        ''' Value of valorUnitario, written only while valorUnitarioFieldSpecified is True.
        ''' </summary>
        Private valorUnitarioField As Decimal

        Private valorUnitarioFieldSpecified As Boolean

        ''' <summary>
        ''' Value of importe for this part, written only while importeFieldSpecified is True.
        ''' </summary>
        Private importeField As Decimal

        Private importeFieldSpecified As Boolean

        ''' <summary>
        ''' Creating the list here means a new part already has an empty, non-null
        ''' InformacionAduanera collection to add to.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.informacionAduaneraField = New List(Of t_InformacionAduanera)
        End Sub

        ''' <summary>
        ''' XmlElement on a list writes one InformacionAduanera element per entry directly inside
        ''' the part, with no wrapper. An empty list writes no element, and two entries give two
        ''' sibling elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")> _
        Public Property InformacionAduanera() As List(Of t_InformacionAduanera)
            Get
                Return Me.informacionAduaneraField
            End Get
            Set(ByVal value As List(Of t_InformacionAduanera))
                Me.informacionAduaneraField = value
            End Set
        End Property

        ''' <summary>
        ''' Quantity attribute in invariant-culture decimal form, e.g. 2.5 as "2.5".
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
        ''' unidad attribute; omitted when Nothing.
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

        ''' <summary>
        ''' noIdentificacion attribute; omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(ByVal value As String)
                Me.noIdentificacionField = value
            End Set
        End Property

        ''' <summary>
        ''' descripcion attribute. XmlSerializer escapes characters such as &amp; and &lt; in the
        ''' value.
        ''' </summary>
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
        ''' Optional unit value. Setting it alone does not make it appear; valorUnitarioSpecified
        ''' must also be True.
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
        ''' Presence flag for valorUnitario, hidden from the XML but set to True by XmlSerializer
        ''' when the attribute is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property valorUnitarioSpecified() As Boolean
            Get
                Return Me.valorUnitarioFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.valorUnitarioFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional importe attribute, emitted only together with importeSpecified = True.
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

        ''' <summary>
        ''' Presence flag for importe. Example: importe = 100 with this flag False serializes with
        ''' no importe attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property importeSpecified() As Boolean
            Get
                Return Me.importeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.importeFieldSpecified = value
            End Set
        End Property

#Region "Serializer"
        ''' <summary>
        ''' Cached serializer for ComprobanteConceptoParte, built on first use and reused
        ''' afterwards.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParte))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Serializes this part, including its InformacionAduanera children, into an XML string.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xmlReader As IO.StreamReader = Nothing
            Dim memStream As IO.MemoryStream = Nothing
            Try
                memStream = New IO.MemoryStream
                Serializer.Serialize(memStream, Me)
                ' Rewind before reading; otherwise ReadToEnd returns an empty string.
                memStream.Seek(0, IO.SeekOrigin.Begin)
                xmlReader = New IO.StreamReader(memStream)
                Return (xmlReader.ReadToEnd)
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
                If (memStream IsNot Nothing) Then memStream.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Non-throwing parse. It returns False with obj Nothing and the exception set on failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        ''' <summary>
        ''' Success-only variant; the exception is discarded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As System.Exception = Nothing
            Return (Deserialize(xml, obj, exception))
        End Function
        ''' <summary>
        ''' Throwing parser behind the other Deserialize and LoadFromFile overloads for this class.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
            Dim xmlReader As IO.StringReader = Nothing
            Try
                xmlReader = New IO.StringReader(xml)
                ' Casts the deserialized Object to ComprobanteConceptoParte.
                Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteConceptoParte))
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Reports write failures through the Boolean result and the exception output.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' The XML is produced before the file is opened, so a serialization failure does
                ' not overwrite an existing file.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New IO.FileInfo(fileName)
                ' Creates or overwrites fileName as UTF-8 text.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then streamWriter.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Loads without throwing; obj stays Nothing on failure.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As System.Exception = Nothing
            Return (LoadFromFile(fileName, obj, exception))
        End Function
        ''' <summary>
        ''' Whole-file read followed by string parsing; the file is closed before Deserialize runs.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
            Dim file As IO.FileStream = Nothing
            Dim streamReader As IO.StreamReader = Nothing
            Try
                ' The file must already exist; it is opened read-only.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                streamReader = New IO.StreamReader(file)
                Dim xmlString As String = streamReader.ReadToEnd
                streamReader.Close()
                file.Close()
                ' Errors in the file's XML content are raised here by Deserialize(String).
                Return (Deserialize(xmlString))
            Finally
                If (file IsNot Nothing) Then file.Dispose()
                If (streamReader IsNot Nothing) Then streamReader.Dispose()
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Representa la clase la Cuenta Predial
    ''' </summary>

#If False Then ' ComprobanteConceptoCuentaPredial is built from 022's EntityObjects\cfdv3_2\Comprobante.Cfdv3_2.vb (a repeat)
    <System.Serializable(), _
    System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"), _
    System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ComprobanteConceptoCuentaPredial
        Inherits Object

        Private numeroField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

#Region "Serializer"
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                End If
                Return sSerializer
            End Get
        End Property
        Public Overridable Function Serialize() As String
            Dim xmlReader As IO.StreamReader = Nothing
            Dim memStream As IO.MemoryStream = Nothing
            Try
                memStream = New IO.MemoryStream
                Serializer.Serialize(memStream, Me)
                memStream.Seek(0, IO.SeekOrigin.Begin)
                xmlReader = New IO.StreamReader(memStream)
                Return (xmlReader.ReadToEnd)
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
                If (memStream IsNot Nothing) Then memStream.Dispose()
            End Try
        End Function
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As System.Exception = Nothing
            Return (Deserialize(xml, obj, exception))
        End Function
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
            Dim xmlReader As IO.StringReader = Nothing
            Try
                xmlReader = New IO.StringReader(xml)
                Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteConceptoCuentaPredial))
            Finally
                If (xmlReader IsNot Nothing) Then xmlReader.Dispose()
            End Try
        End Function
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New IO.FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then streamWriter.Dispose()
            End Try
        End Sub
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return (True)
            Catch ex As System.Exception
                exception = ex
                Return (False)
            End Try
        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As System.Exception = Nothing
            Return (LoadFromFile(fileName, obj, exception))
        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
            Dim file As IO.FileStream = Nothing
            Dim streamReader As IO.StreamReader = Nothing
            Try
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                streamReader = New IO.StreamReader(file)
                Dim xmlString As String = streamReader.ReadToEnd
                streamReader.Close()
                file.Close()
                Return (Deserialize(xmlString))
            Finally
                If (file IsNot Nothing) Then file.Dispose()
                If (streamReader IsNot Nothing) Then streamReader.Dispose()
            End Try
        End Function
#End Region

    End Class

#End If
End Namespace
