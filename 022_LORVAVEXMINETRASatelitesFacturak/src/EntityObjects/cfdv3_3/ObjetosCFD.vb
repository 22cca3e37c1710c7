' Defines five XML-serializable classes whose properties map to attributes, element lists or raw
' child elements in one shared XML namespace, and gives every class the same set of helpers for
' turning an instance into a string or file and back. ComprobanteImpuestos holds lists of
' ComprobanteImpuestosRetencion and ComprobanteImpuestosTraslado, so serializing it writes those
' entries nested inside it. The other classes hold only scalar attributes or, in
' ComprobanteComplemento, raw XmlElement nodes. In each class the helpers funnel into two core
' routines: Serialize(encoding) writes through a lazily created shared XmlSerializer, and
' Deserialize(xml) reads a string back through that same serializer. The file helpers wrap those
' routines in file I/O, and each throwing method has a Boolean overload that catches the exception
' and hands it back through a ByRef parameter.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
''' <summary>
''' AnonymousType:=True means the serializer treats this class as an inline type with no named
''' schema type, and Namespace places its members in the namespace given here. Every class below
''' uses the same attribute set and the same helper layout.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0"),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoParteInformacionAduanera
    ''' <summary>
    ''' Backing value for the NumeroPedimento attribute. When it is Nothing, XmlSerializer leaves
    ''' the attribute out of the output entirely.
    ''' </summary>
    Private numeroPedimentoField As String
    ''' <summary>
    ''' One serializer shared by all instances of this class. It stays Nothing until the Serializer
    ''' property first needs it.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances while
    ''' deserializing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Written as an attribute on this class's element, not as a child element.
    ''' </summary>
    <XmlAttribute()>
    Public Property NumeroPedimento() As String
        Get
            Return numeroPedimentoField
        End Get
        Set(value As String)
            numeroPedimentoField = value
        End Set
    End Property

    ''' <summary>
    ''' Every Serialize and Deserialize call in this class goes through this property, so they all
    ''' share one cached serializer.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Building an XmlSerializer is costly because it generates serialization code for the
            ' type. Doing it only once per class keeps repeated calls cheap.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParteInformacionAduanera))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes this instance into an in-memory stream and reads it back as text. The encoding
    ''' argument only reaches XmlWriterSettings, which controls the encoding the writer produces and
    ''' declares.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Text.Encoding) As String
        Dim Reader As IO.StreamReader = Nothing
        Dim Stream As IO.MemoryStream = Nothing
        Try
            Stream = New IO.MemoryStream()
            Dim Settings As New System.Xml.XmlWriterSettings()
            ' For example, passing UTF8 (what the parameterless overload does) makes the writer
            ' emit UTF-8 bytes into the stream.
            Settings.Encoding = encoding

            ' The writer wraps the memory stream directly, so everything Serializer.Serialize
            ' produces lands in Stream.
            Dim Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Settings)
            Serializer.Serialize(Writer, Me)

            ' After writing, the position sits at the end of the stream. Without rewinding to
            ' zero, ReadToEnd would start at the end and return nothing.
            Stream.Seek(0, IO.SeekOrigin.Begin)
            ' StreamReader decodes the bytes just written back into a .NET string.
            Reader = New IO.StreamReader(Stream)
            ' The return value is computed before the Finally block runs, so disposing the reader
            ' and stream afterwards does not affect the returned string.
            Return Reader.ReadToEnd()
        Finally
            ' The reader is disposed first. Disposing the stream again afterwards is harmless,
            ' since MemoryStream tolerates repeated disposal.
            If Reader IsNot Nothing Then Reader.Dispose()
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Convenience overload that fixes the encoding to UTF-8.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Non-throwing form of Deserialize. Success returns True and fills obj. Any failure returns
    ''' False, leaves obj as Nothing and puts the caught exception in the exception argument.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
        exception = Nothing
        ' obj is cleared before the attempt, so a caller that reuses a variable never sees a stale
        ' object after a failed parse.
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
    ''' Same as the three-argument overload, but the exception is dropped, so the caller learns only
    ''' True or False.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    ''' <summary>
    ''' Throwing form that every other Deserialize and LoadFromFile path ends in. A null xml makes
    ''' the StringReader constructor throw ArgumentNullException, and XML the serializer cannot map
    ''' raises InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ComprobanteConceptoParteInformacionAduanera
        Dim Reader As IO.StringReader = Nothing
        Try
            Reader = New IO.StringReader(xml)
            ' DirectCast cannot fail here in normal use, because the shared serializer was built
            ' for exactly this type and returns an instance of it.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(Reader)), ComprobanteConceptoParteInformacionAduanera)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Non-throwing save: it returns False and hands back the exception for any failure in
    ''' serializing, opening or writing the file.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, encoding As Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Defaults the encoding to UTF-8 and keeps the exception-returning behaviour.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    ''' <summary>
    ''' Throwing save with UTF-8 encoding. Any I/O or serialization error propagates to the caller.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Builds the whole XML string first, then writes it out. If serialization fails, the target
    ''' file is never opened or touched.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Text.Encoding)
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Append:=False truncates an existing file, so each save replaces the previous
            ' content. The file itself is opened with UTF-8, separately from the encoding passed
            ' to Serialize above.
            writer = New IO.StreamWriter(fileName, False, Text.Encoding.UTF8)
            ' WriteLine adds a line terminator after the XML text.
            writer.WriteLine(xml)
            ' Close flushes buffered text to disk. The Dispose in Finally still runs, which
            ' matters only when an exception skips this line.
            writer.Close()
        Finally
            If Not writer Is Nothing Then writer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Non-throwing load. It mirrors the Deserialize(xml, obj, exception) contract: obj is Nothing
    ''' and exception is set whenever it returns False.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Defaults the file encoding to UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    ''' <summary>
    ''' Discards the exception and returns only success or failure.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParteInformacionAduanera) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    ''' <summary>
    ''' Throwing load that reads the file as UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoParteInformacionAduanera
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Reads the entire file into memory as one string and then delegates to Deserialize(xml), so
    ''' parse errors surface exactly as they do for string input.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding) As ComprobanteConceptoParteInformacionAduanera
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            ' FileMode.Open requires an existing file and throws FileNotFoundException otherwise.
            ' FileAccess.Read means a read-only file can still be loaded.
            file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            ' The encoding argument decides how the file's bytes become text. StreamReader still
            ' honours a byte order mark if the file has one.
            sr = New IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            ' Both streams are already closed, and Deserialize only needs the string that was
            ' read.
            Return Deserialize(xml)
        Finally
            ' This cleanup matters only when an exception escapes before the explicit Close calls.
            ' Disposing an already closed stream is harmless.
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class

''' <summary>
''' Carries the tax block: two ordered element lists plus two optional decimal totals written as
''' attributes.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0"),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestos
    ''' <summary>
    ''' Serialized as a wrapper element named Retenciones, with one Retencion child per entry.
    ''' </summary>
    Private retencionesField As List(Of ComprobanteImpuestosRetencion)
    ''' <summary>
    ''' Serialized as a wrapper element named Traslados, with one Traslado child per entry.
    ''' </summary>
    Private trasladosField As List(Of ComprobanteImpuestosTraslado)
    Private totalImpuestosRetenidosField As Decimal
    ''' <summary>
    ''' Companion flag for totalImpuestosRetenidosField. XmlSerializer writes the total attribute
    ''' only while the flag is True, and sets the flag itself when the attribute is present on
    ''' input.
    ''' </summary>
    Private totalImpuestosRetenidosFieldSpecified As Boolean
    Private totalImpuestosTrasladadosField As Decimal
    ''' <summary>
    ''' Works the same way for the transferred total. For example, setting TotalImpuestosTrasladados
    ''' to 16.00 while leaving this flag False produces no TotalImpuestosTrasladados attribute at
    ''' all.
    ''' </summary>
    Private totalImpuestosTrasladadosFieldSpecified As Boolean
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Both lists start out empty rather than Nothing. XmlSerializer writes an empty wrapper
    ''' element for an empty list but omits the wrapper for a Nothing list, so assigning Nothing is
    ''' how a caller drops Retenciones or Traslados from the output.
    ''' </summary>
    Public Sub New()
        trasladosField = New List(Of ComprobanteImpuestosTraslado)()
        retencionesField = New List(Of ComprobanteImpuestosRetencion)()
    End Sub

    ''' <summary>
    ''' Order:=0 and Order:=1 make Retenciones always precede Traslados in the output. Once any
    ''' member carries Order, XmlSerializer requires every element-mapped member of the class to
    ''' carry one. IsNullable:=False means a null entry is not written as a nil element.
    ''' </summary>
    <XmlArray(Order:=0), XmlArrayItem("Retencion", IsNullable:=False)>
    Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
        Get
            Return retencionesField
        End Get
        Set(value As List(Of ComprobanteImpuestosRetencion))
            retencionesField = value
        End Set
    End Property

    <XmlArray(Order:=1), XmlArrayItem("Traslado", IsNullable:=False)>
    Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
        Get
            Return trasladosField
        End Get
        Set(value As List(Of ComprobanteImpuestosTraslado))
            trasladosField = value
        End Set
    End Property

    ''' <summary>
    ''' The value is written in invariant culture, so 1234.5 becomes "1234.5" regardless of the
    ''' machine's locale. It is emitted only when TotalImpuestosRetenidosSpecified is True.
    ''' </summary>
    <XmlAttribute()>
    Public Property TotalImpuestosRetenidos() As Decimal
        Get
            Return totalImpuestosRetenidosField
        End Get
        Set(value As Decimal)
            totalImpuestosRetenidosField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer recognises it purely by the
    ''' naming pattern of the property name plus "Specified".
    ''' </summary>
    <XmlIgnore()>
    Public Property TotalImpuestosRetenidosSpecified() As Boolean
        Get
            Return totalImpuestosRetenidosFieldSpecified
        End Get
        Set(value As Boolean)
            totalImpuestosRetenidosFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when TotalImpuestosTrasladadosSpecified is True. A value of 0 with the flag set
    ''' is still written, as "0".
    ''' </summary>
    <XmlAttribute()>
    Public Property TotalImpuestosTrasladados() As Decimal
        Get
            Return totalImpuestosTrasladadosField
        End Get
        Set(value As Decimal)
            totalImpuestosTrasladadosField = value
        End Set
    End Property

    ''' <summary>
    ''' Callers that set TotalImpuestosTrasladados must also set this to True, or the total is
    ''' silently left out of the serialized XML.
    ''' </summary>
    <XmlIgnore()>
    Public Property TotalImpuestosTrasladadosSpecified() As Boolean
        Get
            Return totalImpuestosTrasladadosFieldSpecified
        End Get
        Set(value As Boolean)
            totalImpuestosTrasladadosFieldSpecified = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' This cache is separate from the other classes' caches. Its serializer also covers
            ' the Retencion and Traslado item types reachable through the lists.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same memory-stream round trip as in ComprobanteConceptoParteInformacionAduanera.Serialize.
    ''' The nested Retencion and Traslado entries are written inside this element.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Text.Encoding) As String
        Dim Reader As IO.StreamReader = Nothing
        Dim Stream As IO.MemoryStream = Nothing
        Try
            Stream = New IO.MemoryStream()
            Dim Settings As New System.Xml.XmlWriterSettings()
            Settings.Encoding = encoding

            Dim Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Settings)
            Serializer.Serialize(Writer, Me)

            ' Rewinding is required here as well. Otherwise ReadToEnd returns an empty string.
            Stream.Seek(0, IO.SeekOrigin.Begin)
            Reader = New IO.StreamReader(Stream)
            Return Reader.ReadToEnd()
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Function
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Try-style wrapper: it returns False with obj = Nothing and the exception captured, and does
    ''' not throw.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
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
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    ''' <summary>
    ''' Lists missing from the input stay as the empty lists the constructor created. Totals missing
    ''' from the input leave their Specified flags False.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestos
        Dim Reader As IO.StringReader = Nothing
        Try
            Reader = New IO.StringReader(xml)
            ' The cast matches the type the shared serializer was built for.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(Reader)), ComprobanteImpuestos)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, encoding As Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Serializes fully before opening the file, so a serialization error leaves any existing file
    ''' intact.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Text.Encoding)
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' Overwrites any existing file and always writes UTF-8 text.
            writer = New IO.StreamWriter(fileName, False, Text.Encoding.UTF8)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then writer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' On False, obj is Nothing and exception holds the error from opening, reading or parsing.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestos
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Loads the whole file into a string and hands it to Deserialize(xml).
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding) As ComprobanteImpuestos
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            ' Throws FileNotFoundException when the path does not exist, because FileMode.Open
            ' never creates a file.
            file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            sr = New IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Deserialize(xml)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class

