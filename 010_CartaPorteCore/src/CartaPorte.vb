' Maps the CartaPorte 1.0 complement XML onto plain classes that XmlSerializer reads and writes.
' Each class stands for one anonymous element type in the CartaPorte namespace: each scalar
' property becomes an XML attribute, and each class-typed or array property becomes a child
' element. Data moves only through the serializer and through callers that set properties, and the
' classes hold no logic, validation or shared state. Optional value-type attributes are paired
' with a Boolean member named after them plus Specified, and the serializer checks that flag, so
' callers must set the flag along with the value. Child elements are written in the order their
' properties are declared, so that order is part of the output format.
Imports System.Xml
Imports System.Xml.Serialization
' The CP 1.0 schema classes; their own namespace keeps them from hiding CFDLib's CartaPorte20/30 classes that the converters import.
Namespace CartaPorte10

''' <summary>
''' Destination point of a route, carried only as attributes, so its element never has children.
''' AnonymousType makes the serializer match this type by structure rather than by a named schema
''' type. The element's name comes from the property that refers to this class, not from the class.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteUbicacionDestino
    Inherits Object


    ''' <summary>
    ''' Each backing field takes values with no checks. A null string here makes XmlSerializer leave
    ''' the attribute out entirely instead of writing an empty one.
    ''' </summary>
    Private iDDestinoField As String

    Private rFCDestinatarioField As String

    Private nombreDestinatarioField As String

    ''' <summary>
    ''' Kept as free text with no format check. Whatever the caller stores is written back as-is.
    ''' </summary>
    Private numRegIdTribField As String

    Private residenciaFiscalField As String

    ''' <summary>
    ''' Strings are carried verbatim. An empty string still produces an attribute with an empty
    ''' value, whereas null drops the attribute altogether.
    ''' </summary>
    Private numEstacionField As String

    Private nombreEstacionField As String

    ''' <summary>
    ''' When never assigned, this holds its type's default value. Because of that, the flag below,
    ''' not this value, decides whether the attribute appears.
    ''' </summary>
    Private navegacionTraficoField As CartaPorteUbicacionDestinoNavegacionTrafico

    ''' <summary>
    ''' Starts False, so assigning NavegacionTrafico alone writes nothing until this is also set
    ''' True. When reading, the serializer sets it True only if the attribute was present in the
    ''' XML.
    ''' </summary>
    Private navegacionTraficoFieldSpecified As Boolean

    ''' <summary>
    ''' Kept as String, so date-and-time text passes through unparsed and unformatted. Callers must
    ''' supply exactly the text the attribute should carry.
    ''' </summary>
    Private fechaHoraProgLlegadaField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property IDDestino() As String
        Get
            Return Me.iDDestinoField
        End Get
        Set
            ' The setter accepts any value, null included; range or format rules are not applied
            ' at this level.
            Me.iDDestinoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property RFCDestinatario() As String
        Get
            Return Me.rFCDestinatarioField
        End Get
        Set
            Me.rFCDestinatarioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreDestinatario() As String
        Get
            Return Me.nombreDestinatarioField
        End Get
        Set
            Me.nombreDestinatarioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumRegIdTrib() As String
        Get
            Return Me.numRegIdTribField
        End Get
        Set
            Me.numRegIdTribField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ResidenciaFiscal() As String
        Get
            Return Me.residenciaFiscalField
        End Get
        Set
            Me.residenciaFiscalField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumEstacion() As String
        Get
            Return Me.numEstacionField
        End Get
        Set
            Me.numEstacionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreEstacion() As String
        Get
            Return Me.nombreEstacionField
        End Get
        Set
            Me.nombreEstacionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NavegacionTrafico() As CartaPorteUbicacionDestinoNavegacionTrafico
        Get
            Return Me.navegacionTraficoField
        End Get
        Set
            ' Setting NavegacionTrafico does not touch NavegacionTraficoSpecified; the two are
            ' independent and both must be set to emit the value.
            Me.navegacionTraficoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property NavegacionTraficoSpecified() As Boolean
        Get
            ' XmlIgnore keeps the flag itself out of the XML. The serializer finds it by its name
            ' (member name plus Specified) and reads it to decide whether NavegacionTrafico is
            ' written.
            Return Me.navegacionTraficoFieldSpecified
        End Get
        Set
            Me.navegacionTraficoFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FechaHoraProgLlegada() As String
        Get
            Return Me.fechaHoraProgLlegadaField
        End Get
        Set
            Me.fechaHoraProgLlegadaField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteUbicacionDomicilio
    Inherits Object

    ''' <summary>
    ''' Postal address held as ten optional string attributes. With no value-type members there are
    ''' no Specified flags here, and each attribute's presence depends only on whether its field is
    ''' null.
    ''' </summary>
    Private calleField As String

    ''' <summary>
    ''' Kept as a string so mixed values such as a number with a letter suffix round-trip unchanged.
    ''' </summary>
    Private numeroExteriorField As String

    Private numeroInteriorField As String

    Private coloniaField As String

    ''' <summary>
    ''' Address parts are stored independently; nothing ties Localidad, Municipio, Estado and Pais
    ''' to one another or checks them against a catalogue.
    ''' </summary>
    Private localidadField As String

    Private referenciaField As String

    Private municipioField As String

    Private estadoField As String

    Private paisField As String

    ''' <summary>
    ''' A string keeps leading zeros. For example, "01000" reads and writes back as "01000", whereas
    ''' an Integer field would write "1000".
    ''' </summary>
    Private codigoPostalField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set
            ' Like the other setters, this stores the reference directly with no trimming or
            ' normalising.
            Me.calleField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumeroExterior() As String
        Get
            Return Me.numeroExteriorField
        End Get
        Set
            Me.numeroExteriorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumeroInterior() As String
        Get
            Return Me.numeroInteriorField
        End Get
        Set
            Me.numeroInteriorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set
            Me.coloniaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set
            Me.localidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set
            Me.referenciaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set
            Me.municipioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Estado() As String
        Get
            Return Me.estadoField
        End Get
        Set
            Me.estadoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set
            Me.paisField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property CodigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set
            Me.codigoPostalField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercancias
    Inherits Object

    ''' <summary>
    ''' Container for the goods lines and the transport-mode details. XmlElement("Mercancia") on
    ''' this array makes each entry a sibling Mercancia element directly under this element, with no
    ''' wrapper, so a three-entry array writes three Mercancia elements in array order.
    ''' </summary>
    Private mercanciaField() As CartaPorteMercanciasMercancia

    ''' <summary>
    ''' Each transport-mode child is written only when non-null, after all Mercancia elements and in
    ''' the order declared here. The class accepts any combination of modes; which modes may appear
    ''' together is left to callers.
    ''' </summary>
    Private autotransporteFederalField As CartaPorteMercanciasAutotransporteFederal

    Private transporteMaritimoField As CartaPorteMercanciasTransporteMaritimo

    Private transporteAereoField As CartaPorteMercanciasTransporteAereo

    Private transporteFerroviarioField As CartaPorteMercanciasTransporteFerroviario

    ''' <summary>
    ''' Decimal values are written through XmlConvert in the invariant culture, so 1250.5 becomes
    ''' "1250.5" on any machine locale. Decimal keeps its scale, so 1250.50 is written as "1250.50".
    ''' </summary>
    Private pesoBrutoTotalField As Decimal

    ''' <summary>
    ''' Paired with PesoBrutoTotal. A default of False means a new object omits the attribute even
    ''' when PesoBrutoTotal has been assigned, until this flag is set True.
    ''' </summary>
    Private pesoBrutoTotalFieldSpecified As Boolean

    ''' <summary>
    ''' Unit text for the total weights. It is stored separately from the numbers, so changing it
    ''' does not convert PesoBrutoTotal or PesoNetoTotal.
    ''' </summary>
    Private unidadPesoField As String

    Private pesoNetoTotalField As Decimal

    ''' <summary>
    ''' Same pattern as the gross-weight flag: PesoNetoTotal is written only while this is True.
    ''' </summary>
    Private pesoNetoTotalFieldSpecified As Boolean

    ''' <summary>
    ''' Has no Specified partner, so this Integer attribute is always written. An object where it
    ''' was never assigned writes NumTotalMercancias="0". Nothing keeps it in step with the length
    ''' of the Mercancia array, so callers must set both.
    ''' </summary>
    Private numTotalMercanciasField As Integer

    ''' <summary>
    ''' An amount kept as String, so it is written exactly as supplied, with no rounding or culture
    ''' formatting.
    ''' </summary>
    Private cargoPorTasacionField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Mercancia")>
    Public Property Mercancia() As CartaPorteMercanciasMercancia()
        Get
            ' Returns the stored array reference itself. Changing an element through it changes
            ' this object's contents, and a null array simply produces no Mercancia elements.
            Return Me.mercanciaField
        End Get
        Set
            ' Replacing the array swaps the reference only; the previous array is not copied or
            ' merged.
            Me.mercanciaField = value
        End Set
    End Property

    '''<remarks/>
    Public Property AutotransporteFederal() As CartaPorteMercanciasAutotransporteFederal
        Get
            ' A null value here means no AutotransporteFederal element is written. A non-null one
            ' writes that element even if all its own members are empty.
            Return Me.autotransporteFederalField
        End Get
        Set
            Me.autotransporteFederalField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TransporteMaritimo() As CartaPorteMercanciasTransporteMaritimo
        Get
            Return Me.transporteMaritimoField
        End Get
        Set
            Me.transporteMaritimoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TransporteAereo() As CartaPorteMercanciasTransporteAereo
        Get
            Return Me.transporteAereoField
        End Get
        Set
            Me.transporteAereoField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TransporteFerroviario() As CartaPorteMercanciasTransporteFerroviario
        Get
            Return Me.transporteFerroviarioField
        End Get
        Set
            Me.transporteFerroviarioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoBrutoTotal() As Decimal
        Get
            Return Me.pesoBrutoTotalField
        End Get
        Set
            Me.pesoBrutoTotalField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property PesoBrutoTotalSpecified() As Boolean
        Get
            ' Read by XmlSerializer during writing. On reading, it is True only when
            ' PesoBrutoTotal came from the XML, which lets callers tell a real zero apart from an
            ' absent value.
            Return Me.pesoBrutoTotalFieldSpecified
        End Get
        Set
            Me.pesoBrutoTotalFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UnidadPeso() As String
        Get
            Return Me.unidadPesoField
        End Get
        Set
            Me.unidadPesoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoNetoTotal() As Decimal
        Get
            Return Me.pesoNetoTotalField
        End Get
        Set
            Me.pesoNetoTotalField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property PesoNetoTotalSpecified() As Boolean
        Get
            Return Me.pesoNetoTotalFieldSpecified
        End Get
        Set
            Me.pesoNetoTotalFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumTotalMercancias() As Integer
        Get
            ' Returns whatever was last stored or read, 0 when the attribute was missing from the
            ' input.
            Return Me.numTotalMercanciasField
        End Get
        Set
            Me.numTotalMercanciasField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property CargoPorTasacion() As String
        Get
            Return Me.cargoPorTasacionField
        End Get
        Set
            Me.cargoPorTasacionField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasMercancia
    Inherits Object

    ''' <summary>
    ''' One goods line. Each CantidadTransporta entry becomes a repeated sibling child element,
    ''' written before DetalleMercancia because elements follow property declaration order. All
    ''' other members are attributes.
    ''' </summary>
    Private cantidadTransportaField() As CartaPorteMercanciasMercanciaCantidadTransporta

    ''' <summary>
    ''' Single optional child element; it is omitted when null.
    ''' </summary>
    Private detalleMercanciaField As CartaPorteMercanciasMercanciaDetalleMercancia

    ''' <summary>
    ''' Code text stored verbatim; no catalogue lookup happens here.
    ''' </summary>
    Private bienesTranspField As String

    Private claveSTCCField As String

    Private descripcionField As String

    ''' <summary>
    ''' Optional quantity, and Decimal keeps the scale it was given: 2.500 is written as "2.500".
    ''' </summary>
    Private cantidadField As Decimal

    ''' <summary>
    ''' Must be True for Cantidad to be written. After reading, False means the source had no
    ''' Cantidad attribute, and Cantidad then reads 0.
    ''' </summary>
    Private cantidadFieldSpecified As Boolean

    Private claveUnidadField As String

    Private unidadField As String

    Private dimensionesField As String

    ''' <summary>
    ''' Optional attribute whose emission is controlled by the flag below. When unassigned, it holds
    ''' its type's default.
    ''' </summary>
    Private materialPeligrosoField As CartaPorteMercanciasMercanciaMaterialPeligroso

    ''' <summary>
    ''' False by default, so MaterialPeligroso is written only after the caller sets this True.
    ''' CveMaterialPeligroso and Embalaje are separate strings and are written whenever they are
    ''' non-null, whatever this flag says.
    ''' </summary>
    Private materialPeligrosoFieldSpecified As Boolean

    Private cveMaterialPeligrosoField As String

    Private embalajeField As String

    Private descripEmbalajeField As String

    ''' <summary>
    ''' Has no Specified flag, so it is always written even when zero: a Mercancia built without
    ''' setting it serializes PesoEnKg="0".
    ''' </summary>
    Private pesoEnKgField As Decimal

    ''' <summary>
    ''' String rather than Decimal, so the monetary text is emitted exactly as given, with no
    ''' rounding or culture formatting. Pairing it with Moneda is left to callers.
    ''' </summary>
    Private valorMercanciaField As String

    Private monedaField As String

    Private fraccionArancelariaField As String

    ''' <summary>
    ''' Identifier kept as plain text, with no GUID parsing or format check.
    ''' </summary>
    Private uUIDComercioExtField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("CantidadTransporta")>
    Public Property CantidadTransporta() As CartaPorteMercanciasMercanciaCantidadTransporta()
        Get
            ' Returns the live array; entries are written in array order.
            Return Me.cantidadTransportaField
        End Get
        Set
            Me.cantidadTransportaField = value
        End Set
    End Property

    '''<remarks/>
    Public Property DetalleMercancia() As CartaPorteMercanciasMercanciaDetalleMercancia
        Get
            Return Me.detalleMercanciaField
        End Get
        Set
            Me.detalleMercanciaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BienesTransp() As String
        Get
            Return Me.bienesTranspField
        End Get
        Set
            Me.bienesTranspField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ClaveSTCC() As String
        Get
            Return Me.claveSTCCField
        End Get
        Set
            Me.claveSTCCField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Descripcion() As String
        Get
            Return Me.descripcionField
        End Get
        Set
            Me.descripcionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Cantidad() As Decimal
        Get
            ' Returns 0 when Cantidad was never set or was absent on read; CantidadSpecified tells
            ' those cases apart from a real zero.
            Return Me.cantidadField
        End Get
        Set
            Me.cantidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property CantidadSpecified() As Boolean
        Get
            Return Me.cantidadFieldSpecified
        End Get
        Set
            Me.cantidadFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ClaveUnidad() As String
        Get
            Return Me.claveUnidadField
        End Get
        Set
            Me.claveUnidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Unidad() As String
        Get
            Return Me.unidadField
        End Get
        Set
            Me.unidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Dimensiones() As String
        Get
            Return Me.dimensionesField
        End Get
        Set
            Me.dimensionesField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MaterialPeligroso() As CartaPorteMercanciasMercanciaMaterialPeligroso
        Get
            Return Me.materialPeligrosoField
        End Get
        Set
            Me.materialPeligrosoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property MaterialPeligrosoSpecified() As Boolean
        Get
            Return Me.materialPeligrosoFieldSpecified
        End Get
        Set
            Me.materialPeligrosoFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property CveMaterialPeligroso() As String
        Get
            Return Me.cveMaterialPeligrosoField
        End Get
        Set
            Me.cveMaterialPeligrosoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Embalaje() As String
        Get
            Return Me.embalajeField
        End Get
        Set
            Me.embalajeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property DescripEmbalaje() As String
        Get
            Return Me.descripEmbalajeField
        End Get
        Set
            Me.descripEmbalajeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoEnKg() As Decimal
        Get
            ' Always yields a value; there is no way to represent "not given" for this attribute.
            Return Me.pesoEnKgField
        End Get
        Set
            Me.pesoEnKgField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ValorMercancia() As String
        Get
            Return Me.valorMercanciaField
        End Get
        Set
            Me.valorMercanciaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Moneda() As String
        Get
            Return Me.monedaField
        End Get
        Set
            Me.monedaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FraccionArancelaria() As String
        Get
            Return Me.fraccionArancelariaField
        End Get
        Set
            Me.fraccionArancelariaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UUIDComercioExt() As String
        Get
            Return Me.uUIDComercioExtField
        End Get
        Set
            Me.uUIDComercioExtField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasMercanciaCantidadTransporta
    Inherits Object

    ''' <summary>
    ''' Assigns a quantity of a goods line to an origin and destination ID. All four members are
    ''' attributes. Cantidad has no Specified flag, so it is always written and reads 0 when absent.
    ''' </summary>
    Private cantidadField As Decimal

    ''' <summary>
    ''' Plain strings; the class does not check that IDOrigen or IDDestino match any location's ID,
    ''' such as CartaPorteUbicacionDestino.IDDestino.
    ''' </summary>
    Private iDOrigenField As String

    Private iDDestinoField As String

    ''' <summary>
    ''' Transport-key text kept as one string, stored and written verbatim.
    ''' </summary>
    Private cvesTransporteField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Cantidad() As Decimal
        Get
            Return Me.cantidadField
        End Get
        Set
            Me.cantidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property IDOrigen() As String
        Get
            Return Me.iDOrigenField
        End Get
        Set
            Me.iDOrigenField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property IDDestino() As String
        Get
            Return Me.iDDestinoField
        End Get
        Set
            Me.iDDestinoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property CvesTransporte() As String
        Get
            Return Me.cvesTransporteField
        End Get
        Set
            Me.cvesTransporteField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasMercanciaDetalleMercancia
    Inherits Object

    ''' <summary>
    ''' Weight breakdown for a goods line. The unit is text kept apart from the numbers, and no
    ''' conversion is done.
    ''' </summary>
    Private unidadPesoField As String

    ''' <summary>
    ''' PesoBruto, PesoNeto and PesoTara have no Specified flags, so all three are always written.
    ''' Nothing checks their consistency: gross 100, net 80 and tare 15 are stored and written
    ''' exactly as given.
    ''' </summary>
    Private pesoBrutoField As Decimal

    Private pesoNetoField As Decimal

    Private pesoTaraField As Decimal

    ''' <summary>
    ''' The only optional member of this class: NumPiezas appears only while NumPiezasSpecified is
    ''' True.
    ''' </summary>
    Private numPiezasField As Integer

    ''' <summary>
    ''' Default False, so NumPiezas = 12 alone writes nothing; set this True as well to emit
    ''' NumPiezas="12".
    ''' </summary>
    Private numPiezasFieldSpecified As Boolean

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UnidadPeso() As String
        Get
            Return Me.unidadPesoField
        End Get
        Set
            Me.unidadPesoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoBruto() As Decimal
        Get
            Return Me.pesoBrutoField
        End Get
        Set
            Me.pesoBrutoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoNeto() As Decimal
        Get
            Return Me.pesoNetoField
        End Get
        Set
            Me.pesoNetoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PesoTara() As Decimal
        Get
            Return Me.pesoTaraField
        End Get
        Set
            Me.pesoTaraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPiezas() As Integer
        Get
            Return Me.numPiezasField
        End Get
        Set
            Me.numPiezasField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property NumPiezasSpecified() As Boolean
        Get
            Return Me.numPiezasFieldSpecified
        End Get
        Set
            Me.numPiezasFieldSpecified = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasAutotransporteFederal
    Inherits Object

    ''' <summary>
    ''' Road-transport details. IdentificacionVehicular is a single child element, Remolques a
    ''' wrapped list, and the permit and insurance values are attributes.
    ''' </summary>
    Private identificacionVehicularField As CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular

    ''' <summary>
    ''' XmlArrayItem places the entries inside a Remolques wrapper element, one Remolque child per
    ''' entry. That gives a two-level structure, unlike the flat repeated Mercancia elements.
    ''' IsNullable:=False makes the serializer skip null entries instead of writing them as nil
    ''' elements.
    ''' </summary>
    Private remolquesField() As CartaPorteMercanciasAutotransporteFederalRemolque

    ''' <summary>
    ''' Permit and insurance values are strings stored verbatim. Each is written only when non-null.
    ''' </summary>
    Private permSCTField As String

    Private numPermisoSCTField As String

    Private nombreAsegField As String

    Private numPolizaSeguroField As String

    '''<remarks/>
    Public Property IdentificacionVehicular() As CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
        Get
            Return Me.identificacionVehicularField
        End Get
        Set
            Me.identificacionVehicularField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Remolque", IsNullable:=False)>
    Public Property Remolques() As CartaPorteMercanciasAutotransporteFederalRemolque()
        Get
            ' A null array writes no Remolques wrapper at all, while an empty array may still
            ' produce an empty wrapper element.
            Return Me.remolquesField
        End Get
        Set
            Me.remolquesField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PermSCT() As String
        Get
            Return Me.permSCTField
        End Get
        Set
            Me.permSCTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPermisoSCT() As String
        Get
            Return Me.numPermisoSCTField
        End Get
        Set
            Me.numPermisoSCTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreAseg() As String
        Get
            Return Me.nombreAsegField
        End Get
        Set
            Me.nombreAsegField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPolizaSeguro() As String
        Get
            Return Me.numPolizaSeguroField
        End Get
        Set
            Me.numPolizaSeguroField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular
    Inherits Object

    ''' <summary>
    ''' Vehicle identification held as three attributes, with the configuration and plate kept as
    ''' text.
    ''' </summary>
    Private configVehicularField As String

    Private placaVMField As String

    ''' <summary>
    ''' Integer with no Specified flag, so it is always written: an unset model year appears as
    ''' AnioModeloVM="0". Nothing checks its range.
    ''' </summary>
    Private anioModeloVMField As Integer

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ConfigVehicular() As String
        Get
            Return Me.configVehicularField
        End Get
        Set
            Me.configVehicularField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PlacaVM() As String
        Get
            Return Me.placaVMField
        End Get
        Set
            Me.placaVMField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AnioModeloVM() As Integer
        Get
            ' Returns 0 when the attribute was missing from the XML that was read.
            Return Me.anioModeloVMField
        End Get
        Set
            Me.anioModeloVMField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasAutotransporteFederalRemolque
    Inherits Object

    ''' <summary>
    ''' One trailer entry with two string attributes, each omitted when null. Instances live only
    ''' inside the Remolques wrapper of AutotransporteFederal.
    ''' </summary>
    Private subTipoRemField As String

    Private placaField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SubTipoRem() As String
        Get
            Return Me.subTipoRemField
        End Get
        Set
            Me.subTipoRemField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Placa() As String
        Get
            Return Me.placaField
        End Get
        Set
            Me.placaField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteMaritimo
    Inherits Object

    ''' <summary>
    ''' Maritime transport details. The Contenedor array is the only child-element member; every
    ''' other member is an attribute. Containers are written as repeated Contenedor siblings with no
    ''' wrapper, in array order.
    ''' </summary>
    Private contenedorField() As CartaPorteMercanciasTransporteMaritimoContenedor

    ''' <summary>
    ''' Permit and insurance strings repeat the road-transport set but are separate fields; values
    ''' are not shared between transport modes.
    ''' </summary>
    Private permSCTField As String

    Private numPermisoSCTField As String

    Private nombreAsegField As String

    Private numPolizaSeguroField As String

    ''' <summary>
    ''' Vessel description strings are all optional, written only when non-null and stored verbatim.
    ''' </summary>
    Private tipoEmbarcacionField As String

    Private matriculaField As String

    Private numeroOMIField As String

    ''' <summary>
    ''' Optional year, written only while the flag below is True; it holds 0 until assigned.
    ''' </summary>
    Private anioEmbarcacionField As Integer

    ''' <summary>
    ''' False by default. On reading, it becomes True only when AnioEmbarcacion was present.
    ''' </summary>
    Private anioEmbarcacionFieldSpecified As Boolean

    Private nombreEmbarcField As String

    Private nacionalidadEmbarcField As String

    ''' <summary>
    ''' Has no Specified flag, so it is always written, as "0" when never set.
    ''' </summary>
    Private unidadesDeArqBrutoField As Decimal

    Private tipoCargaField As String

    Private numCertITCField As String

    ''' <summary>
    ''' Eslora, Manga and Calado are each paired with their own flag. Setting Eslora to 120.5
    ''' without EsloraSpecified = True writes no Eslora attribute.
    ''' </summary>
    Private esloraField As Decimal

    ''' <summary>
    ''' The flags are independent: marking only Eslora as specified writes Eslora but leaves Manga
    ''' and Calado out, whatever values they hold.
    ''' </summary>
    Private esloraFieldSpecified As Boolean

    Private mangaField As Decimal

    Private mangaFieldSpecified As Boolean

    Private caladoField As Decimal

    Private caladoFieldSpecified As Boolean

    ''' <summary>
    ''' Shipping-line, agent, voyage and document numbers are free text, kept verbatim.
    ''' </summary>
    Private lineaNavieraField As String

    Private nombreAgenteNavieroField As String

    Private numAutorizacionNavieroField As String

    Private numViajeField As String

    Private numConocEmbarcField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Contenedor")>
    Public Property Contenedor() As CartaPorteMercanciasTransporteMaritimoContenedor()
        Get
            ' Returns the live array, and null means no Contenedor elements are written.
            Return Me.contenedorField
        End Get
        Set
            Me.contenedorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property PermSCT() As String
        Get
            Return Me.permSCTField
        End Get
        Set
            Me.permSCTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPermisoSCT() As String
        Get
            Return Me.numPermisoSCTField
        End Get
        Set
            Me.numPermisoSCTField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreAseg() As String
        Get
            Return Me.nombreAsegField
        End Get
        Set
            Me.nombreAsegField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPolizaSeguro() As String
        Get
            Return Me.numPolizaSeguroField
        End Get
        Set
            Me.numPolizaSeguroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TipoEmbarcacion() As String
        Get
            Return Me.tipoEmbarcacionField
        End Get
        Set
            Me.tipoEmbarcacionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Matricula() As String
        Get
            Return Me.matriculaField
        End Get
        Set
            Me.matriculaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumeroOMI() As String
        Get
            Return Me.numeroOMIField
        End Get
        Set
            Me.numeroOMIField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AnioEmbarcacion() As Integer
        Get
            Return Me.anioEmbarcacionField
        End Get
        Set
            Me.anioEmbarcacionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property AnioEmbarcacionSpecified() As Boolean
        Get
            Return Me.anioEmbarcacionFieldSpecified
        End Get
        Set
            ' Setting this True while AnioEmbarcacion is still 0 writes AnioEmbarcacion="0".
            Me.anioEmbarcacionFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreEmbarc() As String
        Get
            Return Me.nombreEmbarcField
        End Get
        Set
            Me.nombreEmbarcField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NacionalidadEmbarc() As String
        Get
            Return Me.nacionalidadEmbarcField
        End Get
        Set
            Me.nacionalidadEmbarcField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UnidadesDeArqBruto() As Decimal
        Get
            Return Me.unidadesDeArqBrutoField
        End Get
        Set
            Me.unidadesDeArqBrutoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TipoCarga() As String
        Get
            Return Me.tipoCargaField
        End Get
        Set
            Me.tipoCargaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumCertITC() As String
        Get
            Return Me.numCertITCField
        End Get
        Set
            Me.numCertITCField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Eslora() As Decimal
        Get
            Return Me.esloraField
        End Get
        Set
            Me.esloraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property EsloraSpecified() As Boolean
        Get
            ' Set by the serializer when reading, so after deserialization it reports whether
            ' Eslora came from the source rather than defaulting to 0.
            Return Me.esloraFieldSpecified
        End Get
        Set
            Me.esloraFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Manga() As Decimal
        Get
            Return Me.mangaField
        End Get
        Set
            Me.mangaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property MangaSpecified() As Boolean
        Get
            Return Me.mangaFieldSpecified
        End Get
        Set
            Me.mangaFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Calado() As Decimal
        Get
            Return Me.caladoField
        End Get
        Set
            Me.caladoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property CaladoSpecified() As Boolean
        Get
            ' Same role for Calado. Leaving it False keeps Calado out of the output even when the
            ' value is nonzero.
            Return Me.caladoFieldSpecified
        End Get
        Set
            Me.caladoFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property LineaNaviera() As String
        Get
            Return Me.lineaNavieraField
        End Get
        Set
            Me.lineaNavieraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NombreAgenteNaviero() As String
        Get
            Return Me.nombreAgenteNavieroField
        End Get
        Set
            Me.nombreAgenteNavieroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumAutorizacionNaviero() As String
        Get
            Return Me.numAutorizacionNavieroField
        End Get
        Set
            Me.numAutorizacionNavieroField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumViaje() As String
        Get
            Return Me.numViajeField
        End Get
        Set
            Me.numViajeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumConocEmbarc() As String
        Get
            Return Me.numConocEmbarcField
        End Get
        Set
            Me.numConocEmbarcField = value
        End Set
    End Property

End Class

'''<remarks/>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteMaritimoContenedor
    Inherits Object

    ''' <summary>
    ''' One container of a maritime shipment, with three string attributes that are each omitted
    ''' when null and have no value-type flags.
    ''' </summary>
    Private matriculaContenedorField As String

    Private tipoContenedorField As String

    Private numPrecintoField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MatriculaContenedor() As String
        Get
            Return Me.matriculaContenedorField
        End Get
        Set
            ' Stores the text unchanged; no format check is applied to container identifiers.
            Me.matriculaContenedorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TipoContenedor() As String
        Get
            Return Me.tipoContenedorField
        End Get
        Set
            Me.tipoContenedorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property NumPrecinto() As String
        Get
            Return Me.numPrecintoField
        End Get
        Set
            ' Stored as given. When null, no NumPrecinto attribute is written for this container.
            Me.numPrecintoField = value
        End Set
    End Property

End Class
End Namespace
