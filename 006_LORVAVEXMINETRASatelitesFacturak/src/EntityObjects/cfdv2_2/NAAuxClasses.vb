Imports System.Xml.Serialization
Namespace EntityObjects.cfdv2_2
#If False Then ' ComprobanteAddenda is built from 022's EntityObjects\cfdv2_2\ComprobanteAddenda.vb (a repeat)
''' <summary>
''' Everything between #If False and #End If is dropped before compilation, so edits to this class
''' have no effect on the built assembly.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.sat.gob.mx/cfd/2")>  _
Public Class ComprobanteAddenda
    
    ''' <summary>
    ''' Holds every child element that no other member maps; the constructor sets it to an empty
    ''' list, so it is non-null unless a caller assigns Nothing.
    ''' </summary>
    Private anyField As List(Of System.Xml.XmlElement)

    ''' <summary>
    ''' Shared by all instances; it stays Nothing until the Serializer property first runs.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
        Me.anyField = New List(Of System.Xml.XmlElement)
    End Sub

    ''' <summary>
    ''' XmlAnyElement makes the serializer collect unmapped child elements here on read and write
    ''' them back unchanged on output.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Lazy creation: the first call builds the serializer for this type, and each later Serialize
    ''' or Deserialize call reuses the same instance.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Serializes into a MemoryStream, then decodes the bytes back into a String with a
    ''' StreamReader, so the result includes whatever XML declaration the serializer writes.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Serializer.Serialize(ms, Me)
            ' The serializer leaves the position at the end of the stream, so without rewinding,
            ' ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Never throws: on success obj holds the result and exception is Nothing; on any failure obj
    ''' stays Nothing, exception holds the cause and the result is False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    ''' <summary>
    ''' Same as the three-argument overload, but the caught exception is discarded, so callers only
    ''' learn success or failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root element this serializer does not expect; the text
    ''' should have the shape that Serialize produces.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteAddenda)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing SaveToFile so failures such as a bad path or denied access come back as
    ''' False plus the exception.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites an existing file or creates a new one, writing the XML followed by a line
    ''' terminator.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' Serialization runs before the file is opened, so if it throws, no file is created or
            ' truncated.
            Dim xmlText As String = Serialize
            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            sw = fi.CreateText
            sw.WriteLine(xmlText)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load: a missing file or invalid XML both give False, with obj left as Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' FileMode.Open requires the file to exist, otherwise a FileNotFoundException propagates; the
    ''' full text is read before parsing starts.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd
            ' Both handles are closed before Deserialize runs, so the file is not held open while
            ' the XML is parsed; the Finally block only matters if reading fails.
            sr.Close
            file.Close
            LoadFromFile = Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' A shallow copy: the clone shares the same Any list object, so adding or removing elements
    ''' through either instance changes both.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteAddenda
        Return CType(Me.MemberwiseClone,ComprobanteAddenda)
    End Function
End Class

#End If
''' <summary>
''' Active wrapper for arbitrary child content; AnonymousType means the schema gives this type no
''' name of its own, only the namespace.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.sat.gob.mx/cfd/2")>  _
Public Class ComprobanteComplemento
    
    ''' <summary>
    ''' Created empty in the constructor; an element with no children deserializes to an empty list
    ''' rather than Nothing.
    ''' </summary>
    Private anyField As List(Of System.Xml.XmlElement)

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Public Sub New()
        MyBase.New
        Me.anyField = New List(Of System.Xml.XmlElement)
    End Sub

    ''' <summary>
    ''' Any child element, whatever its namespace, lands in this list as an XmlElement, so callers
    ''' must inspect each element's name and namespace themselves.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Built once for this type and reused afterwards; the field is not touched anywhere else in
    ''' this class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteComplemento))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' The output includes every XmlElement in Any; with an empty list, only the empty wrapper
    ''' element is written.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Serializer.Serialize(ms, Me)
            ' Rewind so the reader starts at the first byte the serializer wrote.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' The ByRef obj is reset to Nothing first, so a value the caller passed in never survives a
    ''' failed parse.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The string is wrapped in a StringReader and then an XmlReader, so the input is parsed as
    ''' text rather than as a file path.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteComplemento)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the throwing overload completes; the exception parameter is reset to
    ''' Nothing before each attempt.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    ''' <summary>
    ''' sw.Close flushes the text to disk; the Finally block disposes the writer again so the file
    ''' handle is released even when WriteLine throws.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' Serialize is called without arguments; with no parentheses it reads like a field,
            ' but it runs a full serialization each time.
            Dim xmlText As String = Serialize
            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            ' FileInfo.CreateText opens a UTF-8 writer and replaces any existing contents of the
            ' file.
            sw = fi.CreateText
            sw.WriteLine(xmlText)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A load failure is reported through the return value and the exception parameter instead of
    ''' propagating.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Reads the file as text with a StreamReader, which detects a byte-order mark if one is
    ''' present, and then reuses the string-based Deserialize.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            ' Parsing happens after both handles are closed, so a parse exception still reaches
            ' the Finally block, which disposes the already-closed objects.
            LoadFromFile = Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone copies only the anyField reference, so the elements and the list itself stay
    ''' shared with the original.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteComplemento
        Return CType(Me.MemberwiseClone,ComprobanteComplemento)
    End Function
