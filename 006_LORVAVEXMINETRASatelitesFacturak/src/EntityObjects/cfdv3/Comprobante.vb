' Three XML-bound classes map nested elements of one XML namespace:
' ComprobanteConceptoCuentaPredial carries a single numero attribute, ComprobanteConceptoParte
' carries decimal and string attributes plus a repeatable t_InformacionAduanera list, and
' ComprobanteImpuestos carries two item lists and two decimal totals. All three share one pattern.
' Setters store a value and raise PropertyChanged when it differs. A per-class XmlSerializer,
' built on first use, turns an instance into XML text and back. The file methods sit on top of
' that text step: saving calls Serialize and then writes the string, and loading reads the whole
' file and then calls Deserialize.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace EntityObjects.cfdv3

''' <summary>
''' An anonymous XML type, so it has no schema type name of its own, and it serializes under the
''' namespace in its XmlType attribute; numero is its only data member.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class ComprobanteConceptoCuentaPredial
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' This stays Nothing until the setter runs, so a fresh instance serializes with no numero
    ''' attribute at all.
    ''' </summary>
    Private numeroField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(ByVal value As String)
            ' When the field already holds text, the comparison is an ordinal, case-sensitive
            ' String.Equals, so changing "a" to "A" raises the event and assigning the same text
            ' does not.
            If Me.numeroField IsNot Nothing Then
                If Not Me.numeroField.Equals(value) Then
                    Me.numeroField = value
                    Me.OnPropertyChanged("numero")
                End If
            Else
                ' When the field is still Nothing, the value is stored and the event fires without
                ' any comparison, so assigning Nothing to an unset field still raises
                ' PropertyChanged.
                Me.numeroField = value
                Me.OnPropertyChanged("numero")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One serializer is shared by every instance of this class; each class in the file keeps its
    ''' own, built for its own type.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The serializer is created on the first call to Serialize, Deserialize or a file
            ' method, and every later call reuses that same object.
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
            End If
            Return sSerializer
        End Get
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter routes through this method, and it is overridable, so a subclass can intercept
    ''' change notifications; it raises the event for whatever name it is given, even one that
    ''' matches no property.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Produces the XML text of this instance. The serializer writes into a memory stream, and that
    ''' stream is read back as a string, so the text includes the XML declaration that the
    ''' serializer emits.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try

            ms = New MemoryStream
            ' The shared Serializer property is used here, so the first call on this type pays the
            ' cost of creating the serializer.
            Serializer.Serialize(ms, Me)

            'Reset the stream and read it.
            ms.Seek(0, SeekOrigin.Begin)
            ' The Seek before this line is needed: after writing, the stream position sits at the
            ' end, and reading from there would return an empty string. StreamReader also detects
            ' the encoding from the byte-order mark the serializer writes.
            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally

            ' Disposing the reader may already close the memory stream, so the second Dispose can
            ' be a no-op. Both calls are guarded because either object may still be Nothing if
            ' construction failed.
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' This overload never throws. Both outputs are reset first, so on failure obj is Nothing and
    ''' exception holds the error, and on success exception stays Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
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
    ''' This overload drops the exception detail, so callers only learn success or failure from the
    ''' Boolean and from whether obj is set.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    ''' <summary>
    ''' This overload throws. A Nothing xml fails in the StringReader constructor, and malformed XML
    ''' or a root element that does not match this type fails inside Serializer.Deserialize; the
    ''' Boolean overloads turn both into a False result.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
        Dim sr As StringReader = Nothing

        Try

            sr = New StringReader(xml)
            ' The XmlReader is built over the StringReader, and only the StringReader is disposed
            ' in Finally.
            Dim reader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), ComprobanteConceptoCuentaPredial)
        Finally
            If Not sr Is Nothing Then sr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' This is a non-throwing wrapper around the Sub overload. It returns False and hands back the
    ''' exception for any failure in serialization or file I/O.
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


    ''' <summary>
    ''' Serialize runs before the file is opened, so a serialization error leaves any existing file
    ''' untouched. After that, FileInfo.CreateText creates the file or truncates an existing one and
    ''' writes UTF-8.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)

        Dim sw As StreamWriter = Nothing

        Try

            Dim xmlString As String = Serialize()

            Dim xmlfile As FileInfo = New FileInfo(fileName)
            sw = xmlfile.CreateText()


            ' WriteLine adds a line terminator after the XML text, so the saved file ends with a
            ' newline that Serialize's string does not have.
            sw.WriteLine(xmlString)
            ' Closing here flushes the text to disk; the Dispose in Finally repeats this
            ' harmlessly and still releases the handle if WriteLine threw.
            sw.Close()

        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' This mirrors the Deserialize wrapper: obj and exception are cleared first, and any failure,
    ''' such as a missing file, bad XML or a wrong root element, comes back as False with the
    ''' exception filled in.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    ''' <summary>
    ''' FileMode.Open makes a missing file throw instead of being created. The whole file is read
    ''' into a string, so parsing goes through the same Deserialize path as text held in memory.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()

            ' Both streams are closed before parsing, so the file is not held open while
            ' Deserialize runs; the Finally disposals then act as a fallback when the read throws.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)

        Finally

            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy: the copy shares reference-typed members with the
    ''' original and also copies the PropertyChanged handler list, so handlers attached to the
    ''' original also fire for changes made on the copy.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoCuentaPredial
        Return CType(Me.MemberwiseClone, ComprobanteConceptoCuentaPredial)
    End Function

End Class

''' <summary>
''' This type carries the same serialization and file plumbing as the class above. The differences
''' are decimal attributes, where the setters compare with Decimal.Equals, and optional attributes
''' that are controlled by paired Specified flags.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class ComprobanteConceptoParte
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' This list is created on demand by the getter, so code that reads InformacionAduanera can add
    ''' items without first checking for Nothing.
    ''' </summary>
    Private informacionAduaneraField As System.Collections.Generic.List(Of t_InformacionAduanera)

    ''' <summary>
    ''' This value has no Specified partner, so the serializer always writes the cantidad attribute;
    ''' a value that was never set is written as 0.
    ''' </summary>
    Private cantidadField As Decimal

    Private unidadField As String

    Private noIdentificacionField As String

    Private descripcionField As String

    Private valorUnitarioField As Decimal

    ''' <summary>
    ''' This flag follows the XmlSerializer XSpecified convention. When it is False, valorUnitario
    ''' is left out of the output even if it holds a nonzero value, and on load it becomes True when
    ''' the attribute is present.
    ''' </summary>
    Private valorUnitarioFieldSpecified As Boolean

    Private importeField As Decimal

    Private importeFieldSpecified As Boolean

    ''' <summary>
    ''' XmlElement on a list makes each item a repeated InformacionAduanera child element directly
    ''' under this element, with no wrapper element around them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")> _
    Public Property InformacionAduanera() As System.Collections.Generic.List(Of t_InformacionAduanera)
        Get
            ' The getter replaces Nothing with a new empty list without raising PropertyChanged.
            ' This also happens after the setter has been given Nothing, so the getter never
            ' returns Nothing.
            If Me.informacionAduaneraField Is Nothing Then
                Me.informacionAduaneraField = New System.Collections.Generic.List(Of t_InformacionAduanera)
            End If
            Return Me.informacionAduaneraField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of t_InformacionAduanera))
            If Me.informacionAduaneraField IsNot Nothing Then
                ' List Equals compares references only. Assigning a different list with identical
                ' contents therefore raises the event, while assigning the same list again after
                ' changing its items raises nothing.
                If Not Me.informacionAduaneraField.Equals(value) Then
                    Me.informacionAduaneraField = value
                    Me.OnPropertyChanged("InformacionAduanera")
                End If
            Else
                Me.informacionAduaneraField = value
                Me.OnPropertyChanged("InformacionAduanera")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property cantidad() As Decimal
        Get
            Return Me.cantidadField
        End Get
        Set(ByVal value As Decimal)
            ' Decimal.Equals compares numeric value and ignores scale. For example, with 1.0
            ' stored, setting 1.00 is treated as no change: the field keeps 1.0, so the serialized
            ' text stays "1.0" and no event fires.
            If Not cantidadField.Equals(value) Then
                Me.cantidadField = value
                Me.OnPropertyChanged("cantidad")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property unidad() As String
        Get
            Return Me.unidadField
        End Get
        Set(ByVal value As String)
            If Me.unidadField IsNot Nothing Then
                If Not Me.unidadField.Equals(value) Then
                    Me.unidadField = value
                    Me.OnPropertyChanged("unidad")
                End If
            Else
                Me.unidadField = value
                Me.OnPropertyChanged("unidad")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noIdentificacion() As String
        Get
            Return Me.noIdentificacionField
        End Get
        Set(ByVal value As String)
            If Me.noIdentificacionField IsNot Nothing Then
                If Not Me.noIdentificacionField.Equals(value) Then
                    Me.noIdentificacionField = value
                    Me.OnPropertyChanged("noIdentificacion")
                End If
            Else
                Me.noIdentificacionField = value
                Me.OnPropertyChanged("noIdentificacion")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property descripcion() As String
        Get
            Return Me.descripcionField
        End Get
        Set(ByVal value As String)
            If Me.descripcionField IsNot Nothing Then
                If Not Me.descripcionField.Equals(value) Then
                    Me.descripcionField = value
                    Me.OnPropertyChanged("descripcion")
                End If
            Else
                Me.descripcionField = value
                Me.OnPropertyChanged("descripcion")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this value does not turn on valorUnitarioSpecified. A caller who wants the attribute
    ''' written must also set that flag to True.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property valorUnitario() As Decimal
        Get
            Return Me.valorUnitarioField
        End Get
        Set(ByVal value As Decimal)
            If Not valorUnitarioField.Equals(value) Then
                Me.valorUnitarioField = value
                Me.OnPropertyChanged("valorUnitario")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The flag is marked XmlIgnore, so it is never written as an attribute of its own; the
    ''' serializer uses it only to decide whether valorUnitario appears.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property valorUnitarioSpecified() As Boolean
        Get
            Return Me.valorUnitarioFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not valorUnitarioFieldSpecified.Equals(value) Then
                Me.valorUnitarioFieldSpecified = value
                Me.OnPropertyChanged("valorUnitarioSpecified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This behaves like valorUnitario: the value is written only while importeSpecified is True,
    ''' and changes are detected by Decimal value equality rather than by scale.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set(ByVal value As Decimal)
            If Not importeField.Equals(value) Then
                Me.importeField = value
                Me.OnPropertyChanged("importe")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property importeSpecified() As Boolean
        Get
            Return Me.importeFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not importeFieldSpecified.Equals(value) Then
                Me.importeFieldSpecified = value
                Me.OnPropertyChanged("importeSpecified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This serializer is separate from the one in ComprobanteConceptoCuentaPredial because each is
    ''' built for its own root type.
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

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' The serialization steps match the first class. The output includes valorUnitario and importe
    ''' only when their Specified flags are True, and each list item becomes its own element.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try

            ms = New MemoryStream
            Serializer.Serialize(ms, Me)

            'Reset the stream and read it.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally

            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' On failure obj is Nothing, not a partially filled instance, because the assignment happens
    ''' only after Deserialize returns.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
        Dim sr As StringReader = Nothing

        Try

            sr = New StringReader(xml)
            Dim reader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), ComprobanteConceptoParte)
        Finally
            If Not sr Is Nothing Then sr.Dispose()
        End Try

    End Function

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


    ''' <summary>
    ''' Serialize runs before the file is created, so a failure while building the XML cannot
    ''' truncate an existing file.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)

        Dim sw As StreamWriter = Nothing

        Try

            Dim xmlString As String = Serialize()

            Dim xmlfile As FileInfo = New FileInfo(fileName)
            sw = xmlfile.CreateText()


            sw.WriteLine(xmlString)
            sw.Close()

        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try

    End Sub


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    ''' <summary>
    ''' The file is read in full and closed before parsing, so a parse error is raised after the
    ''' file handle has been released.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            fs.Close()

            Return Deserialize(xml)

        Finally

            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' The InformacionAduanera list is shared by reference with the clone, so adding an item
    ''' through either object changes both.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoParte
        Return CType(Me.MemberwiseClone, ComprobanteConceptoParte)
    End Function

