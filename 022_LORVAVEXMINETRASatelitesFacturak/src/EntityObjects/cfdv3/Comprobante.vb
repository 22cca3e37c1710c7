' Models a version 3 comprobante document and its issuer as XML-serializable objects that announce
' every property change. Comprobante is the document root: its child elements (Emisor, Receptor,
' Conceptos, Impuestos, Complemento, Addenda) are created empty on first read, and its XML
' attributes hold strings, dates, decimals and an enum. Each setter compares the new value with
' the stored one and raises PropertyChanged through OnPropertyChanged only when they differ, or
' whenever the stored reference is Nothing. Comprobante and ComprobanteEmisor each keep their own
' lazily built shared XmlSerializer behind Serialize, Deserialize, SaveToFile and LoadFromFile,
' whose Boolean overloads catch exceptions and return them ByRef.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3
    ''' <summary>
    ''' XmlRoot lets this class be the document element in its namespace; IsNullable False means the
    ''' serializer never writes the root as a nil element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)> _
    Public Class Comprobante
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' The child-object fields stay Nothing until their getter first runs, a setter assigns
        ''' them, or deserialization fills them.
        ''' </summary>
        Private emisorField As ComprobanteEmisor

        Private receptorField As ComprobanteReceptor

        Private conceptosField As List(Of ComprobanteConcepto)

        Private impuestosField As ComprobanteImpuestos

        Private complementoField As ComprobanteComplemento

        Private addendaField As ComprobanteAddenda

        Private versionField As String

        Private serieField As String

        Private folioField As String

        Private fechaField As Date

        Private selloField As String

        Private formaDePagoField As String

        Private noCertificadoField As String

        Private certificadoField As String

        Private condicionesDePagoField As String

        Private subTotalField As Decimal

        Private descuentoField As Decimal

        ''' <summary>
        ''' Declared with Dim, which at class level is private; it backs descuentoSpecified.
        ''' </summary>
        Dim descuentoFieldSpecified As Boolean

        Private motivoDescuentoField As String

        Private tipoCambioField As String

        Private monedaField As String

        Private totalField As Decimal

        Private metodoDePagoField As String

        Private tipoDeComprobanteField As ComprobanteTipoDeComprobante


        ''' <summary>
        ''' XmlSerializer also runs this constructor when reading, so a document without a version
        ''' attribute still reads back with version "3.0".
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.versionField = "3.0"
        End Sub

        ''' <summary>
        ''' Reading Emisor never returns Nothing: the first read creates an empty ComprobanteEmisor
        ''' without raising PropertyChanged. The other child getters work the same way, so an
        ''' untouched Comprobante still serializes all six child elements, empty.
        ''' </summary>
        Public Property Emisor() As ComprobanteEmisor
            Get
                If (Me.emisorField Is Nothing) Then Me.emisorField = New ComprobanteEmisor
                Return Me.emisorField
            End Get
            Set(ByVal value As ComprobanteEmisor)
                ' ComprobanteEmisor doesn't override Equals, so this compares references:
                ' assigning the same instance raises nothing, while a different instance with the
                ' same contents raises "Emisor". While the field is Nothing any assignment raises,
                ' even of Nothing, and the next read then replaces that Nothing with a new empty
                ' object.
                If Me.emisorField IsNot Nothing Then
                    If Not Me.emisorField.Equals(value) Then
                        Me.emisorField = value
                        OnPropertyChanged("Emisor")
                    End If
                Else
                    Me.emisorField = value
                    OnPropertyChanged("Emisor")
                End If
            End Set
        End Property

        Public Property Receptor() As ComprobanteReceptor
            Get
                If (Me.receptorField Is Nothing) Then Me.receptorField = New ComprobanteReceptor
                Return Me.receptorField
            End Get
            Set(ByVal value As ComprobanteReceptor)
                If Me.receptorField IsNot Nothing Then
                    If Not Me.receptorField.Equals(value) Then
                        Me.receptorField = value
                        OnPropertyChanged("Receptor")
                    End If
                Else
                    Me.receptorField = value
                    OnPropertyChanged("Receptor")
                End If
            End Set
        End Property

        ''' <summary>
        ''' XmlArrayItem writes Conceptos as a wrapper element with one Concepto child per list
        ''' item, in list order.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Concepto", IsNullable:=False)> _
        Public Property Conceptos() As List(Of ComprobanteConcepto)
            Get
                If (Me.conceptosField Is Nothing) Then Me.conceptosField = New List(Of ComprobanteConcepto)
                Return Me.conceptosField
            End Get
            Set(ByVal value As List(Of ComprobanteConcepto))
                ' List doesn't override Equals, so only assigning a different list instance raises
                ' "Conceptos"; adding or removing items in the current list raises nothing.
                If Me.conceptosField IsNot Nothing Then
                    If Not Me.conceptosField.Equals(value) Then
                        Me.conceptosField = value
                        OnPropertyChanged("Conceptos")
                    End If
                Else
                    Me.conceptosField = value
                    OnPropertyChanged("Conceptos")
                End If
            End Set
        End Property

        Public Property Impuestos() As ComprobanteImpuestos
            Get
                If (Me.impuestosField Is Nothing) Then Me.impuestosField = New ComprobanteImpuestos
                Return Me.impuestosField
            End Get
            Set(ByVal value As ComprobanteImpuestos)
                If Me.impuestosField IsNot Nothing Then
                    If Not Me.impuestosField.Equals(value) Then
                        Me.impuestosField = value
                        OnPropertyChanged("Impuestos")
                    End If
                Else
                    Me.impuestosField = value
                    OnPropertyChanged("Impuestos")
                End If
            End Set
        End Property

        Public Property Complemento() As ComprobanteComplemento
            Get
                If (Me.complementoField Is Nothing) Then Me.complementoField = New ComprobanteComplemento
                Return Me.complementoField
            End Get
            Set(ByVal value As ComprobanteComplemento)
                If Me.complementoField IsNot Nothing Then
                    If Not Me.complementoField.Equals(value) Then
                        Me.complementoField = value
                        OnPropertyChanged("Complemento")
                    End If
                Else
                    Me.complementoField = value
                    OnPropertyChanged("Complemento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A new ComprobanteAddenda starts with an empty Any list, so the lazily created Addenda
        ''' serializes as an empty element.
        ''' </summary>
        Public Property Addenda() As ComprobanteAddenda
            Get
                If (Me.addendaField Is Nothing) Then Me.addendaField = New ComprobanteAddenda
                Return Me.addendaField
            End Get
            Set(ByVal value As ComprobanteAddenda)
                If Me.addendaField IsNot Nothing Then
                    If Not Me.addendaField.Equals(value) Then
                        Me.addendaField = value
                        OnPropertyChanged("Addenda")
                    End If
                Else
                    Me.addendaField = value
                    OnPropertyChanged("Addenda")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set(ByVal value As String)
                ' String.Equals compares text ordinally: with version "3.0", assigning "3.0"
                ' raises nothing and assigning "3.2" raises "version". With the field Nothing, any
                ' assignment raises.
                If Me.versionField IsNot Nothing Then
                    If Not Me.versionField.Equals(value) Then
                        Me.versionField = value
                        OnPropertyChanged("version")
                    End If
                Else
                    Me.versionField = value
                    OnPropertyChanged("version")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The serializer leaves a Nothing string attribute out of the XML, so serie appears only
        ''' once it has a value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                If Me.serieField IsNot Nothing Then
                    If Not Me.serieField.Equals(value) Then
                        Me.serieField = value
                        OnPropertyChanged("serie")
                    End If
                Else
                    Me.serieField = value
                    OnPropertyChanged("serie")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property folio() As String
            Get
                Return Me.folioField
            End Get
            Set(ByVal value As String)
                ' folio starts Nothing, so its first assignment always raises; later ones raise
                ' only when the text differs, "A1" and "a1" counting as different.
                If Me.folioField IsNot Nothing Then
                    If Not Me.folioField.Equals(value) Then
                        Me.folioField = value
                        OnPropertyChanged("folio")
                    End If
                Else
                    Me.folioField = value
                    OnPropertyChanged("folio")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type, so there is no Nothing branch; the field starts at Date's default,
        ''' and assigning that default to a new object raises nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set(ByVal value As Date)
                ' Because Date has no Specified flag here, fecha is always written as an
                ' attribute, even when never assigned.
                If Not Me.fechaField.Equals(value) Then
                    Me.fechaField = value
                    OnPropertyChanged("fecha")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property sello() As String
            Get
                Return Me.selloField
            End Get
            Set(ByVal value As String)
                ' sello starts Nothing like the other string attributes, so it is omitted from the
                ' XML until set.
                If Me.selloField IsNot Nothing Then
                    If Not Me.selloField.Equals(value) Then
                        Me.selloField = value
                        OnPropertyChanged("sello")
                    End If
                Else
                    Me.selloField = value
                    OnPropertyChanged("sello")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property formaDePago() As String
            Get
                Return Me.formaDePagoField
            End Get
            Set(ByVal value As String)
                ' Same comparison rule as the other strings; the raised name matches the property
                ' name exactly, which is what bindings listen for.
                If Me.formaDePagoField IsNot Nothing Then
                    If Not Me.formaDePagoField.Equals(value) Then
                        Me.formaDePagoField = value
                        OnPropertyChanged("formaDePago")
                    End If
                Else
                    Me.formaDePagoField = value
                    OnPropertyChanged("formaDePago")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noCertificado() As String
            Get
                Return Me.noCertificadoField
            End Get
            Set(ByVal value As String)
                ' noCertificado and certificado are plain strings; no check ties one to the other
                ' or to sello.
                If Me.noCertificadoField IsNot Nothing Then
                    If Not Me.noCertificadoField.Equals(value) Then
                        Me.noCertificadoField = value
                        OnPropertyChanged("noCertificado")
                    End If
                Else
                    Me.noCertificadoField = value
                    OnPropertyChanged("noCertificado")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property certificado() As String
            Get
                Return Me.certificadoField
            End Get
            Set(ByVal value As String)
                If Me.certificadoField IsNot Nothing Then
                    If Not Me.certificadoField.Equals(value) Then
                        Me.certificadoField = value
                        OnPropertyChanged("certificado")
                    End If
                Else
                    Me.certificadoField = value
                    OnPropertyChanged("certificado")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property condicionesDePago() As String
            Get
                Return Me.condicionesDePagoField
            End Get
            Set(ByVal value As String)
                ' Assigning an empty string over Nothing raises and makes the attribute appear in
                ' the XML with an empty value.
                If Me.condicionesDePagoField IsNot Nothing Then
                    If Not Me.condicionesDePagoField.Equals(value) Then
                        Me.condicionesDePagoField = value
                        OnPropertyChanged("condicionesDePago")
                    End If
                Else
                    Me.condicionesDePagoField = value
                    OnPropertyChanged("condicionesDePago")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property subTotal() As Decimal
            Get
                Return Me.subTotalField
            End Get
            Set(ByVal value As Decimal)
                ' Decimal.Equals compares numeric value only. Example: a new object holds 0, so
                ' assigning 0 raises nothing and 100.50 raises "subTotal"; then assigning 100.5
                ' raises nothing and leaves 100.50 stored, which keeps its two-digit scale in the
                ' XML.
                If Not Me.subTotalField.Equals(value) Then
                    Me.subTotalField = value
                    OnPropertyChanged("subTotal")
                End If
            End Set
        End Property

        ''' <summary>
        ''' descuento is written as an attribute only while descuentoSpecified is True, following
        ''' the serializer's Specified naming rule; setting descuento alone does not set that flag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property descuento() As Decimal
            Get
                Return Me.descuentoField
            End Get
            Set(ByVal value As Decimal)
                If Not Me.descuentoField.Equals(value) Then
                    Me.descuentoField = value
                    OnPropertyChanged("descuento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; when reading, the serializer sets it
        ''' True if the descuento attribute is present, and it stays False otherwise.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property descuentoSpecified() As Boolean
            Get
                Return Me.descuentoFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                If Not Me.descuentoFieldSpecified.Equals(value) Then
                    Me.descuentoFieldSpecified = value
                    OnPropertyChanged("descuentoSpecified")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property motivoDescuento() As String
            Get
                Return Me.motivoDescuentoField
            End Get
            Set(ByVal value As String)
                ' motivoDescuento is independent of descuentoSpecified; a non-Nothing value is
                ' written even while descuento is left out.
                If Me.motivoDescuentoField IsNot Nothing Then
                    If Not Me.motivoDescuentoField.Equals(value) Then
                        Me.motivoDescuentoField = value
                        OnPropertyChanged("motivoDescuento")
                    End If
                Else
                    Me.motivoDescuentoField = value
                    OnPropertyChanged("motivoDescuento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Exchange rate is kept as text, so no numeric parsing or range check happens here; the
        ''' raised name keeps the property's capital letter.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property TipoCambio() As String
            Get
                Return Me.tipoCambioField
            End Get
            Set(ByVal value As String)
                If Me.tipoCambioField IsNot Nothing Then
                    If Not Me.tipoCambioField.Equals(value) Then
                        Me.tipoCambioField = value
                        OnPropertyChanged("TipoCambio")
                    End If
                Else
                    Me.tipoCambioField = value
                    OnPropertyChanged("TipoCambio")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Moneda() As String
            Get
                Return Me.monedaField
            End Get
            Set(ByVal value As String)
                ' Moneda is a free string; no list of allowed values is checked.
                If Me.monedaField IsNot Nothing Then
                    If Not Me.monedaField.Equals(value) Then
                        Me.monedaField = value
                        OnPropertyChanged("Moneda")
                    End If
                Else
                    Me.monedaField = value
                    OnPropertyChanged("Moneda")
                End If
            End Set
        End Property

        ''' <summary>
        ''' total is stored as given; nothing here derives it from subTotal and descuento, so
        ''' callers keep those three consistent.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set(ByVal value As Decimal)
                If Not Me.totalField.Equals(value) Then
                    Me.totalField = value
                    OnPropertyChanged("total")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property metodoDePago() As String
            Get
                Return Me.metodoDePagoField
            End Get
            Set(ByVal value As String)
                ' metodoDePago follows the same Nothing-then-compare rule as the other strings.
                If Me.metodoDePagoField IsNot Nothing Then
                    If Not Me.metodoDePagoField.Equals(value) Then
                        Me.metodoDePagoField = value
                        OnPropertyChanged("metodoDePago")
                    End If
                Else
                    Me.metodoDePagoField = value
                    OnPropertyChanged("metodoDePago")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The field starts at the enum's default value and, with no Specified flag, that value is
        ''' written even if never assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property tipoDeComprobante() As ComprobanteTipoDeComprobante
            Get
                Return Me.tipoDeComprobanteField
            End Get
            Set(ByVal value As ComprobanteTipoDeComprobante)
                If Not Me.tipoDeComprobanteField.Equals(value) Then
                    Me.tipoDeComprobanteField = value
                    OnPropertyChanged("tipoDeComprobante")
                End If
            End Set
        End Property

#Region " Serialize/Deserialize "

        ''' <summary>
        ''' Shared by all Comprobante instances and built on the first read of Serializer; it is
        ''' separate from the serializers in the child classes.
        ''' </summary>
        Private Shared sSerializer As Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

#Region " INotifyPropertyChanged "

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Public and overridable, so callers and subclasses can raise a notification for any name;
        ''' RaiseEvent with no handlers attached does nothing.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

#End Region
#Region " Serialize/Deserialize "

        ''' <summary>
        ''' Serializing reads every child property, so this call itself fills any Nothing child
        ''' field with an empty object, without raising PropertyChanged.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ' Create a new memory stream object to contain the serialized object.
                ms = New MemoryStream()

                ' Serializes the object and inserts the result in the memory stream.
                Serializer.Serialize(ms, Me)

                ' Reset the stream to the beginning.
                ms.Seek(0, SeekOrigin.Begin)

                ' Create a stream reader to extract the serialized object.
                sr = New StreamReader(ms)

                ' Return the serialized object.
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Clears both outputs first; after False, obj is Nothing and exception holds the parse
        ''' error.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As Comprobante, _
                                           ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As Comprobante) As Boolean
            Dim exception As Exception = Nothing

            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' The root element must match this class's XmlRoot name and namespace, or the serializer
        ''' throws; the Boolean overloads catch that.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As Comprobante
            Dim xs As Xml.XmlReader = Nothing
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                xs = System.Xml.XmlReader.Create(sr)
                Return CType(Comprobante.Serializer.Deserialize(xs), Comprobante)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Reports write failures through exception instead of throwing; serialization runs before
        ''' the file is opened.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                               ByRef exception As Exception) As Boolean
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
        ''' Serialize runs before CreateText, so an exception there leaves an existing file
        ''' unchanged; otherwise the file is overwritten with the XML and a trailing line break.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim stm As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()

                Dim ArchivoXML As New FileInfo(fileName)

                stm = ArchivoXML.CreateText

                stm.WriteLine(xml)

                stm.Close()
            Finally
                If stm IsNot Nothing Then stm.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Missing files, read errors and bad XML all end as False with obj Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                                            ByRef obj As Comprobante, _
                                            ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, _
                                            ByRef obj As Comprobante) As Boolean
            Dim exception As Exception = Nothing

            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the whole file as text and closes it before parsing, so the file is no longer held
        ''' open while Deserialize runs.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Comprobante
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

#End Region

#Region " Clone "

        ''' <summary>
        ''' Shallow copy: the clone shares Emisor, Receptor, Conceptos, Impuestos, Complemento and
        ''' Addenda with the original, and it also copies the event's handler list, so handlers
        ''' attached to the original hear changes made on the clone.
        ''' </summary>
        Public Overridable Function Clone() As Comprobante
            Return DirectCast(Me.MemberwiseClone(), Comprobante)
        End Function

#End Region


    End Class


    ''' <summary>
    ''' Has no XmlRoot, so inside a Comprobante it is written as the Emisor element; serialized on
    ''' its own, its root element name comes from the serializer's defaults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteEmisor
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Both address fields are created empty on first read, like Comprobante's children.
        ''' </summary>
        Private domicilioFiscalField As t_UbicacionFiscal

        Private expedidoEnField As t_Ubicacion

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' No defaults are set, so rfc and nombre start Nothing and stay out of the XML until
        ''' assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property DomicilioFiscal() As t_UbicacionFiscal
            Get
                ' The empty address created here is written as an element on the next Serialize of
                ' this issuer or its Comprobante.
                If (Me.domicilioFiscalField Is Nothing) Then Me.domicilioFiscalField = New t_UbicacionFiscal
                Return Me.domicilioFiscalField
            End Get
            Set(ByVal value As t_UbicacionFiscal)
                ' Whether an equal address counts as a change depends on that type's Equals; with
                ' the field Nothing any assignment raises "DomicilioFiscal".
                If Me.domicilioFiscalField IsNot Nothing Then
                    If Not Me.domicilioFiscalField.Equals(value) Then
                        Me.domicilioFiscalField = value
                        OnPropertyChanged("DomicilioFiscal")
                    End If
                Else
                    Me.domicilioFiscalField = value
                    OnPropertyChanged("DomicilioFiscal")
                End If
            End Set
        End Property

        Public Property ExpedidoEn() As t_Ubicacion
            Get
                If (Me.expedidoEnField Is Nothing) Then Me.expedidoEnField = New t_Ubicacion
                Return Me.expedidoEnField
            End Get
            Set(ByVal value As t_Ubicacion)
                If Me.expedidoEnField IsNot Nothing Then
                    If Not Me.expedidoEnField.Equals(value) Then
                        Me.expedidoEnField = value
                        OnPropertyChanged("ExpedidoEn")
                    End If
                Else
                    Me.expedidoEnField = value
                    OnPropertyChanged("ExpedidoEn")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                ' Ordinal comparison: with rfc "ABC", assigning "abc" raises "rfc" and stores the
                ' new casing.
                If Me.rfcField IsNot Nothing Then
                    If Not Me.rfcField.Equals(value) Then
                        Me.rfcField = value
                        OnPropertyChanged("rfc")
                    End If
                Else
                    Me.rfcField = value
                    OnPropertyChanged("rfc")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                ' nombre follows the same rule; assigning Nothing over a value raises and removes
                ' the attribute from later output.
                If Me.nombreField IsNot Nothing Then
                    If Not Me.nombreField.Equals(value) Then
                        Me.nombreField = value
                        OnPropertyChanged("nombre")
                    End If
                Else
                    Me.nombreField = value
                    OnPropertyChanged("nombre")
                End If
            End Set
        End Property

#Region " Serialize/Deserialize "

        ''' <summary>
        ''' Separate from Comprobante's serializer; it is used only when an issuer is converted on
        ''' its own.
        ''' </summary>
        Private Shared sSerializer As Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisor))
                End If
                Return sSerializer
            End Get
        End Property

