' Defines four XML-serializable classes in the CFD version 3 namespace.
' ComprobanteImpuestosRetencion and ComprobanteImpuestosTraslado hold typed values written as XML
' attributes. ComprobanteComplemento and ComprobanteAddenda each hold a list of arbitrary XML
' elements. Every class keeps its data in private fields behind properties that raise
' PropertyChanged only when a setter stores a different value. Each class lazily builds one
' XmlSerializer for its own type, and Serialize, Deserialize, SaveToFile and LoadFromFile all go
' through it. Saving serializes to a string and writes that string to disk; loading reads the
' whole file into a string and passes it to Deserialize. The Boolean overloads wrap the throwing
' versions and report failure through a ByRef exception.
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3

    ''' <summary>
    ''' AnonymousType:=True means the type has no named schema type of its own, and the namespace
    ''' argument puts its XML content in the CFD 3 namespace. Both members are marked as XML
    ''' attributes, so an instance serializes as a single element with no children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosRetencion
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Backing store for impuesto. Its type is declared outside this document, and the setter
        ''' calls Equals on it directly.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        ''' <summary>
        ''' A Decimal starts at 0, and there is no Specified companion member or default-value
        ''' marker. So a new instance still serializes importe="0" rather than leaving the attribute
        ''' out.
        ''' </summary>
        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosRetencionImpuesto)
                ' Comparing before assigning means that storing the value already held raises no
                ' PropertyChanged, so listeners only hear about real changes.
                If Not Me.impuestoField.Equals(value) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged("impuesto")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                ' Decimal.Equals compares numeric value, not scale. With importe at 1.0, setting
                ' 1.00 counts as no change: the field keeps 1.0, no event fires, and Serialize
                ' still writes "1.0".
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

        'Para hacer posible la clase INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
           Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Setters call this after updating the field, so handlers read the new value. In Visual
        ''' Basic, RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' It is public and overridable, so outside code and subclasses can also raise the
        ''' notification.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Builds the serializer on first access and reuses it afterwards. Constructing an
        ''' XmlSerializer for a type is expensive, while reusing it is cheap. The cache is per
        ''' class, so this type and each of the other three classes in this file keep separate
        ''' instances.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Stays Nothing until Serializer is first read. Code in this class uses the property
        ''' rather than this field, so it never sees the unset value.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Produces the XML text in memory: the serializer writes encoded bytes into a
        ''' MemoryStream, which is then read back as a string. The output includes the XML
        ''' declaration and namespace declarations that XmlSerializer adds by default. Any
        ''' serializer failure escapes to the caller, because there is no Catch here.
        ''' </summary>
        Overridable Function Serialize() As String
            Dim r As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Serializer.Serialize(ms, Me)
                ' After Serialize the stream position is at its end. Without rewinding, ReadToEnd
                ' would return an empty string.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' A StreamReader with no encoding argument reads UTF-8 and consumes a byte order
                ' mark if one is present. So the returned string starts at the XML declaration
                ' itself.
                sr = New System.IO.StreamReader(ms)
                r = sr.ReadToEnd()
            Finally
                ' Runs on both the success and failure paths. Disposing the reader also closes the
                ' MemoryStream it wraps.
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                ' Covers the case where the failure happened before the reader was created. When
                ' the reader already closed the stream, this second Dispose has no further effect.
                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            ' This is only reached after ReadToEnd succeeded, so the result is never Nothing here.
            Return r
        End Function

        ''' <summary>
        ''' Both outputs are reset before the attempt, so the results are consistent. On failure obj
        ''' is Nothing, exception holds the error, and the result is False. On success exception is
        ''' Nothing and the result is True. Any exception type is captured, including malformed XML
        ''' and a root element that does not match this type.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same as the three-argument version, but the error is discarded. Callers learn only
        ''' success or failure through the Boolean.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' The throwing core that the Boolean overloads and LoadFromFile rely on. Passing Nothing
        ''' makes the StringReader constructor throw before sr is assigned, so the Finally block
        ''' skips disposal. Because the input is already a string, any encoding named in the XML
        ''' declaration is not used for decoding.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                ' The root element must be the one Serialize writes for this type. Any other root
                ' makes XmlSerializer throw InvalidOperationException, and the cast is only
                ' reached on success.
                Dim obj As ComprobanteImpuestosRetencion = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosRetencion)
                Return obj
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Non-throwing wrapper: returns False and hands back the error, for example a missing
        ''' directory or denied access, instead of raising it.
        ''' </summary>
        Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes before touching the disk, so a serialization failure leaves any existing file
        ''' as it was. FileInfo.CreateText creates the file or overwrites an existing one from the
        ''' start. It writes UTF-8, and WriteLine adds a line break after the root element.
        ''' </summary>
        Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize
                Dim info As New System.IO.FileInfo(fileName)
                sw = info.CreateText()
                sw.WriteLine(xml)
                ' Closing flushes the buffered text to disk on the normal path. The Finally block
                ' covers the path where WriteLine throws.
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same output convention as the Deserialize wrapper: obj is Nothing and exception is set
        ''' on failure. A missing file shows up here as a captured FileNotFoundException.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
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
        ''' Discards the error and reports only success or failure.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' FileMode.Open requires the file to exist, and FileAccess.Read needs no write permission.
        ''' The whole text is read first and the file is released before parsing, so the file is not
        ''' held open during deserialization. Deserialize accepts the trailing line break that
        ''' SaveToFile writes, since whitespace after the root element is allowed.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim fr As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' The StreamReader built on this stream detects the encoding from a byte order
                ' mark and otherwise reads UTF-8. That matches what SaveToFile writes.
                fr = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fr)
                ' Read the data from the file 
                Dim xmlString As String = sr.ReadToEnd()
                ' close the reader object 
                sr.Close()
                ' Closing before Deserialize frees the file even if parsing then throws.
                fr.Close()
                ' Parse errors propagate from here after the file has already been closed.
                Return Deserialize(xmlString)
            Finally
                ' On the success path both objects are already closed and these calls change
                ' nothing. They matter when the constructor or ReadToEnd throws part way.
                If fr IsNot Nothing Then
                    fr.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. That includes the hidden delegate field behind
        ''' PropertyChanged, so handlers attached to the original also receive notifications raised
        ''' by the clone.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestosRetencion
            Return CType(Me.MemberwiseClone, ComprobanteImpuestosRetencion)
        End Function
    End Class

    ''' <summary>
    ''' Same structure and helpers as ComprobanteImpuestosRetencion, with a third XML attribute,
    ''' tasa. It has its own cached serializer and serializes under its own root element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosTraslado
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Backing store for impuesto. Its type is declared outside this document.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

        ''' <summary>
        ''' Starts at 0 and is always written as an attribute, even when never set.
        ''' </summary>
        Private tasaField As Decimal

        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosTrasladoImpuesto)
                ' Reassigning the current value raises no event. The setters for tasa and importe
                ' follow the same check.
                If Not Me.impuestoField.Equals(value) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged("impuesto")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property tasa() As Decimal
            Get
                Return Me.tasaField
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality ignores scale. For example, setting tasa to 0.16 and then to
                ' 0.160 raises one event, and the field keeps 0.16.
                If Not Me.tasaField.Equals(value) Then
                    Me.tasaField = value
                    Me.OnPropertyChanged("tasa")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

        'Para hacer posible la clase INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
           Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Handlers run synchronously inside the setter, after the field already holds the new
        ''' value.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Independent of the serializer cached in ComprobanteImpuestosRetencion, because each
        ''' class declares its own shared field.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosTraslado))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Stays Nothing until Serializer is first read.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Writes all three attributes, with zero values included. The rewind and the read back as
        ''' a string work as in the first class.
        ''' </summary>
        Overridable Function Serialize() As String
            Dim r As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                r = sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return r
        End Function

        ''' <summary>
        ''' On failure obj is Nothing and exception is set. On success exception is Nothing.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Input whose root element does not match this type throws. The wrappers above turn that
        ''' into a False result.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteImpuestosTraslado = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosTraslado)
                Return obj
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns False and the error instead of throwing.
        ''' </summary>
        Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' An existing file is overwritten only after serialization has succeeded.
        ''' </summary>
        Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize
                Dim info As New System.IO.FileInfo(fileName)
                sw = info.CreateText()
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' A missing file or unreadable XML both end up in exception, with obj left as Nothing.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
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

        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the entire file and closes it before parsing, the same way as the first class.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
            Dim fr As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fr = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fr)
                ' Read the data from the file 
                Dim xmlString As String = sr.ReadToEnd()
                ' close the reader object 
                sr.Close()
                fr.Close()
                Return Deserialize(xmlString)
            Finally
                ' Cleanup for failures that happen before the explicit Close calls.
                If fr IsNot Nothing Then
                    fr.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region

        ''' <summary>
        ''' A shallow copy, which also shares PropertyChanged subscribers with the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestosTraslado
            Return CType(Me.MemberwiseClone, ComprobanteImpuestosTraslado)
        End Function
    End Class

    ''' <summary>
    ''' A container with no fixed content. Whatever child elements appear inside it are kept as raw
    ''' XmlElement objects in Any.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteComplemento
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Lazily created by the Any getter, so it is Nothing only until the first read.
        ''' </summary>
        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' XmlAnyElement collects every child element not mapped to another member. This class has
        ''' no other members, so all child elements, with their attributes and descendants, land in
        ''' this list in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()> _
        Public Property Any() As System.Collections.Generic.List(Of System.Xml.XmlElement)
            Get
                ' Creating the list on first read lets callers Add elements without a null check.
                ' Adding, removing or editing items does not raise PropertyChanged, because only
                ' the setter raises it.
                If Me.anyField Is Nothing Then
                    Me.anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)
                End If
                Return Me.anyField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of System.Xml.XmlElement))
                ' List.Equals compares references, so assigning a different list with the same
                ' contents still counts as a change and raises the event.
                If Me.anyField IsNot Nothing Then
                    ' Assigning Nothing over an existing list is not equal to it, so the field
                    ' becomes Nothing and the event fires. The next Get then creates a fresh empty
                    ' list.
                    If Not Me.anyField.Equals(value) Then
                        Me.anyField = value
                        Me.OnPropertyChanged("Any")
                    End If
                Else
                    ' When no list exists yet, the event fires even if value is Nothing.
                    Me.anyField = value
                    Me.OnPropertyChanged("Any")
                End If
            End Set
        End Property

        'Para hacer posible la clase INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
           Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Fires only from the Any setter, never for changes made inside the list.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Per-class cache, built on first use and kept for every later call.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteComplemento))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' An empty list serializes as the container element with no children. Each stored
        ''' XmlElement is written back as it stands.
        ''' </summary>
        Overridable Function Serialize() As String
            Dim r As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                r = sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return r
        End Function

        ''' <summary>
        ''' On failure obj is Nothing and exception is set. On success exception is Nothing.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Child elements from any namespace are accepted into Any, so only the root element has to
        ''' match this type.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteComplemento = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteComplemento)
                Return obj
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns False and the error instead of throwing.
        ''' </summary>
        Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes first, then creates or overwrites the target file.
        ''' </summary>
        Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize
                Dim info As New System.IO.FileInfo(fileName)
                sw = info.CreateText()
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' A missing file or bad XML is reported through exception, with obj left as Nothing.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As System.Exception) As Boolean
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

        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the file fully and closes it before parsing.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
            Dim fr As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fr = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fr)
                ' Read the data from the file 
                Dim xmlString As String = sr.ReadToEnd()
                ' close the reader object 
                sr.Close()
                fr.Close()
                Return Deserialize(xmlString)
            Finally
                ' Only has an effect when an exception interrupted the reads above.
                If fr IsNot Nothing Then
                    fr.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region

        ''' <summary>
        ''' A shallow copy: the clone and the original share the same List instance and the same
        ''' XmlElement objects. So Add on one is visible through the other, and PropertyChanged
        ''' subscribers are shared too.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteComplemento
            Return CType(Me.MemberwiseClone, ComprobanteComplemento)
        End Function
    End Class

    ''' <summary>
    ''' Same shape as ComprobanteComplemento: a container whose child elements are all kept as raw
    ''' XmlElement objects in Any. It has its own root element name and its own cached serializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteAddenda
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Nothing until Any is first read.
        ''' </summary>
        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' With no other mapped members, every child element is collected here in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()> _
        Public Property Any() As System.Collections.Generic.List(Of System.Xml.XmlElement)
            Get
                ' Lazy creation means Any never returns Nothing, even just after Nothing was
                ' assigned.
                If Me.anyField Is Nothing Then
                    Me.anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)
                End If
                Return Me.anyField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of System.Xml.XmlElement))
                ' Reference comparison: only a different list object, or Nothing replacing a list,
                ' counts as a change.
                If Me.anyField IsNot Nothing Then
                    If Not Me.anyField.Equals(value) Then
                        Me.anyField = value
                        Me.OnPropertyChanged("Any")
                    End If
                Else
                    ' First assignment always raises the event, whatever value holds.
                    Me.anyField = value
                    Me.OnPropertyChanged("Any")
                End If
            End Set
        End Property

        'Para hacer posible la clase INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
           Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Mutations inside the list never reach this method.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Built once per class on first use.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Writes the container element followed by each stored element in list order.
        ''' </summary>
        Overridable Function Serialize() As String
            Dim r As String = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                r = sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return r
        End Function

        ''' <summary>
        ''' On failure obj is Nothing and exception is set.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Accepts any child content; only the root element must match this type.
        ''' </summary>
        Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteAddenda = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteAddenda)
                Return obj
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns False and the error instead of throwing.
        ''' </summary>
        Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Overwrites the target file only after serialization has succeeded.
        ''' </summary>
        Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize
                Dim info As New System.IO.FileInfo(fileName)
                sw = info.CreateText()
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Errors from opening, reading or parsing the file are returned through exception.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean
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

        Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the whole file and releases it before handing the text to Deserialize.
        ''' </summary>
        Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
            Dim fr As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fr = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fr)
                ' Read the data from the file 
                Dim xmlString As String = sr.ReadToEnd()
                ' close the reader object 
                sr.Close()
                fr.Close()
                Return Deserialize(xmlString)
            Finally
                ' Cleanup for an early failure; after explicit Close calls it has no further
                ' effect.
                If fr IsNot Nothing Then
                    fr.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region

        ''' <summary>
        ''' A shallow copy that shares the Any list, its elements and the PropertyChanged
        ''' subscribers with the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteAddenda
            Return CType(Me.MemberwiseClone, ComprobanteAddenda)
        End Function
    End Class
End Namespace