End Class

''' <summary>
''' The file and serialization members match the earlier classes. This type has two item lists
''' serialized inside wrapper elements, plus two decimal totals that are written only when their
''' Specified flags are set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class ComprobanteImpuestos
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' This field is filled lazily by the Retenciones getter, just like the list in
    ''' ComprobanteConceptoParte.
    ''' </summary>
    Private retencionesField As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)

    Private trasladosField As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)

    ''' <summary>
    ''' This total is not derived from the Retenciones list anywhere here. It holds whatever value
    ''' was assigned or read from XML, and callers must keep it consistent themselves.
    ''' </summary>
    Private totalImpuestosRetenidosField As Decimal

    ''' <summary>
    ''' While this flag is False, totalImpuestosRetenidos is omitted from the XML even if it is
    ''' nonzero. It becomes True when the attribute is found during deserialization.
    ''' </summary>
    Private totalImpuestosRetenidosFieldSpecified As Boolean

    Private totalImpuestosTrasladadosField As Decimal

    Private totalImpuestosTrasladadosFieldSpecified As Boolean

    ''' <summary>
    ''' Without an XmlArray attribute, the items are written inside a wrapper element named
    ''' Retenciones, each as a Retencion child. IsNullable False means Nothing entries are skipped
    ''' instead of being written as xsi:nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)> _
    Public Property Retenciones() As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
        Get
            ' The getter never hands Nothing to the serializer or to callers; it creates an empty
            ' list silently, without raising PropertyChanged.
            If Me.retencionesField Is Nothing Then
                Me.retencionesField = New System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
            End If
            Return Me.retencionesField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion))
            If Me.retencionesField IsNot Nothing Then
                If Not Me.retencionesField.Equals(value) Then
                    Me.retencionesField = value
                    Me.OnPropertyChanged("Retenciones")
                End If
            Else
                Me.retencionesField = value
                Me.OnPropertyChanged("Retenciones")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This uses the same layout as Retenciones: a Traslados wrapper with one Traslado child per
    ''' item, and Nothing items are not written as nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)> _
    Public Property Traslados() As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
        Get
            If Me.trasladosField Is Nothing Then
                Me.trasladosField = New System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
            End If
            Return Me.trasladosField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado))
            If Me.trasladosField IsNot Nothing Then
                If Not Me.trasladosField.Equals(value) Then
                    Me.trasladosField = value
                    Me.OnPropertyChanged("Traslados")
                End If
            Else
                Me.trasladosField = value
                Me.OnPropertyChanged("Traslados")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Value equality is used here, so for example replacing 16 with 16.00 raises nothing and keeps
    ''' the stored scale of 16.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property totalImpuestosRetenidos() As Decimal
        Get
            Return Me.totalImpuestosRetenidosField
        End Get
        Set(ByVal value As Decimal)
            If Not totalImpuestosRetenidosField.Equals(value) Then
                Me.totalImpuestosRetenidosField = value
                Me.OnPropertyChanged("totalImpuestosRetenidos")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property totalImpuestosRetenidosSpecified() As Boolean
        Get
            Return Me.totalImpuestosRetenidosFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not totalImpuestosRetenidosFieldSpecified.Equals(value) Then
                Me.totalImpuestosRetenidosFieldSpecified = value
                Me.OnPropertyChanged("totalImpuestosRetenidosSpecified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with the retention total, nothing here derives this value from Traslados; it is stored
    ''' exactly as assigned or parsed.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property totalImpuestosTrasladados() As Decimal
        Get
            Return Me.totalImpuestosTrasladadosField
        End Get
        Set(ByVal value As Decimal)
            If Not totalImpuestosTrasladadosField.Equals(value) Then
                Me.totalImpuestosTrasladadosField = value
                Me.OnPropertyChanged("totalImpuestosTrasladados")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This gate must be set to True along with totalImpuestosTrasladados, or the total is silently
    ''' left out of Serialize and SaveToFile output.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property totalImpuestosTrasladadosSpecified() As Boolean
        Get
            Return Me.totalImpuestosTrasladadosFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not totalImpuestosTrasladadosFieldSpecified.Equals(value) Then
                Me.totalImpuestosTrasladadosFieldSpecified = value
                Me.OnPropertyChanged("totalImpuestosTrasladadosSpecified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The first use of Serializer builds a serializer for this type, which also covers
    ''' ComprobanteImpuestosRetencion and ComprobanteImpuestosTraslado through the list properties.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
            End If
            Return sSerializer
        End Get
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Because the list getters create empty lists on demand, serialization never receives Nothing
    ''' for Retenciones or Traslados.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try

            ms = New MemoryStream
            Serializer.Serialize(ms, Me)

            'Reset the stream and read it.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally

            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' The error is reported through the ByRef exception, and obj is left as Nothing whenever the
    ''' Boolean result is False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
        Dim ex As System.Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    ''' <summary>
    ''' The whole string must be one ComprobanteImpuestos root element in the declared namespace;
    ''' any other root makes Serializer.Deserialize throw.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
        Dim sr As StringReader = Nothing

        Try

            sr = New StringReader(xml)
            Dim reader = XmlReader.Create(sr)
            Return CType(Serializer.Deserialize(reader), ComprobanteImpuestos)
        Finally
            If Not sr Is Nothing Then sr.Dispose()
        End Try

    End Function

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


    ''' <summary>
    ''' An existing file at fileName is overwritten; the file is opened only after Serialize has
    ''' already produced the text.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)

        Dim sw As StreamWriter = Nothing

        Try

            Dim xmlString As String = Serialize()

            Dim xmlfile As FileInfo = New FileInfo(fileName)
            sw = xmlfile.CreateText()


            sw.WriteLine(xmlString)
            sw.Close()

        Finally
            If Not sw Is Nothing Then sw.Dispose()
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
        Dim ex As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    ''' <summary>
    ''' A missing path throws here, and the Boolean LoadFromFile overloads turn that into a False
    ''' result.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing

        Try

            fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            fs.Close()

            Return Deserialize(xml)

        Finally

            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' The clone shares both item lists and copies the PropertyChanged subscribers, so changes to
    ''' the lists show up in both objects, while assigning a total on one object does not affect the
    ''' other.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteImpuestos
        Return CType(Me.MemberwiseClone, ComprobanteImpuestos)
    End Function

End Class
End Namespace
