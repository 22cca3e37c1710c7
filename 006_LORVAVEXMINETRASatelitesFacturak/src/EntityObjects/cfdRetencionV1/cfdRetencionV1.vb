' Maps parts of a tax-withholding XML document (reporting period, totals, per-tax withheld
' amounts, and open complement and addenda containers) onto classes that XmlSerializer reads and
' writes, each bound by its XmlType attribute to one shared schema namespace. Every class has the
' same helper set: a lazily built shared XmlSerializer for its own type, Serialize to a string,
' three Deserialize overloads that parse a string, and SaveToFile and LoadFromFile pairs that pass
' through those two. The file helpers hold no XML logic of their own: saving always goes through
' Serialize and loading through Deserialize(String), so an override of Serialize also changes what
' SaveToFile writes. The Boolean-returning overloads wrap the throwing ones, turning any exception
' into False plus an optional out exception.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1

    ''' <summary>
    ''' Holds the reporting period as three integer XML attributes; since none has a Specified
    ''' companion, all three are always written, as "0" when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
    Public Class RetencionesPeriodo
        
        ''' <summary>
        ''' Backs MesIni; an Integer defaults to 0, so a freshly created object serializes
        ''' MesIni="0" rather than leaving it out.
        ''' </summary>
        Private mesIniField As Integer
        
        Private mesFinField As Integer
        
        Private ejercField As Integer
        
        ''' <summary>
        ''' Written as an XML attribute, not a child element, e.g. MesIni=1 becomes MesIni="1" on
        ''' the element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MesIni() As Integer
            Get
                Return Me.mesIniField
            End Get
            Set
                Me.mesIniField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MesFin() As Integer
            Get
                Return Me.mesFinField
            End Get
            Set
                Me.mesFinField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Ejerc() As Integer
            Get
                Return Me.ejercField
            End Get
            Set
                Me.ejercField = value
            End Set
        End Property

        ''' <summary>
        ''' Cached serializer shared by every RetencionesPeriodo instance; it stays Nothing until
        ''' Serializer is first read.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Builds the XmlSerializer only on first use, because constructing one is costly, and
        ''' reuses it on every later Serialize and Deserialize call.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesPeriodo))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes into a MemoryStream and reads the bytes back as text, so the returned string
        ''' is the same document the serializer would write to a file, XML declaration included.
        ''' </summary>
        Public Overridable Function Serialize() As String

            ' Variables locales
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.MemoryStream = Nothing
            ' Stays Nothing if serialization throws; the exception then propagates after the
            ' Finally block has disposed the streams.
            Dim output As String = Nothing

            ' Seeking back to position 0 is required: after Serialize the stream position sits at
            ' the end, and ReadToEnd would otherwise return an empty string.
            Try

                ' Inicializar el objeto memory stream
                writer = New System.IO.MemoryStream()

                ' Serializar este Objeto al memory stream
                Serializer.Serialize(writer, Me)

                ' Ajustar el apuntador del archivo al inicio del memory stream
                writer.Seek(0, System.IO.SeekOrigin.Begin)

                ' Crear un objeto StreamReader para poder leer del Stream (memory stream)
                reader = New System.IO.StreamReader(writer)

                ' Regresar el XML como un string
                output = reader.ReadToEnd

            Finally

                ' The reader is disposed first; it wraps the MemoryStream, so the separate writer
                ' Dispose that follows targets a stream the reader may already have closed.
                If Not reader Is Nothing Then reader.Dispose()
                If Not writer Is Nothing Then writer.Dispose()

            End Try

            Return output

        End Function

        ''' <summary>
        ''' Non-throwing entry point: obj and exception are reset first, so on failure the caller
        ''' gets False, obj = Nothing and the caught exception, and on success True with the parsed
        ''' object.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo, ByRef exception As System.Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' Any parse error, including ArgumentNullException for a Nothing string or an
                ' InvalidOperationException for malformed or empty XML, is caught below instead of
                ' escaping.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Same as the three-argument overload, but the failure reason is thrown away and only the
        ''' Boolean reaches the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        ''' <summary>
        ''' Throwing variant that the other two overloads delegate to; errors go straight to the
        ''' caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesPeriodo

            Dim read As System.IO.StringReader = Nothing

            Try
                read = New System.IO.StringReader(xml)
                ' XmlSerializer.Deserialize returns Object, so CType narrows it; the shared
                ' serializer is built for this exact type, which is what keeps the cast from
                ' failing.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(read)), RetencionesPeriodo)
            Finally
                ' Only the StringReader is disposed here; the XmlReader created over it is not
                ' held in a variable.
                If Not read Is Nothing Then read.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Reports success as a Boolean and puts any I/O or serialization error into exception
        ''' instead of throwing it.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean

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
        ''' Serializes first, so if Serialize throws, no file is created or truncated.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                Dim xmlString As String = Serialize()

                Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' CreateText opens the file for UTF-8 writing and overwrites any existing file at
                ' that path, so earlier contents are lost even when the new XML is shorter.
                streamWriter = xmlfile.CreateText()

                ' WriteLine appends a line break after the XML text, so the file ends with one
                ' trailing newline that the serialized string does not have.
                streamWriter.WriteLine(xmlString)

                ' Close flushes the buffered text to disk; the Dispose in Finally then only
                ' matters if an exception occurred before this point.
                streamWriter.Close()

            Finally

                If Not streamWriter Is Nothing Then streamWriter.Dispose()

            End Try

        End Sub

        ''' <summary>
        ''' Non-throwing load: obj is Nothing and the method returns False when the file is missing,
        ''' unreadable or not valid XML for this type.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Drops the exception detail and returns only whether the load succeeded.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        ''' <summary>
        ''' Reads the whole file into memory as a string and hands it to Deserialize(String), so
        ''' file parsing follows exactly the same path as string parsing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesPeriodo

            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist; a missing path throws
                ' FileNotFoundException here, before anything is read.
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                ' Both streams are closed before parsing, so the file handle is released even
                ' while a large document is still being deserialized.
                file.Close()

                Return Deserialize(xmlString)
            Finally
                ' On the normal path both objects are already closed; these Dispose calls cover an
                ' exception thrown while opening or reading.
                If Not file Is Nothing Then file.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Holds the document totals as four Decimal attributes plus a repeated ImpRetenidos child
    ''' element for each withheld-tax entry.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
    Public Class RetencionesTotales
        
        ''' <summary>
        ''' Each list item is written as its own ImpRetenidos element directly under this element,
        ''' with no wrapping container element.
        ''' </summary>
        Private impRetenidosField As System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
        
        Private montoTotOperacionField As Decimal
        
        Private montoTotGravField As Decimal
        
        Private montoTotExentField As Decimal
        
        Private montoTotRetField As Decimal
        
        ''' <summary>
        ''' Creating the list up front lets callers Add entries without a null check, and gives the
        ''' deserializer an existing list to append parsed ImpRetenidos elements to.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.impRetenidosField = New System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
        End Sub
        
        ''' <summary>
        ''' Without a wrapper element, three items become three sibling ImpRetenidos elements; an
        ''' empty list writes none, and a list set to Nothing is skipped as well.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ImpRetenidos")>  _
        Public Property ImpRetenidos() As System.Collections.Generic.List(Of RetencionesTotalesImpRetenidos)
            Get
                Return Me.impRetenidosField
            End Get
            Set
                Me.impRetenidosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Decimal attributes have no Specified flag here, so each of the four totals is always
        ''' emitted, for example montoTotGrav="0" when never set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property montoTotOperacion() As Decimal
            Get
                Return Me.montoTotOperacionField
            End Get
            Set
                Me.montoTotOperacionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property montoTotGrav() As Decimal
            Get
                Return Me.montoTotGravField
            End Get
            Set
                Me.montoTotGravField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property montoTotExent() As Decimal
            Get
                Return Me.montoTotExentField
            End Get
            Set
                Me.montoTotExentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property montoTotRet() As Decimal
            Get
                Return Me.montoTotRetField
            End Get
            Set
                Me.montoTotRetField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializer cache for RetencionesTotales only; each class keeps its own because an
        ''' XmlSerializer is bound to a single root type.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Created on the first call and reused afterwards; the serializer it builds also covers
        ''' the nested RetencionesTotalesImpRetenidos items.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesTotales))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Produces the full totals element, including every ImpRetenidos child, as one string.
        ''' </summary>
        Public Overridable Function Serialize() As String

            ' Variables locales
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.MemoryStream = Nothing
            Dim output As String = Nothing

            Try

                ' Inicializar el objeto memory stream
                writer = New System.IO.MemoryStream()

                ' Serializar este Objeto al memory stream
                Serializer.Serialize(writer, Me)

                ' Ajustar el apuntador del archivo al inicio del memory stream
                writer.Seek(0, System.IO.SeekOrigin.Begin)

                ' Crear un objeto StreamReader para poder leer del Stream (memory stream)
                reader = New System.IO.StreamReader(writer)

                ' Regresar el XML como un string
                output = reader.ReadToEnd

            Finally

                If Not reader Is Nothing Then reader.Dispose()
                If Not writer Is Nothing Then writer.Dispose()

            End Try

            Return output

        End Function

        ''' <summary>
        ''' On success obj holds a totals object whose ImpRetenidos list contains one entry per
        ''' ImpRetenidos element found, in document order.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotales, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Convenience overload for callers that only need to know whether the XML parsed.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotales) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        ''' <summary>
        ''' Deserializing repopulates ImpRetenidos through the list the constructor created.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesTotales

            Dim read As System.IO.StringReader = Nothing

            Try
                read = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(read)), RetencionesTotales)
            Finally
                If Not read Is Nothing Then read.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Same wrapper pattern as the other classes: False plus exception instead of a throw.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean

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
        ''' Overwrites fileName with the serialized totals followed by a newline.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                Dim xmlString As String = Serialize()

                Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlfile.CreateText()

                streamWriter.WriteLine(xmlString)

                streamWriter.Close()

            Finally

                If Not streamWriter Is Nothing Then streamWriter.Dispose()

            End Try

        End Sub

        ''' <summary>
        ''' Resets obj to Nothing before the attempt, so a failed load never leaves a stale object
        ''' in the caller's variable.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotales, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Delegates to the three-argument overload and discards the exception.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotales) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        ''' <summary>
        ''' Reads the entire file as text, then parses it with the cached totals serializer via
        ''' Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesTotales

            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then file.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

    End Class

    ''' <summary>
    ''' One withheld-tax entry; BaseRet and Impuesto are optional attributes controlled by Specified
    ''' flags, while montoRet and TipoPagoRet are always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
    Public Class RetencionesTotalesImpRetenidos
        
        Private baseRetField As Decimal
        
        ''' <summary>
        ''' Must be set to True by the caller, or BaseRet is left out of the XML whatever its value.
        ''' </summary>
        Private baseRetFieldSpecified As Boolean
        
        Private impuestoField As RetencionesTotalesImpRetenidosImpuesto
        
        ''' <summary>
        ''' Pairs with Impuesto the same way baseRetFieldSpecified pairs with BaseRet.
        ''' </summary>
        Private impuestoFieldSpecified As Boolean
        
        Private montoRetField As Decimal
        
        ''' <summary>
        ''' Has no Specified companion, so its current enum value, the default one if never
        ''' assigned, is always written.
        ''' </summary>
        Private tipoPagoRetField As RetencionesTotalesImpRetenidosTipoPagoRet
        
        ''' <summary>
        ''' Example: BaseRet = 150.5 with BaseRetSpecified = False writes no BaseRet attribute; with
        ''' BaseRetSpecified = True it writes BaseRet="150.5".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property BaseRet() As Decimal
            Get
                Return Me.baseRetField
            End Get
            Set
                Me.baseRetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML; by XmlSerializer's Specified convention it
        ''' decides whether BaseRet is emitted, and it is set to True on deserialize when the
        ''' attribute is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property BaseRetSpecified() As Boolean
            Get
                Return Me.baseRetFieldSpecified
            End Get
            Set
                Me.baseRetFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as the attribute text that the enum member maps to, and only when
        ''' ImpuestoSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Impuesto() As RetencionesTotalesImpRetenidosImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set
                Me.impuestoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When the Impuesto attribute is absent from parsed XML, this stays False and Impuesto
        ''' keeps the enum default, so check this flag before trusting Impuesto.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ImpuestoSpecified() As Boolean
            Get
                Return Me.impuestoFieldSpecified
            End Get
            Set
                Me.impuestoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Mandatory in this mapping: the amount is always written, as "0" for a new object.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property montoRet() As Decimal
            Get
                Return Me.montoRetField
            End Get
            Set
                Me.montoRetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property TipoPagoRet() As RetencionesTotalesImpRetenidosTipoPagoRet
            Get
                Return Me.tipoPagoRetField
            End Get
            Set
                Me.tipoPagoRetField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializer cache for standalone use of a single ImpRetenidos entry, separate from the
        ''' one the totals class uses for the same entries when nested.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesTotalesImpRetenidos))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes just this entry as a root element, so the output holds only its attributes,
        ''' with optional ones omitted according to their Specified flags.
        ''' </summary>
        Public Overridable Function Serialize() As String

            ' Variables locales
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.MemoryStream = Nothing
            Dim output As String = Nothing

            Try

                ' Inicializar el objeto memory stream
                writer = New System.IO.MemoryStream()

                ' Serializar este Objeto al memory stream
                Serializer.Serialize(writer, Me)

                ' Ajustar el apuntador del archivo al inicio del memory stream
                writer.Seek(0, System.IO.SeekOrigin.Begin)

                ' Crear un objeto StreamReader para poder leer del Stream (memory stream)
                reader = New System.IO.StreamReader(writer)

                ' Regresar el XML como un string
                output = reader.ReadToEnd

            Finally

                If Not reader Is Nothing Then reader.Dispose()
                If Not writer Is Nothing Then writer.Dispose()

            End Try

            Return output

        End Function

        ''' <summary>
        ''' Parses a standalone entry; obj is Nothing and False is returned when the text is not a
        ''' valid entry element.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotalesImpRetenidos, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Discards the error and returns only the success flag.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesTotalesImpRetenidos) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        ''' <summary>
        ''' Throws on any parse failure; the Specified flags of the result reflect which optional
        ''' attributes were actually present.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesTotalesImpRetenidos

            Dim read As System.IO.StringReader = Nothing

            Try
                read = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(read)), RetencionesTotalesImpRetenidos)
            Finally
                If Not read Is Nothing Then read.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Wraps the throwing SaveToFile so that I/O errors come back in exception.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean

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
        ''' Writes this single entry to fileName, replacing any existing file.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                Dim xmlString As String = Serialize()

                Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlfile.CreateText()

                streamWriter.WriteLine(xmlString)

                streamWriter.Close()

            Finally

                If Not streamWriter Is Nothing Then streamWriter.Dispose()

            End Try

        End Sub

        ''' <summary>
        ''' Loads one entry from a file; any failure leaves obj as Nothing and returns False.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotalesImpRetenidos, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Variant that reports only success or failure.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesTotalesImpRetenidos) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        ''' <summary>
        ''' Reads the file completely, closes it, and then parses the text with Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesTotalesImpRetenidos

            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then file.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Open container for complement content: it maps no fixed children and instead keeps arbitrary
    ''' XML elements so they pass through a read and write unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
    Public Class RetencionesComplemento
        
        ''' <summary>
        ''' Holds whatever child elements appear under the element, as raw XmlElement nodes.
        ''' </summary>
        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)
        
        ''' <summary>
        ''' The list exists from construction, so the deserializer appends captured elements to it
        ''' and callers can add nodes directly.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)
        End Sub
        
        ''' <summary>
        ''' XmlAnyElement with no name captures every child element, whatever its name or namespace,
        ''' and writes each back out in list order on serialize.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>  _
        Public Property Any() As System.Collections.Generic.List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializer cache for the complement container alone.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesComplemento))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Each XmlElement in Any is written out as a child element; with an empty list the result
        ''' is an element with no children.
        ''' </summary>
        Public Overridable Function Serialize() As String

            ' Variables locales
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.MemoryStream = Nothing
            Dim output As String = Nothing

            Try

                ' Inicializar el objeto memory stream
                writer = New System.IO.MemoryStream()

                ' Serializar este Objeto al memory stream
                Serializer.Serialize(writer, Me)

                ' Ajustar el apuntador del archivo al inicio del memory stream
                writer.Seek(0, System.IO.SeekOrigin.Begin)

                ' Crear un objeto StreamReader para poder leer del Stream (memory stream)
                reader = New System.IO.StreamReader(writer)

                ' Regresar el XML como un string
                output = reader.ReadToEnd

            Finally

                If Not reader Is Nothing Then reader.Dispose()
                If Not writer Is Nothing Then writer.Dispose()

            End Try

            Return output

        End Function

        ''' <summary>
        ''' On success obj.Any holds one XmlElement per child element that was in the input.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Boolean-only form of the complement parser.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        ''' <summary>
        ''' Child elements are kept as raw nodes in Any rather than parsed into typed objects.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesComplemento

            Dim read As System.IO.StringReader = Nothing

            Try
                read = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(read)), RetencionesComplemento)
            Finally
                If Not read Is Nothing Then read.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Returns False with the exception instead of throwing when saving the complement fails.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean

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
        ''' Serializes the captured elements and overwrites fileName with the result.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                Dim xmlString As String = Serialize()

                Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlfile.CreateText()

                streamWriter.WriteLine(xmlString)

                streamWriter.Close()

            Finally

                If Not streamWriter Is Nothing Then streamWriter.Dispose()

            End Try

        End Sub

        ''' <summary>
        ''' Resets obj, then attempts the load; failure leaves obj as Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Delegates and drops the exception detail.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        ''' <summary>
        ''' Reads the file as one string, closing it before handing the text to Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesComplemento

            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then file.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Open container for addenda content, built like RetencionesComplemento: unknown child
    ''' elements are captured in Any and written back unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
    Public Class RetencionesAddenda
        
        ''' <summary>
        ''' Raw addenda child elements in document order.
        ''' </summary>
        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)
        
        ''' <summary>
        ''' Initialized so that Add works on a new instance and deserialization has a list to fill.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)
        End Sub
        
        ''' <summary>
        ''' Because no element name is given, every child element of the addenda is collected here
        ''' instead of being discarded as unknown.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>  _
        Public Property Any() As System.Collections.Generic.List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
            End Set
        End Property
        ''' <summary>
        ''' Serializer cache for the addenda container, created on the first Serializer read.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesAddenda))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes the addenda element with each captured XmlElement as a child, in the order held
        ''' in Any.
        ''' </summary>
        Public Overridable Function Serialize() As String

            ' Variables locales
            Dim reader As System.IO.StreamReader = Nothing
            Dim writer As System.IO.MemoryStream = Nothing
            Dim output As String = Nothing

            Try

                ' Inicializar el objeto memory stream
                writer = New System.IO.MemoryStream()

                ' Serializar este Objeto al memory stream
                Serializer.Serialize(writer, Me)

                ' Ajustar el apuntador del archivo al inicio del memory stream
                writer.Seek(0, System.IO.SeekOrigin.Begin)

                ' Crear un objeto StreamReader para poder leer del Stream (memory stream)
                reader = New System.IO.StreamReader(writer)

                ' Regresar el XML como un string
                output = reader.ReadToEnd

            Finally

                If Not reader Is Nothing Then reader.Dispose()
                If Not writer Is Nothing Then writer.Dispose()

            End Try

            Return output

        End Function

        ''' <summary>
        ''' Non-throwing parse; the caller sees False, obj = Nothing and the exception on any
        ''' failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesAddenda, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Same as the overload above but without the exception detail.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesAddenda) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        ''' <summary>
        ''' Throwing parser used by both Boolean overloads and by LoadFromFile.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesAddenda

            Dim read As System.IO.StringReader = Nothing

            Try
                read = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(read)), RetencionesAddenda)
            Finally
                If Not read Is Nothing Then read.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Converts a failed save into False plus the caught exception.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean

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
        ''' Serializes before touching the file, so a serialization error leaves any existing file
        ''' untouched.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                Dim xmlString As String = Serialize()

                Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlfile.CreateText()

                streamWriter.WriteLine(xmlString)

                streamWriter.Close()

            Finally

                If Not streamWriter Is Nothing Then streamWriter.Dispose()

            End Try

        End Sub

        ''' <summary>
        ''' Load with error capture; obj is cleared before the attempt so failure never leaves an
        ''' old value behind.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesAddenda, ByRef exception As System.Exception) As Boolean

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

        ''' <summary>
        ''' Returns only whether the addenda file loaded.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesAddenda) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        ''' <summary>
        ''' FileMode.Open makes a missing file throw before reading; otherwise the whole text is
        ''' read and parsed via Deserialize(String).
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesAddenda

            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then file.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

    End Class

End Namespace
