' Six classes turn parts of one XML schema namespace into objects and back through XmlSerializer:
' RetencionesReceptor holds one of two child element types, RetencionesPeriodo holds three
' integers, and RetencionesTotales holds four decimals plus a list of
' RetencionesTotalesImpRetenidos lines. Each class has the same helper set: a lazily built shared
' serializer, Serialize to a string, three Deserialize overloads, two SaveToFile and three
' LoadFromFile overloads. Saving runs SaveToFile, then Serialize, then writes the file; loading
' reads the whole file as text, then Deserialize(String) parses it. The Boolean overloads wrap the
' throwing ones and report failure through ByRef outputs. Each class caches its own serializer in
' a Shared field, used by all of its instances and by no other class.
Option Strict On
Option Explicit On

Namespace EntityObjects.cfdRetencionV1
''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesReceptor
    
    ''' <summary>
    ''' Holds a RetencionesReceptorExtranjero or a RetencionesReceptorNacional. The XmlElement
    ''' attributes on Item pick the element name from the runtime type, "Extranjero" or "Nacional",
    ''' and on reading the element name picks which type is built.
    ''' </summary>
    Private itemField As Object
    
    ''' <summary>
    ''' Written as an attribute and stored apart from itemField, so setting one never changes the
    ''' other; nothing here keeps them in step.
    ''' </summary>
    Private nacionalidadField As RetencionesReceptorNacionalidad
    
    ''' <summary>
    ''' Stays Nothing until the Serializer property first runs, then is reused by every instance of
    ''' RetencionesReceptor.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Extranjero", GetType(RetencionesReceptorExtranjero)),  _
     System.Xml.Serialization.XmlElementAttribute("Nacional", GetType(RetencionesReceptorNacional))>  _
    Public Property Item() As Object
        Get
            ' Typed As Object, so callers must test the runtime type (TypeOf ... Is) before using
            ' the members of either choice.
            Return Me.itemField
        End Get
        Set
            ' Any object is accepted here; a type other than the two mapped ones is only rejected
            ' later, when XmlSerializer throws during Serialize.
            Me.itemField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Nacionalidad() As RetencionesReceptorNacionalidad
        Get
            Return Me.nacionalidadField
        End Get
        Set
            Me.nacionalidadField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Building an XmlSerializer inspects the whole type graph, here including both Item
            ' choices, so it is built on first use and kept for every later Serialize and
            ' Deserialize.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesReceptor))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' The XML is produced in memory so it can be returned as a string without touching the
            ' disk.
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ' After writing, the stream position sits at the end; without rewinding, ReadToEnd
            ' would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            ' The result is a whole document rooted at this class's element, not a fragment meant
            ' for pasting into a larger document.
            Return sr.ReadToEnd()
        Finally
            ' Disposing sr also closes ms; the separate check on ms covers the case where
            ' Serialize threw before sr was created.
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared first, so on failure obj is Nothing rather than the caller's
        ' earlier object, and on success exception is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            ' Any failure is caught here, including malformed XML, a wrong root element or a
            ' Nothing input, and comes back as False plus the exception.
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor) As Boolean
        ' Same as the three-argument form, but the exception is dropped, so the caller learns only
        ' True or False.
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptor
        Dim sr As System.IO.StringReader = Nothing
        Try
            ' StringReader throws ArgumentNullException when xml is Nothing; through the Boolean
            ' overloads that becomes a False result.
            sr = New System.IO.StringReader(xml)
            ' XmlReader.Create with default settings rejects input that contains a DTD, so such
            ' documents fail here.
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' Serializer.Deserialize returns Object, so Option Strict needs the CType; this
            ' serializer only builds RetencionesReceptor, so the cast holds whenever the read
            ' succeeds.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesReceptor)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' This calls the Sub overload through an overridable call, so a subclass that overrides
    ''' SaveToFile(String) also changes what this Boolean form does.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' Serializing before the file is opened means a serialization error throws without
            ' creating or truncating the target file.
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            ' CreateText creates the file or overwrites an existing one, writing UTF-8; a missing
            ' folder makes it throw.
            sw = fi.CreateText
            ' WriteLine adds a line break after the document; LoadFromFile later reads it back as
            ' trailing whitespace, which the XML reader accepts.
            sw.WriteLine(xmlString)
            ' Close flushes the text on the normal path; the Dispose in Finally only matters when
            ' WriteLine throws first.
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' Cleared first, so a missing file or a parse error hands the caller Nothing and the
        ' exception rather than a stale object.
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor) As Boolean
        Dim exception As System.Exception = Nothing
        ' A convenience overload for callers that only need success or failure; the exception is
        ' dropped.
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptor
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open throws FileNotFoundException for a missing file instead of creating
            ' one, and FileAccess.Read lets a read-only file be loaded.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            ' The whole file is read into one string before parsing, so the file can be closed
            ' before Deserialize runs.
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' Parsing happens after both readers are closed, so an XML error is raised with the
            ' file handle already released.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesReceptorExtranjero
    
    ''' <summary>
    ''' A plain string with no checks, written as an attribute of whichever element carries this
    ''' object.
    ''' </summary>
    Private numRegIdTribField As String
    
    ''' <summary>
    ''' A Nothing value is left out of the XML, and an attribute missing on read leaves the field
    ''' Nothing.
    ''' </summary>
    Private nomDenRazSocRField As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property NumRegIdTrib() As String
        Get
            Return Me.numRegIdTribField
        End Get
        Set
            Me.numRegIdTribField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property NomDenRazSocR() As String
        Get
            Return Me.nomDenRazSocRField
        End Get
        Set
            Me.nomDenRazSocRField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' This serializer roots the document at this class itself, so its standalone
                ' output uses a different element name from the Extranjero element that
                ' RetencionesReceptor nests.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesReceptorExtranjero))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            ' Serialize is Overridable and SaveToFile calls it, so an override here also changes
            ' what is written to disk.
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorExtranjero, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' obj is set only after Deserialize returns, so a parse error leaves the Nothing assigned
        ' here.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorExtranjero) As Boolean
        Dim exception As System.Exception = Nothing
        ' Forwards to the three-argument form and drops the exception it reports.
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptorExtranjero
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' XmlSerializer ignores attributes and elements it does not map, so an extra attribute
            ' in the input still yields an object rather than an error.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesReceptorExtranjero)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Any error from Serialize, CreateText or WriteLine is caught and returned through
            ' exception with False.
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            ' An existing file at fileName is overwritten as soon as CreateText runs.
            sw = fi.CreateText
            sw.WriteLine(xmlString)
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorExtranjero, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' A missing file, a locked file and invalid XML all end here as False with the
            ' matching exception.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorExtranjero) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptorExtranjero
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' StreamReader detects a byte order mark, so a file saved as UTF-8 by SaveToFile reads
            ' back with the same text.
            sr = New System.IO.StreamReader(fs)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' Same parsing path as a string given to Deserialize, so both entry points accept and
            ' reject the same input.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesReceptorNacional
    
    ''' <summary>
    ''' RFCRecep, NomDenRazSocR and CURPR are unchecked strings written as attributes; any one left
    ''' Nothing is left out of the XML.
    ''' </summary>
    Private rFCRecepField As String
    
    Private nomDenRazSocRField As String
    
    ''' <summary>
    ''' Nothing ties this value to the other two; each attribute is written or omitted on its own.
    ''' </summary>
    Private cURPRField As String
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property RFCRecep() As String
        Get
            Return Me.rFCRecepField
        End Get
        Set
            Me.rFCRecepField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property NomDenRazSocR() As String
        Get
            Return Me.nomDenRazSocRField
        End Get
        Set
            Me.nomDenRazSocRField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property CURPR() As String
        Get
            Return Me.cURPRField
        End Get
        Set
            Me.cURPRField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Kept apart from RetencionesReceptor's serializer even though that one also maps
                ' this type; each class builds and caches its own.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesReceptorNacional))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' Disposed in Finally, so the memory is released whether or not Serialize succeeds.
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ' Rewinds so that the reader starts at the first byte written rather than at the end
            ' of the stream.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorNacional, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' A successful call replaces obj with a new instance; the object the caller passed in
            ' is never filled in or modified.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorNacional) As Boolean
        Dim exception As System.Exception = Nothing
        ' Returns only the success flag; use the three-argument form when the cause of a failure
        ' is needed.
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptorNacional
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' A document whose root element does not match this class makes the serializer throw
            ' InvalidOperationException, which the Boolean overloads turn into False.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesReceptorNacional)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Goes through the Overridable Sub, so overrides of the single-argument form are
            ' honoured here too.
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            ' Overwrites without asking; the previous content at fileName is lost once this call
            ' returns.
            sw = fi.CreateText
            sw.WriteLine(xmlString)
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorNacional, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Any exception from opening, reading or parsing the file is reported here instead of
            ' being thrown.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorNacional) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptorNacional
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Opened read-only; the exclusive default sharing for reads means a writer holding the
            ' file open makes this call throw.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' Both readers are already closed, so only the string is left to parse.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesPeriodo
    
    ''' <summary>
    ''' An Integer attribute with no Specified flag, so it is always written, as "0" on a new
    ''' instance.
    ''' </summary>
    Private mesIniField As Integer
    
    ''' <summary>
    ''' Setters take any Integer with no range or order check: MesIni = 3 and MesFin = 5 are written
    ''' as "3" and "5", and MesFin below MesIni is accepted as it is.
    ''' </summary>
    Private mesFinField As Integer
    
    ''' <summary>
    ''' On reading, a non-integer attribute value such as "abc" makes Deserialize throw
    ''' InvalidOperationException, wrapping the parse error.
    ''' </summary>
    Private ejercField As Integer
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MesIni() As Integer
        Get
            ' Plain stored value; nothing here derives it from or checks it against MesFin or
            ' Ejerc.
            Return Me.mesIniField
        End Get
        Set
            Me.mesIniField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MesFin() As Integer
        Get
            Return Me.mesFinField
        End Get
        Set
            Me.mesFinField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Ejerc() As Integer
        Get
            Return Me.ejercField
        End Get
        Set
            Me.ejercField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Created on first use only; later calls for RetencionesPeriodo reuse it.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesPeriodo))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' The XML is built in memory; only SaveToFile puts it on disk.
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ' Without this rewind the reader would start at the end and return no text.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' obj keeps the Nothing set just above whenever this call throws.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesPeriodo
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' The CType is needed under Option Strict because the serializer returns Object.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesPeriodo)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Uses the Overridable Sub, so a subclass override changes this form too.
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            ' Creates or truncates the target, then writes the text as UTF-8.
            sw = fi.CreateText
            sw.WriteLine(xmlString)
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Wraps the throwing overload; failures come back as False with the exception.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesPeriodo
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' A missing file raises FileNotFoundException, which the Boolean overloads catch.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' Parses the text exactly as Deserialize(String) would for the same string.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesTotales
    
    ''' <summary>
    ''' Each list item is written as its own ImpRetenidos element directly under this one, with no
    ''' wrapper element; an empty list writes none.
    ''' </summary>
    Private impRetenidosField As System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
    
    ''' <summary>
    ''' Decimal attributes are written and read with the invariant culture, so the separator is
    ''' always a dot: 1500.75 is written as "1500.75" whatever the machine's locale.
    ''' </summary>
    Private montoTotOperacionField As Decimal
    
    Private montoTotGravField As Decimal
    
    Private montoTotExentField As Decimal
    
    ''' <summary>
    ''' A stored value, not a sum: lines with montoRet 10 and 5 leave this at whatever was set, so
    ''' the caller must set 15 itself.
    ''' </summary>
    Private montoTotRetField As Decimal
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor and runs it when reading, so a freshly
    ''' parsed object starts with an empty list before the elements are added.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' Ensures a new instance never has a Nothing list, so callers can call Add on ImpRetenidos
        ' straight away.
        Me.impRetenidosField = New System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
    End Sub
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ImpRetenidos")>  _
    Public Property ImpRetenidos() As System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
        Get
            ' Returns the live list, not a copy, so Add or Remove on it changes what Serialize
            ' writes next.
            Return Me.impRetenidosField
        End Get
        Set
            ' Accepts Nothing; Serialize then writes no ImpRetenidos elements, and
            ' ImpRetenidos.Add would throw NullReferenceException until a list is set again.
            Me.impRetenidosField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property montoTotOperacion() As Decimal
        Get
            ' Attribute names come from the property names as written, so renaming
            ' montoTotOperacion or its siblings changes the XML the class reads and writes.
            Return Me.montoTotOperacionField
        End Get
        Set
            ' No sign or range check: a negative amount is stored and written unchanged.
            Me.montoTotOperacionField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property montoTotGrav() As Decimal
        Get
            Return Me.montoTotGravField
        End Get
        Set
            Me.montoTotGravField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property montoTotExent() As Decimal
        Get
            Return Me.montoTotExentField
        End Get
        Set
            Me.montoTotExentField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property montoTotRet() As Decimal
        Get
            Return Me.montoTotRetField
        End Get
        Set
            Me.montoTotRetField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Covers the nested RetencionesTotalesImpRetenidos type too, since it is part of
                ' this class's graph.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesTotales))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' The whole document, list included, is built in memory before any text is returned.
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ' Rewinds before reading; otherwise the list and totals would be written but the
            ' returned string would be empty.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotales, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' On success obj holds a new object whose list contains one item per ImpRetenidos
            ' element, in document order.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotales) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesTotales
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' Repeated ImpRetenidos elements are added to the list that the constructor created.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesTotales)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Errors from any step of saving come back through exception with False.
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            ' Overwrites an existing file at fileName.
            sw = fi.CreateText
            sw.WriteLine(xmlString)
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotales, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Reports a missing or unreadable file, or invalid XML, as False with the exception.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotales) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesTotales
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open never creates the file; a missing path throws.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' Text is parsed only after the file has been fully read and closed.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesTotalesImpRetenidos
    
    ''' <summary>
    ''' Written only while BaseRetSpecified is True; setting a value alone is not enough.
    ''' </summary>
    Private baseRetField As Decimal
    
    ''' <summary>
    ''' XmlSerializer pairs this flag with BaseRet by its name: True writes the attribute, and on
    ''' reading it is set True only when the attribute was present.
    ''' </summary>
    Private baseRetFieldSpecified As Boolean
    
    Private impuestoField As RetencionesTotalesImpRetenidosImpuesto
    
    ''' <summary>
    ''' Same pairing for Impuesto: the enum attribute is written only while this flag is True.
    ''' </summary>
    Private impuestoFieldSpecified As Boolean
    
    ''' <summary>
    ''' A Decimal with no Specified flag, so it is always written, as "0" when never set.
    ''' </summary>
    Private montoRetField As Decimal
    
    ''' <summary>
    ''' Always written as the enum's XML name; a value matching no member of
    ''' RetencionesTotalesImpRetenidosTipoPagoRet makes Serialize throw InvalidOperationException.
    ''' </summary>
    Private tipoPagoRetField As RetencionesTotalesImpRetenidosTipoPagoRet
    
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BaseRet() As Decimal
        Get
            Return Me.baseRetField
        End Get
        Set
            ' Does not touch the flag: after BaseRet = 100 with BaseRetSpecified still False,
            ' Serialize leaves BaseRet out entirely.
            Me.baseRetField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property BaseRetSpecified() As Boolean
        Get
            ' After Deserialize, False means the attribute was absent and BaseRet holds 0, not a
            ' parsed value.
            Return Me.baseRetFieldSpecified
        End Get
        Set
            ' Setting True with BaseRet never assigned writes BaseRet="0".
            Me.baseRetFieldSpecified = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Impuesto() As RetencionesTotalesImpRetenidosImpuesto
        Get
            Return Me.impuestoField
        End Get
        Set
            ' As with BaseRet, ImpuestoSpecified must also be set True before this value appears
            ' in the XML.
            Me.impuestoField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ImpuestoSpecified() As Boolean
        Get
            ' False after reading means no Impuesto attribute was present; Impuesto then holds the
            ' enum's default value.
            Return Me.impuestoFieldSpecified
        End Get
        Set
            Me.impuestoFieldSpecified = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property montoRet() As Decimal
        Get
            Return Me.montoRetField
        End Get
        Set
            ' Nothing here adds this amount into RetencionesTotales.montoTotRet.
            Me.montoRetField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TipoPagoRet() As RetencionesTotalesImpRetenidosTipoPagoRet
        Get
            Return Me.tipoPagoRetField
        End Get
        Set
            Me.tipoPagoRetField = Value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built once per class on first use, like the other classes' serializers.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesTotalesImpRetenidos))
            End If
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        '· Serializa el actual objeto en un (string) XML
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' Memory stream only; disposed in Finally whether Serialize succeeds or throws.
            ms = New System.IO.MemoryStream
            '· Serializamos el objeto en el stream de memoria
            Serializer.Serialize(ms, Me)
            ' Rewinds so that ReadToEnd returns the document just written.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            '· a partir del Stream rescatamos el string
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '· Métodos estáticos
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotalesImpRetenidos, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' On failure the Nothing assigned above stays in obj.
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotalesImpRetenidos) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesTotalesImpRetenidos
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Dim XmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)
            ' An unknown TipoPagoRet or Impuesto name in the input makes the serializer throw,
            ' which the Boolean overloads turn into False.
            Return CType(Serializer.Deserialize(XmlReader), RetencionesTotalesImpRetenidos)
        Finally
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Errors from Serialize, for example an undefined enum value, come back as False
            ' rather than being thrown.
            SaveToFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' An invalid enum value fails here, before the file is opened, so an existing file is
            ' left untouched.
            Dim xmlString As String = Serialize()
            Dim fi As New System.IO.FileInfo(fileName)
            sw = fi.CreateText
            sw.WriteLine(xmlString)
            sw.Close()
        Finally
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotalesImpRetenidos, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Any failure, whether the file is missing or the XML is invalid, leaves obj Nothing
            ' and returns False.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotalesImpRetenidos) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesTotalesImpRetenidos
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' Read-only open; a missing file throws instead of being created.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xmlString As String = sr.ReadToEnd
            sr.Close()
            fs.Close()
            ' The Specified flags are set from which attributes were present in the text being
            ' parsed.
            Return Deserialize(xmlString)
        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

End Namespace
