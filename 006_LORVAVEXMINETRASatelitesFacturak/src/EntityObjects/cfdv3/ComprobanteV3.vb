Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv3
    ''' <summary>
    ''' Comprobante v 3.0
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
    Public Class Comprobante
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Issuer section. The property carries no XmlAttribute marker, so it is written as a child
        ''' element named Emisor.
        ''' </summary>
        Private emisorField As ComprobanteEmisor

        Private receptorField As ComprobanteReceptor

        ''' <summary>
        ''' Line items are serialized as a Conceptos wrapper element holding one Concepto element
        ''' per entry. The getter creates an empty list on first read.
        ''' </summary>
        Private conceptosField As List(Of ComprobanteConcepto)

        Private impuestosField As ComprobanteImpuestos

        Private complementoField As ComprobanteComplemento

        Private addendaField As ComprobanteAddenda

        ''' <summary>
        ''' Defaults to "3.0", so a newly built instance already carries the version attribute. A
        ''' parsed document that has a version attribute replaces this value with its own.
        ''' </summary>
        Private versionField As String = "3.0"

        ''' <summary>
        ''' serie and folio start as Nothing. XmlSerializer omits an attribute whose string value is
        ''' Nothing, so neither appears in the output until it is set.
        ''' </summary>
        Private serieField As String

        Private folioField As String

        ''' <summary>
        ''' Starts at DateTime.MinValue. Because fecha is a non-nullable DateTime attribute, it is
        ''' written even if it was never set.
        ''' </summary>
        Private fechaField As System.DateTime

        ''' <summary>
        ''' sello, noCertificado and certificado start as Nothing and stay out of the XML until
        ''' assigned. Serialize writes whatever text they hold exactly as it is.
        ''' </summary>
        Private selloField As String

        Private formaDePagoField As String

        Private noCertificadoField As String

        Private certificadoField As String

        Private condicionesDePagoField As String

        ''' <summary>
        ''' Amounts are Decimal, so a value such as 1234.56 keeps exact cents instead of going
        ''' through binary floating-point rounding.
        ''' </summary>
        Private subTotalField As Decimal

        Private descuentoField As Decimal

        ''' <summary>
        ''' Backs descuentoSpecified. Under the XmlSerializer "Specified" convention, the descuento
        ''' attribute is written only while this flag is True.
        ''' </summary>
        Private descuentoFieldSpecified As Boolean

        Private motivoDescuentoField As String

        ''' <summary>
        ''' The exchange rate is kept as text, so whatever string the caller sets goes into the
        ''' TipoCambio attribute unchanged.
        ''' </summary>
        Private tipoCambioField As String

        Private monedaField As String

        Private totalField As Decimal

        Private metodoDePagoField As String

        ''' <summary>
        ''' Enum-typed. Before assignment it holds the enum's zero value, and that value is what
        ''' gets serialized.
        ''' </summary>
        Private tipoDeComprobanteField As ComprobanteTipoDeComprobante

        ''' <summary>
        ''' Lazy getter: a read never returns Nothing, so Emisor.rfc = ... works on a fresh
        ''' Comprobante. XmlSerializer reads through this getter, so it always finds an instance and
        ''' writes an Emisor element.
        ''' </summary>
        Public Property Emisor() As ComprobanteEmisor
            Get
                If (Me.emisorField Is Nothing) Then
                    ' The field changes from Nothing to a new instance on this path, but no
                    ' PropertyChanged is raised.
                    Me.emisorField = New ComprobanteEmisor()
                End If
                Return Me.emisorField
            End Get
            Set(value As ComprobanteEmisor)
                ' Setter pattern shared by every reference-typed property here. When the field
                ' already holds an object, Equals decides whether to store and notify. When the
                ' field is Nothing, the value is stored and the event raised unconditionally, even
                ' if the value is also Nothing.
                If (Not Me.emisorField Is Nothing) Then
                    ' ComprobanteEmisor does not override Equals, so this compares references.
                    ' Assigning the very same instance back raises nothing, while a separate
                    ' instance with identical contents is stored and notified.
                    If (Not Me.emisorField.Equals(value)) Then
                        Me.emisorField = value
                        Me.OnPropertyChanged("Emisor")
                    End If
                Else
                    ' Example: setting Emisor to Nothing twice on a fresh instance raises the
                    ' event both times. The next Get then replaces Nothing with a new empty
                    ' ComprobanteEmisor.
                    Me.emisorField = value
                    Me.OnPropertyChanged("Emisor")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same lazy-get, notify-on-set pattern as Emisor. A Nothing assigned here is replaced by a
        ''' new empty ComprobanteReceptor on the next read.
        ''' </summary>
        Public Property Receptor() As ComprobanteReceptor
            Get
                If (Me.receptorField Is Nothing) Then
                    Me.receptorField = New ComprobanteReceptor()
                End If
                Return Me.receptorField
            End Get
            Set(value As ComprobanteReceptor)
                If (Not Me.receptorField Is Nothing) Then
                    If (Not Me.receptorField.Equals(value)) Then
                        Me.receptorField = value
                        Me.OnPropertyChanged("Receptor")
                    End If
                Else
                    Me.receptorField = value
                    Me.OnPropertyChanged("Receptor")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("Concepto", IsNullable:=False)>
        Public Property Conceptos() As List(Of ComprobanteConcepto)
            Get
                If (Me.conceptosField Is Nothing) Then
                    conceptosField = New List(Of ComprobanteConcepto)
                End If
                Return Me.conceptosField
            End Get
            Set(value As List(Of ComprobanteConcepto))
                If (Not Me.conceptosField Is Nothing) Then
                    ' List(Of T) does not override Equals, so only reassigning the same list
                    ' instance counts as no change. Editing items through Add or Remove never
                    ' raises PropertyChanged for Conceptos.
                    If (Not Me.conceptosField.Equals(value)) Then
                        Me.conceptosField = value
                        Me.OnPropertyChanged("Conceptos")
                    End If
                Else
                    Me.conceptosField = value
                    Me.OnPropertyChanged("Conceptos")
                End If
            End Set
        End Property

        Public Property Impuestos() As ComprobanteImpuestos
            Get
                If (Me.impuestosField Is Nothing) Then
                    Me.impuestosField = New ComprobanteImpuestos()
                End If
                Return Me.impuestosField
            End Get
            Set(value As ComprobanteImpuestos)
                If (Not Me.impuestosField Is Nothing) Then
                    If (Not Me.impuestosField.Equals(value)) Then
                        Me.impuestosField = value
                        Me.OnPropertyChanged("Impuestos")
                    End If
                Else
                    Me.impuestosField = value
                    Me.OnPropertyChanged("Impuestos")
                End If
            End Set
        End Property

        Public Property Complemento() As ComprobanteComplemento
            Get
                If (Me.complementoField Is Nothing) Then
                    Me.complementoField = New ComprobanteComplemento()
                End If
                Return Me.complementoField
            End Get
            Set(value As ComprobanteComplemento)
                If (Not Me.complementoField Is Nothing) Then
                    If (Not Me.complementoField.Equals(value)) Then
                        Me.complementoField = value
                        Me.OnPropertyChanged("Complemento")
                    End If
                Else
                    Me.complementoField = value
                    Me.OnPropertyChanged("Complemento")
                End If
            End Set
        End Property

        Public Property Addenda() As ComprobanteAddenda
            Get
                ' The getter never returns Nothing, so serialization always reaches a
                ' ComprobanteAddenda object and produces an Addenda element even when nothing was
                ' added to it. Complemento behaves the same way.
                If (Me.addendaField Is Nothing) Then
                    Me.addendaField = New ComprobanteAddenda()
                End If
                Return Me.addendaField
            End Get
            Set(value As ComprobanteAddenda)
                If (Not Me.addendaField Is Nothing) Then
                    If (Not Me.addendaField.Equals(value)) Then
                        Me.addendaField = value
                        Me.OnPropertyChanged("Addenda")
                    End If
                Else
                    Me.addendaField = value
                    Me.OnPropertyChanged("Addenda")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set(value As String)
                ' version has a default, so on a new instance this first branch runs. Setting
                ' "3.0" again compares equal with String.Equals and raises nothing.
                If (Not Me.versionField Is Nothing) Then
                    ' String.Equals is ordinal and case-sensitive, so "a" replacing "A" counts as
                    ' a change. Equals(Nothing) is False, so clearing a string that was set always
                    ' notifies.
                    If (Not Me.versionField.Equals(value)) Then
                        Me.versionField = value
                        Me.OnPropertyChanged("version")
                    End If
                Else
                    Me.versionField = value
                    Me.OnPropertyChanged("version")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property serie() As String
            Get
                Return Me.serieField
            End Get
            Set(value As String)
                If (Not Me.serieField Is Nothing) Then
                    If (Not Me.serieField.Equals(value)) Then
                        Me.serieField = value
                        Me.OnPropertyChanged("serie")
                    End If
                Else
                    Me.serieField = value
                    Me.OnPropertyChanged("serie")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property folio() As String
            Get
                Return Me.folioField
            End Get
            Set(value As String)
                If (Not Me.folioField Is Nothing) Then
                    If (Not Me.folioField.Equals(value)) Then
                        Me.folioField = value
                        Me.OnPropertyChanged("folio")
                    End If
                Else
                    Me.folioField = value
                    Me.OnPropertyChanged("folio")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set(value As Date)
                ' Value-type setters skip the Nothing check. Date.Equals compares ticks and
                ' ignores Kind, so a value with the same ticks but a different Kind is treated as
                ' unchanged, and the stored value keeps its original Kind.
                If (Not Me.fechaField.Equals(value)) Then
                    Me.fechaField = value
                    Me.OnPropertyChanged("fecha")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property sello() As String
            Get
                Return Me.selloField
            End Get
            Set(value As String)
                If (Not Me.selloField Is Nothing) Then
                    If (Not Me.selloField.Equals(value)) Then
                        Me.selloField = value
                        Me.OnPropertyChanged("sello")
                    End If
                Else
                    Me.selloField = value
                    Me.OnPropertyChanged("sello")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property formaDePago() As String
            Get
                Return Me.formaDePagoField
            End Get
            Set(value As String)
                If (Not Me.formaDePagoField Is Nothing) Then
                    If (Not Me.formaDePagoField.Equals(value)) Then
                        Me.formaDePagoField = value
                        Me.OnPropertyChanged("formaDePago")
                    End If
                Else
                    Me.formaDePagoField = value
                    Me.OnPropertyChanged("formaDePago")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property noCertificado() As String
            Get
                Return Me.noCertificadoField
            End Get
            Set(value As String)
                If (Not Me.noCertificadoField Is Nothing) Then
                    If (Not Me.noCertificadoField.Equals(value)) Then
                        Me.noCertificadoField = value
                        Me.OnPropertyChanged("noCertificado")
                    End If
                Else
                    Me.noCertificadoField = value
                    Me.OnPropertyChanged("noCertificado")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property certificado() As String
            Get
                Return Me.certificadoField
            End Get
            Set(value As String)
                If (Not Me.certificadoField Is Nothing) Then
                    If (Not Me.certificadoField.Equals(value)) Then
                        Me.certificadoField = value
                        Me.OnPropertyChanged("certificado")
                    End If
                Else
                    Me.certificadoField = value
                    Me.OnPropertyChanged("certificado")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property condicionesDePago() As String
            Get
                Return Me.condicionesDePagoField
            End Get
            Set(value As String)
                If (Not Me.condicionesDePagoField Is Nothing) Then
                    If (Not Me.condicionesDePagoField.Equals(value)) Then
                        Me.condicionesDePagoField = value
                        Me.OnPropertyChanged("condicionesDePago")
                    End If
                Else
                    Me.condicionesDePagoField = value
                    Me.OnPropertyChanged("condicionesDePago")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property subTotal() As Decimal
            Get
                Return Me.subTotalField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals compares numeric value, not scale. With 100.0 stored, setting
                ' 100.00 counts as no change and the stored 100.0 stays.
                If (Not Me.subTotalField.Equals(value)) Then
                    Me.subTotalField = value
                    Me.OnPropertyChanged("subTotal")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property descuento() As Decimal
            Get
                Return Me.descuentoField
            End Get
            Set(value As Decimal)
                ' Changing descuento leaves descuentoSpecified untouched. Both must be set for the
                ' discount to appear in the output.
                If (Not Me.descuentoField.Equals(value)) Then
                    Me.descuentoField = value
                    Me.OnPropertyChanged("descuento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. When reading a document whose descuento
        ''' attribute is present, the serializer sets this flag to True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property descuentoSpecified() As Boolean
            Get
                Return Me.descuentoFieldSpecified
            End Get
            Set(value As Boolean)
                ' The flag notifies under its own name, so toggling it raises descuentoSpecified
                ' but not descuento.
                If (Not Me.descuentoFieldSpecified.Equals(value)) Then
                    Me.descuentoFieldSpecified = value
                    Me.OnPropertyChanged("descuentoSpecified")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property motivoDescuento() As String
            Get
                Return Me.motivoDescuentoField
            End Get
            Set(value As String)
                If (Not Me.motivoDescuentoField Is Nothing) Then
                    If (Not Me.motivoDescuentoField.Equals(value)) Then
                        Me.motivoDescuentoField = value
                        Me.OnPropertyChanged("motivoDescuento")
                    End If
                Else
                    Me.motivoDescuentoField = value
                    Me.OnPropertyChanged("motivoDescuento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Serialized as an attribute named TipoCambio, matching the property name's
        ''' capitalization, while most attributes here are lower-case. Moneda follows the same rule.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property TipoCambio() As String
            Get
                Return Me.tipoCambioField
            End Get
            Set(value As String)
                If (Not Me.tipoCambioField Is Nothing) Then
                    If (Not Me.tipoCambioField.Equals(value)) Then
                        Me.tipoCambioField = value
                        Me.OnPropertyChanged("TipoCambio")
                    End If
                Else
                    Me.tipoCambioField = value
                    Me.OnPropertyChanged("TipoCambio")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Moneda() As String
            Get
                Return Me.monedaField
            End Get
            Set(value As String)
                If (Not Me.monedaField Is Nothing) Then
                    If (Not Me.monedaField.Equals(value)) Then
                        Me.monedaField = value
                        Me.OnPropertyChanged("Moneda")
                    End If
                Else
                    Me.monedaField = value
                    Me.OnPropertyChanged("Moneda")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set(value As Decimal)
                If (Not Me.totalField.Equals(value)) Then
                    Me.totalField = value
                    Me.OnPropertyChanged("total")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property metodoDePago() As String
            Get
                Return Me.metodoDePagoField
            End Get
            Set(value As String)
                If (Not Me.metodoDePagoField Is Nothing) Then
                    If (Not Me.metodoDePagoField.Equals(value)) Then
                        Me.metodoDePagoField = value
                        Me.OnPropertyChanged("metodoDePago")
                    End If
                Else
                    Me.metodoDePagoField = value
                    Me.OnPropertyChanged("metodoDePago")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written as the enum member's name, or as its XmlEnum name if the enum declares one.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property tipoDeComprobante() As ComprobanteTipoDeComprobante
            Get
                Return Me.tipoDeComprobanteField
            End Get
            Set(value As ComprobanteTipoDeComprobante)
                If (Not Me.tipoDeComprobanteField.Equals(value)) Then
                    Me.tipoDeComprobanteField = value
                    Me.OnPropertyChanged("tipoDeComprobante")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Serializador de objetos
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and then reused by every Serialize and Deserialize call of
                ' this class. This avoids repeating the code-generation work that constructing an
                ' XmlSerializer for a type involves.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Evento para detectar cambios en propiedades del objeto
        ''' </summary>
        Public Event PropertyChanged(ByVal obj As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Metodo para invocar el evento de cambios en obj
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            ' With no subscribers RaiseEvent does nothing, so setters can call this freely. The
            ' sender is this instance, and subclasses can override this method to intercept every
            ' notification.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Serializa el objeto a XML
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim xml As String = String.Empty
            Try
                ms = New MemoryStream()
                ' The serializer writes the encoded XML bytes, declaration included, and leaves
                ' the stream position at the end.
                Serializer.Serialize(ms, Me)
                ' Rewinding is required: without it ReadToEnd would start at the end of the stream
                ' and return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' StreamReader decodes the bytes as UTF-8 by default and detects a byte order mark
                ' if one was written.
                reader = New StreamReader(ms)
                xml = reader.ReadToEnd
            Finally
                If Not reader Is Nothing Then
                    ' Disposing the reader also closes ms. The later ms.Dispose is a second call,
                    ' which Dispose allows.
                    reader.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Deserializa el xml para crear el objeto
        ''' </summary>
        ''' <param name="xml">El xml que se va a deserializar</param>
        ''' <param name="obj">Objeto resultante</param>
        ''' <param name="exception">Excepción si es que existe</param>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Comprobante, ByRef exception As Exception) As Boolean
            ' Both outputs are reset before the attempt, so a caller reusing variables never sees
            ' a stale object or exception after a failure.
            exception = Nothing
            obj = Nothing
            Try
                ' Delegates to the single-argument overload. Any failure there becomes a False
                ' return with the exception handed back, including Nothing input, malformed XML or
                ' a different root element.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deserializa el xml para crear el objeto
        ''' </summary>
        ''' <param name="xml">El xml que se va a deserializar</param>
        ''' <param name="obj">Objeto resultante</param>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Comprobante) As Boolean
            ' Convenience form that discards the exception, so callers learn only whether the call
            ' succeeded.
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Overloads Shared Function Deserialize(ByVal xml As String) As Comprobante
            Dim reader As StringReader = Nothing
            Dim obj As Comprobante
            Try
                ' A Nothing xml makes StringReader throw ArgumentNullException, which this
                ' overload passes on to its caller.
                reader = New StringReader(xml)
                obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), Comprobante)
            Finally
                If Not reader Is Nothing Then
                    reader.Dispose()
                End If
            End Try
            Return obj
        End Function

        ''' <summary>
        ''' Guarda el objeto en formato XML en el archivo especificado
        ''' </summary>
        ''' <param name="fileName">Archivo en donde se quiere guardar el objeto</param>
        ''' <param name="exception">Excepción de existir alguna</param>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' Same success-flag wrapper as Deserialize: exceptions from serializing or writing
            ' come back through exception, with a False result.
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
        ''' Guarda el objeto en formato XML en el archivo especificado
        ''' </summary>
        ''' <param name="fileName">Archivo en donde se quiere guardar el objeto</param>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' Serializing first means a failure in Serialize throws before the file is opened,
                ' leaving any existing file untouched.
                Dim xmlString As String = Serialize()
                ' A Nothing or invalid path throws here, before anything is written.
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' CreateText creates the file, or overwrites an existing one, and writes UTF-8
                ' text. A missing directory throws DirectoryNotFoundException.
                streamWriter = xmlFile.CreateText
                ' WriteLine adds a line terminator, so the file holds the Serialize output
                ' followed by a newline.
                streamWriter.WriteLine(xmlString)
                ' Close flushes buffered text to disk. The Dispose in Finally then only matters
                ' when an earlier line threw.
                streamWriter.Close()
            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        ''' <param name="fileName">Archivo a leer</param>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Comprobante, ByRef exception As Exception) As Boolean
            ' Outputs are cleared first, so a failed load leaves obj as Nothing and exception
            ' holding the cause.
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
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        ''' <param name="fileName">Archivo a leer</param>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Comprobante) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Comprobante
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise. FileAccess.Read lets a read-only file still be loaded.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                ' Both streams are closed before parsing, so the file is released while
                ' Deserialize runs. The Finally block disposes them again only to cover a failed
                ' read.
                sr.Close()
                file.Close()
                ' Parsing reuses Deserialize(String), so loading from a file follows the same
                ' root-element rules and exceptions as text input.
                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then
                    file.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Clona el objeto actual
        ''' </summary>
        Public Overridable Function Clone() As Comprobante
            ' MemberwiseClone makes a shallow copy. The clone shares every child object already
            ' created, such as Emisor and the Conceptos list, so edits made through one copy show
            ' in the other. The event's handler list is copied as well, so existing subscribers
            ' also receive the clone's notifications. Children still Nothing are created
            ' separately by each copy.
            Return CType(Me.MemberwiseClone, Comprobante)
        End Function

    End Class

    ''' <summary>
    ''' Issuer data: two address child elements plus rfc and nombre attributes, with the same lazy
    ''' getters, change notification and XML helpers as Comprobante.
    ''' </summary>
    <System.Serializable(),
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteEmisor
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Both address children are created on first read, so serialization writes DomicilioFiscal
        ''' and ExpedidoEn elements even when they were left empty.
        ''' </summary>
        Private domicilioFiscalField As t_UbicacionFiscal

        Private expedidoEnField As t_Ubicacion

        Private rfcField As String

        Private nombreField As String

        Public Property DomicilioFiscal() As t_UbicacionFiscal
            Get
                If (Me.domicilioFiscalField Is Nothing) Then
                    Me.domicilioFiscalField = New t_UbicacionFiscal()
                End If
                Return Me.domicilioFiscalField
            End Get
            Set(value As t_UbicacionFiscal)
                If (Not Me.domicilioFiscalField Is Nothing) Then
                    If (Not Me.domicilioFiscalField.Equals(value)) Then
                        Me.domicilioFiscalField = value
                        Me.OnPropertyChanged("DomicilioFiscal")
                    End If
                Else
                    Me.domicilioFiscalField = value
                    Me.OnPropertyChanged("DomicilioFiscal")
                End If
            End Set
        End Property

        Public Property ExpedidoEn() As t_Ubicacion
            Get
                ' A read creates the address without raising PropertyChanged. Only assignments
                ' through Set notify.
                If (Me.expedidoEnField Is Nothing) Then
                    Me.expedidoEnField = New t_Ubicacion()
                End If
                Return Me.expedidoEnField
            End Get
            Set(value As t_Ubicacion)
                If (Not Me.expedidoEnField Is Nothing) Then
                    If (Not Me.expedidoEnField.Equals(value)) Then
                        Me.expedidoEnField = value
                        Me.OnPropertyChanged("ExpedidoEn")
                    End If
                Else
                    Me.expedidoEnField = value
                    Me.OnPropertyChanged("ExpedidoEn")
                End If
            End Set
        End Property

        ''' <summary>
        ''' rfc and nombre have no default, so they stay Nothing, and are omitted from the XML,
        ''' until set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(value As String)
                ' Same rule as Comprobante's string setters: ordinal comparison, and an event on
                ' every assignment while the field is Nothing.
                If (Not Me.rfcField Is Nothing) Then
                    If (Not Me.rfcField.Equals(value)) Then
                        Me.rfcField = value
                        Me.OnPropertyChanged("rfc")
                    End If
                Else
                    Me.rfcField = value
                    Me.OnPropertyChanged("rfc")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(value As String)
                If (Not Me.nombreField Is Nothing) Then
                    If (Not Me.nombreField.Equals(value)) Then
                        Me.nombreField = value
                        Me.OnPropertyChanged("nombre")
                    End If
                Else
                    Me.nombreField = value
                    Me.OnPropertyChanged("nombre")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Serializador de objetos
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' This cache is separate from Comprobante's. It has ComprobanteEmisor as its root
                ' type and serves only this class's standalone Serialize, Deserialize and file
                ' methods. Within a full Comprobante, the issuer is written by Comprobante's
                ' serializer as a nested Emisor element.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisor))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Evento para detectar cambios en propiedades del objeto
        ''' </summary>
        Public Event PropertyChanged(ByVal obj As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Metodo para invocar el evento de cambios en obj
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            ' Handlers on a parent Comprobante are not notified of edits made here. Only
            ' subscribers of this ComprobanteEmisor instance receive them.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Serializa el objeto a XML
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim xml As String = String.Empty
            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ' Same rewind-then-read sequence as Comprobante.Serialize. Skipping the Seek would
                ' yield an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                xml = reader.ReadToEnd
            Finally
                If Not reader Is Nothing Then
                    reader.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Deserializa el xml para crear el objeto
        ''' </summary>
        ''' <param name="xml">El xml que se va a deserializar</param>
        ''' <param name="obj">Objeto resultante</param>
        ''' <param name="exception">Excepción si es que existe</param>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' On any failure, including XML whose root does not match this class's serializer,
                ' this returns False with obj set to Nothing.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deserializa el xml para crear el objeto
        ''' </summary>
        ''' <param name="xml">El xml que se va a deserializar</param>
        ''' <param name="obj">Objeto resultante</param>
        Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
            Dim reader As StringReader = Nothing
            Dim obj As ComprobanteEmisor
            Try
                reader = New StringReader(xml)
                ' Parsing uses this class's own root mapping, independent of the element name
                ' Comprobante gives the issuer.
                obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), ComprobanteEmisor)
            Finally
                If Not reader Is Nothing Then
                    reader.Dispose()
                End If
            End Try
            Return obj
        End Function

        ''' <summary>
        ''' Guarda el objeto en formato XML en el archivo especificado
        ''' </summary>
        ''' <param name="fileName">Archivo en donde se quiere guardar el objeto</param>
        ''' <param name="exception">Excepción de existir alguna</param>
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
        ''' Guarda el objeto en formato XML en el archivo especificado
        ''' </summary>
        ''' <param name="fileName">Archivo en donde se quiere guardar el objeto</param>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' Overwrites any existing file at fileName with UTF-8 text.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        ''' <param name="fileName">Archivo a leer</param>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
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
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        ''' <param name="fileName">Archivo a leer</param>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Genera el objeto apartir de el contenido de un archivo en XML
        ''' </summary>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                ' Streams are closed before parsing. The Finally block repeats the disposal only
                ' to cover a failed read.
                sr.Close()
                file.Close()
                Return Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then
                    file.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Clona el objeto actual
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisor
            ' Shallow copy: the clone shares any DomicilioFiscal and ExpedidoEn objects already
            ' created, and the PropertyChanged subscribers. rfc and nombre are strings, so
            ' reassigning them on one copy leaves the other unchanged.
            Return CType(Me.MemberwiseClone, ComprobanteEmisor)
        End Function

    End Class
End Namespace