''' <summary>
''' One retention entry. Both properties are written as attributes, and the type appears inside
''' ComprobanteImpuestos as a Retencion element.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0"),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestosRetencion
    Private impuestoField As String
    ''' <summary>
    ''' Decimal has no Specified companion here, so Importe is always written, even when it is 0.
    ''' </summary>
    Private importeField As Decimal
    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    <XmlAttribute()>
    Public Property Impuesto() As String
        Get
            Return impuestoField
        End Get
        Set(value As String)
            impuestoField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property Importe() As Decimal
        Get
            Return importeField
        End Get
        Set(value As Decimal)
            importeField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Used only when this class is serialized on its own. Nesting inside
            ' ComprobanteImpuestos goes through that class's serializer instead.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces XML whose root is this entry alone, independent of any enclosing tax block.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Text.Encoding) As String
        Dim Reader As IO.StreamReader = Nothing
        Dim Stream As IO.MemoryStream = Nothing
        Try
            Stream = New IO.MemoryStream()
            Dim Settings As New System.Xml.XmlWriterSettings()
            Settings.Encoding = encoding

            Dim Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Settings)
            Serializer.Serialize(Writer, Me)

            Stream.Seek(0, IO.SeekOrigin.Begin)
            Reader = New IO.StreamReader(Stream)
            Return Reader.ReadToEnd()
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Function
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Catches every exception type, including argument errors, and reports all of them the same
    ''' way through False.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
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
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    ''' <summary>
    ''' An input whose root element the serializer does not recognise throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestosRetencion
        Dim Reader As IO.StringReader = Nothing
        Try
            Reader = New IO.StringReader(xml)
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(Reader)), ComprobanteImpuestosRetencion)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, encoding As Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Writes with Append:=False, so the file holds only this entry after the call.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Text.Encoding)
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            writer = New IO.StreamWriter(fileName, False, Text.Encoding.UTF8)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then writer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' On failure, obj is Nothing and exception is set, the same contract as every other
    ''' LoadFromFile overload with these arguments.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestosRetencion
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Decodes the file with the given encoding, then parses the resulting text.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding) As ComprobanteImpuestosRetencion
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            sr = New IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Deserialize(xml)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class