End Class

''' <summary>
''' Each property of this class maps to an XML attribute, not a child element, so an instance
''' serializes to a single element with no content.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.sat.gob.mx/cfd/2")>  _
Public Class ComprobanteImpuestosTraslado
    
    ''' <summary>
    ''' Holds the impuesto attribute value; its type is declared outside this class.
    ''' </summary>
    Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

    ''' <summary>
    ''' Decimal is a value type, so an unset rate is 0 and the attribute is still written, as
    ''' tasa="0".
    ''' </summary>
    Private tasaField As Decimal

    Private importeField As Decimal

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' The XmlAttribute mapping makes the serializer read and write this value as an attribute
    ''' named impuesto.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
        Get
            Return Me.impuestoField
        End Get
        Set
            Me.impuestoField = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer writes Decimal values in invariant culture, with a period as the decimal
    ''' separator whatever the machine's locale.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property tasa() As Decimal
        Get
            Return Me.tasaField
        End Get
        Set
            Me.tasaField = value
        End Set
    End Property

    ''' <summary>
    ''' Like tasa, this is always written, because a Decimal has no null state the serializer could
    ''' skip; nothing here checks it against tasa.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set
            Me.importeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same lazy pattern as in the other classes, but with a separate Shared field typed to
    ''' ComprobanteImpuestosTraslado.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosTraslado))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' The result is one element carrying the impuesto, tasa and importe attributes.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Serializer.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Serialize = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Any exception from parsing, including a bad decimal attribute value, is caught and returned
    ''' through the exception parameter.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As System.Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' A missing tasa or importe attribute leaves that value at 0 rather than raising an error.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosTraslado)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' The caller's exception argument is overwritten on every call, even when the save succeeds.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch e As System.Exception
            exception = e
            SaveToFile = False
        End Try
    End Function

    ''' <summary>
    ''' Each save replaces the whole file; instances are never appended to an existing document.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlText As String = Serialize
            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            sw = fi.CreateText
            sw.WriteLine(xmlText)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The result is True only if both reading the file and parsing its XML succeed.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch e As System.Exception
            exception = e
            LoadFromFile = False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As System.Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Any failure to open, read or parse the file propagates; the Boolean overloads above convert
    ''' it into a return value.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close
            file.Close
            LoadFromFile = Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' All three fields are copied by value here, since the two Decimals are value types and only
    ''' impuestoField could be a shared reference.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteImpuestosTraslado
        Return CType(Me.MemberwiseClone,ComprobanteImpuestosTraslado)
    End Function
End Class

End Namespace