#End Region
#Region " INotifyPropertyChanged "

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised only by this issuer's setters; a Comprobante does not forward these events from
        ''' its Emisor.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

#End Region
#Region " Serialize/Deserialize "

        ''' <summary>
        ''' Produces XML for the issuer alone, and reading DomicilioFiscal and ExpedidoEn here
        ''' creates them if still Nothing.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ' Create a new memory stream object to contain the serialized object.
                ms = New MemoryStream()

                ' Serializes the object and inserts the result in the memory stream.
                Serializer.Serialize(ms, Me)

                ' Reset the stream to the beginning.
                ms.Seek(0, SeekOrigin.Begin)

                ' Create a stream reader to extract the serialized object.
                sr = New StreamReader(ms)

                ' Return the serialized object.
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same contract as Comprobante's: outputs cleared, then False and the exception on any
        ''' failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As ComprobanteEmisor, _
                                           ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing

            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Expects the issuer as the root element; text holding a whole Comprobante does not match
        ''' this serializer's root and fails.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
            Dim xs As Xml.XmlReader = Nothing
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                xs = System.Xml.XmlReader.Create(sr)
                Return CType(ComprobanteEmisor.Serializer.Deserialize(xs), ComprobanteEmisor)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                               ByRef exception As Exception) As Boolean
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
        ''' Serializes first, then overwrites fileName with the XML plus a line break.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim stm As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()

                Dim ArchivoXML As New FileInfo(fileName)

                stm = ArchivoXML.CreateText

                stm.WriteLine(xml)

                stm.Close()
            Finally
                If stm IsNot Nothing Then stm.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Returns False with obj Nothing when the file can't be opened, read or parsed.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                                            ByRef obj As ComprobanteEmisor, _
                                            ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, _
                                            ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing

            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' The file must exist; its full text is read before Deserialize runs.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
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

#End Region

#Region " Clone "

        ''' <summary>
        ''' Shallow copy: both objects share the same address objects and PropertyChanged handlers.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisor
            Return DirectCast(Me.MemberwiseClone(), ComprobanteEmisor)
        End Function

#End Region

    End Class
End Namespace