''' <summary>
''' One transfer entry with four attributes, nested in ComprobanteImpuestos as a Traslado element.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0"),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestosTraslado
    Private impuestoField As String
    ''' <summary>
    ''' Enum-typed attribute. With no Specified companion it is always emitted, and when never
    ''' assigned it carries the enum's default member.
    ''' </summary>
    Private tipoFactorField As c_TipoFactor
    ''' <summary>
    ''' Decimal attribute written in invariant culture. A value of 0.160000, for example, is written
    ''' with its stored scale, as "0.160000".
    ''' </summary>
    Private tasaOCuotaField As Decimal
    ''' <summary>
    ''' Always emitted because it has no Specified flag. An unset amount appears as "0".
    ''' </summary>
    Private importeField As Decimal
    Private Shared sSerializer As XmlSerializer

    Public Sub New()
    End Sub

    <XmlAttribute()>
    Public Property Impuesto() As String
        Get
            Return impuestoField
        End Get
        Set(value As String)
            impuestoField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property TipoFactor() As c_TipoFactor
        Get
            Return tipoFactorField
        End Get
        Set(value As c_TipoFactor)
            tipoFactorField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property TasaOCuota() As Decimal
        Get
            Return tasaOCuotaField
        End Get
        Set(value As Decimal)
            tasaOCuotaField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property Importe() As Decimal
        Get
            Return importeField
        End Get
        Set(value As Decimal)
            importeField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Serializer for this type on its own. Reading a lone Traslado element requires this
            ' standalone form.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTraslado))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same round trip as the other Serialize methods. The output root is this entry by itself.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Text.Encoding) As String
        Dim Reader As IO.StreamReader = Nothing
        Dim Stream As IO.MemoryStream = Nothing
        Try
            Stream = New IO.MemoryStream()
            Dim Settings As New System.Xml.XmlWriterSettings()
            Settings.Encoding = encoding

            Dim Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Settings)
            Serializer.Serialize(Writer, Me)

            ' The stream must be rewound after writing, or the read-back starts at the end and
            ' returns nothing.
            Stream.Seek(0, IO.SeekOrigin.Begin)
            Reader = New IO.StreamReader(Stream)
            Return Reader.ReadToEnd()
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Function
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Failure never throws out of this overload. It returns False with obj cleared and the
    ''' exception reported.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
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
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    ''' <summary>
    ''' An enum attribute value that does not match a c_TipoFactor member makes XmlSerializer throw
    ''' InvalidOperationException here.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestosTraslado
        Dim Reader As IO.StringReader = Nothing
        Try
            Reader = New IO.StringReader(xml)
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(Reader)), ComprobanteImpuestosTraslado)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, encoding As Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' The whole XML string is built before the file is created or truncated.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Text.Encoding)
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            writer = New IO.StreamWriter(fileName, False, Text.Encoding.UTF8)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then writer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reports any failure through the exception argument with obj left as Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestosTraslado
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Reads everything into memory before parsing, so the file handle is released before
    ''' Deserialize runs.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding) As ComprobanteImpuestosTraslado
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            sr = New IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Deserialize(xml)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class

''' <summary>
''' Holds arbitrary child elements that have no mapped property, keeping them as raw XmlElement
''' nodes.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0"),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteComplemento
    ''' <summary>
    ''' Starts as an empty list from the constructor, so an instance with no children serializes
    ''' with no child elements.
    ''' </summary>
    Private anyField As List(Of System.Xml.XmlElement)
    Private Shared sSerializer As XmlSerializer

    Public Sub New()
        ' Creating the list up front lets callers Add nodes without first checking for Nothing.
        anyField = New List(Of System.Xml.XmlElement)()
    End Sub

    ''' <summary>
    ''' XmlAnyElement with no name collects every child element the serializer cannot map elsewhere.
    ''' This class has no other element members, so every child element ends up here on read and is
    ''' written back unchanged on write.
    ''' </summary>
    <XmlAnyElement()>
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            Return anyField
        End Get
        Set(value As List(Of System.Xml.XmlElement))
            anyField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Cached like the other classes. Because its content is untyped XmlElement nodes, this
            ' serializer needs no knowledge of the complement elements' own types.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteComplemento))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' The raw nodes in Any are written out as-is under this element, with their own names and
    ''' namespaces.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Text.Encoding) As String
        Dim Reader As IO.StreamReader = Nothing
        Dim Stream As IO.MemoryStream = Nothing
        Try
            Stream = New IO.MemoryStream()
            Dim Settings As New System.Xml.XmlWriterSettings()
            Settings.Encoding = encoding

            Dim Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Settings)
            Serializer.Serialize(Writer, Me)

            Stream.Seek(0, IO.SeekOrigin.Begin)
            Reader = New IO.StreamReader(Stream)
            Return Reader.ReadToEnd()
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Function
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Try-style parse: it returns True with obj set, or False with obj = Nothing and the exception
    ''' captured.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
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
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    ''' <summary>
    ''' Each child element of the root is parsed into an XmlElement and appended to Any, in document
    ''' order.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As ComprobanteComplemento
        Dim Reader As IO.StringReader = Nothing
        Try
            Reader = New IO.StringReader(xml)
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(Reader)), ComprobanteComplemento)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, encoding As Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Serializes first, then overwrites the file with the resulting UTF-8 text and a trailing line
    ''' break.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Text.Encoding)
        Dim writer As IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            writer = New IO.StreamWriter(fileName, False, Text.Encoding.UTF8)
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If Not writer Is Nothing Then writer.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Never throws. Success or failure is reported through the return value, obj and exception.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    Public Shared Function LoadFromFile(fileName As String) As ComprobanteComplemento
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' Reads the whole file with the given encoding and parses it through Deserialize(xml).
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Text.Encoding) As ComprobanteComplemento
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            sr = New IO.StreamReader(file, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Deserialize(xml)
        Finally
            ' Runs only as a safety net. On the normal path both streams were already closed
            ' above.
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
End Class
End Namespace
