' Holds the classes that XmlSerializer reads and writes for two parts of an EDICartaPorte30
' document: one merchandise entry of a route, and one route leg with the vehicle units used on it.
' Each class only keeps values in private fields behind plain get/set properties, with no
' validation, defaulting or cross-field logic, so every rule on the data has to be applied by the
' schema or by calling code. Data nests downward: a merchandise entry holds location entries,
' which hold series or lot entries, and a leg holds vehicle units, which hold road, maritime and
' insurance sections. Optional value-type attributes use the serializer's XSpecified convention,
' so a caller must set the matching Specified flag or the value is left out of the written XML.
Option Strict On
Option Explicit On
Option Infer Off
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization


Namespace EDICartaPorte30
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaMercancia

    ''' <summary>
    ''' One merchandise entry of a route. AnonymousType:=True keeps the class name out of the XML,
    ''' so the element name comes from whichever property holds an instance. Every member except
    ''' MercanciaUbicacion is written as an XML attribute. This field backs the repeated
    ''' MercanciaUbicacion child elements; a null array and an empty array both produce no child
    ''' elements on write.
    ''' </summary>
    Private mercanciaUbicacionField() As EDICartaPorteRutaMercanciaMercanciaUbicacion

    ''' <summary>
    ''' The four reference codes are plain strings with no length or format check here. A null
    ''' string makes the serializer leave that attribute out, while an empty string is still written
    ''' as an attribute with no text.
    ''' </summary>
    Private codigoEANField As String

    Private codigoDUNField As String

    Private codigoProveedorField As String

    Private codigoClienteField As String

    ''' <summary>
    ''' Free-text unit for the three dimension values below. Nothing in code ties it to them, so
    ''' setting a dimension does not require or change the unit, and the unit can be written with no
    ''' dimensions at all.
    ''' </summary>
    Private unidadDimensionField As String

    ''' <summary>
    ''' Width, paired with the flag on the next field. Decimal cannot be Nothing, so the flag alone
    ''' records whether the attribute exists. Example: width 12.5 with the flag False writes no
    ''' DimensionAncho attribute; with the flag True it writes DimensionAncho="12.5", formatted
    ''' culture-invariantly.
    ''' </summary>
    Private dimensionAnchoField As Decimal

    ''' <summary>
    ''' Starts False, so a new instance writes none of its optional numeric attributes until a
    ''' caller flags them. On read, the serializer sets it True only when the attribute was present,
    ''' which is how an explicit "0" is told apart from an absent value.
    ''' </summary>
    Private dimensionAnchoFieldSpecified As Boolean

    ''' <summary>
    ''' Length, following the same value-plus-flag pairing as the width.
    ''' </summary>
    Private dimensionLargoField As Decimal

    Private dimensionLargoFieldSpecified As Boolean

    ''' <summary>
    ''' Height, with the same pairing; the three dimension flags are independent, so any subset of
    ''' width, length and height can be written.
    ''' </summary>
    Private dimensionAlturaField As Decimal

    Private dimensionAlturaFieldSpecified As Boolean

    ''' <summary>
    ''' The S_ prefixed members carry the goods description. Each string is written only when it is
    ''' not Nothing, and none is checked against a catalogue or for length here.
    ''' </summary>
    Private s_BienesTranspField As String

    Private s_ClaveSTCCField As String

    Private s_DescripcionField As String

    Private s_ClaveUnidadField As String

    Private s_UnidadField As String

    ''' <summary>
    ''' Enum value written through the names the enum type defines for XML. An enum always holds
    ''' some value, so without the flag on the next field its default member would be written on
    ''' every instance.
    ''' </summary>
    Private s_MaterialPeligrosoField As EDICartaPorteRutaMercanciaS_MaterialPeligroso

    Private s_MaterialPeligrosoFieldSpecified As Boolean

    ''' <summary>
    ''' Kept independently of S_MaterialPeligroso: nothing here requires this key when that flag and
    ''' value are set, or clears it when they are not, so keeping the two consistent is left to the
    ''' caller or the schema.
    ''' </summary>
    Private s_CveMaterialPeligrosoField As String

    Private s_EmbalajeField As String

    Private s_DescripEmbalajeField As String

    ''' <summary>
    ''' Has no Specified partner, so it is always written, as "0" on an instance where it was never
    ''' set. Reading XML that lacks the attribute also leaves 0, which cannot be told apart from an
    ''' explicit zero.
    ''' </summary>
    Private s_PesoEnKgField As Decimal

    ''' <summary>
    ''' Merchandise value with its own flag; the value and the currency below are flagged
    ''' separately, so either can be written without the other.
    ''' </summary>
    Private s_ValorMercanciaField As Decimal

    Private s_ValorMercanciaFieldSpecified As Boolean

    ''' <summary>
    ''' Currency enum, written under its XML names only when S_MonedaSpecified is True. Nothing here
    ''' links it to S_ValorMercancia being present.
    ''' </summary>
    Private s_MonedaField As Cat_Moneda

    Private s_MonedaFieldSpecified As Boolean

    Private s_FraccionArancelariaField As String

    Private s_UUIDComercioExtField As String

    ''' <summary>
    ''' Piece count as Integer with its own flag. No range check exists, so a negative count set by
    ''' a caller is written as given.
    ''' </summary>
    Private s_NumPiezasField As Integer

    Private s_NumPiezasFieldSpecified As Boolean

    ''' <summary>
    ''' Free-text unit for the three weights that follow. No conversion happens between these
    ''' weights and S_PesoEnKg; each is stored exactly as assigned.
    ''' </summary>
    Private s_UnidadPesoField As String

    ''' <summary>
    ''' Tare, net and gross weights each have their own flag. None is derived from the others: with
    ''' gross 120 and tare 20 set, net stays 0 and unflagged unless a caller assigns 100 and sets
    ''' S_PesoNetoSpecified.
    ''' </summary>
    Private s_PesoTaraField As Decimal

    Private s_PesoTaraFieldSpecified As Boolean

    Private s_PesoNetoField As Decimal

    Private s_PesoNetoFieldSpecified As Boolean

    Private s_PesoBrutoField As Decimal

    Private s_PesoBrutoFieldSpecified As Boolean

    ''' <summary>
    ''' XmlElement on an array writes each item as a sibling MercanciaUbicacion element directly
    ''' inside this element, with no wrapper element, in array order. On read, repeated elements are
    ''' collected back into the array in document order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("MercanciaUbicacion")> _
    Public Property MercanciaUbicacion() As EDICartaPorteRutaMercanciaMercanciaUbicacion()
        Get
            ' Returns the stored array reference itself, so changes a caller makes to its elements
            ' are changes to this object.
            Return Me.mercanciaUbicacionField
        End Get
        Set
            ' Keeps the caller's array reference as given, since arrays are reference types; the
            ' same array shared by two entries is written under both.
            Me.mercanciaUbicacionField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAttribute with no name uses the property name, so the attribute is spelled CodigoEAN in
    ''' the XML. Renaming any such property changes what is read and written.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CodigoEAN() As String
        Get
            Return Me.codigoEANField
        End Get
        Set
            Me.codigoEANField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CodigoDUN() As String
        Get
            Return Me.codigoDUNField
        End Get
        Set
            Me.codigoDUNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CodigoProveedor() As String
        Get
            Return Me.codigoProveedorField
        End Get
        Set
            Me.codigoProveedorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CodigoCliente() As String
        Get
            Return Me.codigoClienteField
        End Get
        Set
            Me.codigoClienteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property UnidadDimension() As String
        Get
            Return Me.unidadDimensionField
        End Get
        Set
            Me.unidadDimensionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property DimensionAncho() As Decimal
        Get
            Return Me.dimensionAnchoField
        End Get
        Set
            ' Storing a width does not touch DimensionAnchoSpecified; a caller must also set that
            ' flag or the new width is silently dropped when the object is written.
            Me.dimensionAnchoField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML itself. The serializer still pairs it with
    ''' DimensionAncho by the name DimensionAncho plus Specified, so both names must change together
    ''' or the pairing is lost.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DimensionAnchoSpecified() As Boolean
        Get
            Return Me.dimensionAnchoFieldSpecified
        End Get
        Set
            Me.dimensionAnchoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property DimensionLargo() As Decimal
        Get
            Return Me.dimensionLargoField
        End Get
        Set
            Me.dimensionLargoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DimensionLargoSpecified() As Boolean
        Get
            Return Me.dimensionLargoFieldSpecified
        End Get
        Set
            Me.dimensionLargoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property DimensionAltura() As Decimal
        Get
            Return Me.dimensionAlturaField
        End Get
        Set
            Me.dimensionAlturaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DimensionAlturaSpecified() As Boolean
        Get
            Return Me.dimensionAlturaFieldSpecified
        End Get
        Set
            Me.dimensionAlturaFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_BienesTransp() As String
        Get
            Return Me.s_BienesTranspField
        End Get
        Set
            Me.s_BienesTranspField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ClaveSTCC() As String
        Get
            Return Me.s_ClaveSTCCField
        End Get
        Set
            Me.s_ClaveSTCCField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Descripcion() As String
        Get
            Return Me.s_DescripcionField
        End Get
        Set
            Me.s_DescripcionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ClaveUnidad() As String
        Get
            Return Me.s_ClaveUnidadField
        End Get
        Set
            Me.s_ClaveUnidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Unidad() As String
        Get
            Return Me.s_UnidadField
        End Get
        Set
            Me.s_UnidadField = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute name comes from the property name as spelled here, while the value text comes
    ''' from the enum type's defined XML names.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_MaterialPeligroso() As EDICartaPorteRutaMercanciaS_MaterialPeligroso
        Get
            Return Me.s_MaterialPeligrosoField
        End Get
        Set
            Me.s_MaterialPeligrosoField = value
        End Set
    End Property

    ''' <summary>
    ''' Must be True for S_MaterialPeligroso to appear; a fresh instance has it False, so the enum's
    ''' default member is not written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_MaterialPeligrosoSpecified() As Boolean
        Get
            Return Me.s_MaterialPeligrosoFieldSpecified
        End Get
        Set
            Me.s_MaterialPeligrosoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_CveMaterialPeligroso() As String
        Get
            Return Me.s_CveMaterialPeligrosoField
        End Get
        Set
            Me.s_CveMaterialPeligrosoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Embalaje() As String
        Get
            Return Me.s_EmbalajeField
        End Get
        Set
            Me.s_EmbalajeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_DescripEmbalaje() As String
        Get
            Return Me.s_DescripEmbalajeField
        End Get
        Set
            Me.s_DescripEmbalajeField = value
        End Set
    End Property

    ''' <summary>
    ''' Always emitted because no S_PesoEnKgSpecified member exists, unlike the three other weights
    ''' further down.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PesoEnKg() As Decimal
        Get
            Return Me.s_PesoEnKgField
        End Get
        Set
            Me.s_PesoEnKgField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ValorMercancia() As Decimal
        Get
            Return Me.s_ValorMercanciaField
        End Get
        Set
            Me.s_ValorMercanciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_ValorMercanciaSpecified() As Boolean
        Get
            Return Me.s_ValorMercanciaFieldSpecified
        End Get
        Set
            Me.s_ValorMercanciaFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when S_MonedaSpecified is True; otherwise the stored enum value is kept in
    ''' memory but not written.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Moneda() As Cat_Moneda
        Get
            Return Me.s_MonedaField
        End Get
        Set
            Me.s_MonedaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_MonedaSpecified() As Boolean
        Get
            Return Me.s_MonedaFieldSpecified
        End Get
        Set
            Me.s_MonedaFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_FraccionArancelaria() As String
        Get
            Return Me.s_FraccionArancelariaField
        End Get
        Set
            Me.s_FraccionArancelariaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_UUIDComercioExt() As String
        Get
            Return Me.s_UUIDComercioExtField
        End Get
        Set
            Me.s_UUIDComercioExtField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when S_NumPiezasSpecified is True, so a count of 0 needs the flag set to appear
    ''' in the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumPiezas() As Integer
        Get
            Return Me.s_NumPiezasField
        End Get
        Set
            Me.s_NumPiezasField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_NumPiezasSpecified() As Boolean
        Get
            Return Me.s_NumPiezasFieldSpecified
        End Get
        Set
            Me.s_NumPiezasFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_UnidadPeso() As String
        Get
            Return Me.s_UnidadPesoField
        End Get
        Set
            Me.s_UnidadPesoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PesoTara() As Decimal
        Get
            Return Me.s_PesoTaraField
        End Get
        Set
            Me.s_PesoTaraField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_PesoTaraSpecified() As Boolean
        Get
            Return Me.s_PesoTaraFieldSpecified
        End Get
        Set
            Me.s_PesoTaraFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PesoNeto() As Decimal
        Get
            Return Me.s_PesoNetoField
        End Get
        Set
            Me.s_PesoNetoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_PesoNetoSpecified() As Boolean
        Get
            Return Me.s_PesoNetoFieldSpecified
        End Get
        Set
            Me.s_PesoNetoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PesoBruto() As Decimal
        Get
            Return Me.s_PesoBrutoField
        End Get
        Set
            Me.s_PesoBrutoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_PesoBrutoSpecified() As Boolean
        Get
            Return Me.s_PesoBrutoFieldSpecified
        End Get
        Set
            Me.s_PesoBrutoFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaMercanciaMercanciaUbicacion

    ''' <summary>
    ''' Quantities of one merchandise entry at one location of the route, keyed by Secuencia, with
    ''' an optional breakdown into series or lots. This field backs the repeated SeriesLotes child
    ''' elements, written without a wrapper.
    ''' </summary>
    Private seriesLotesField() As EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes

    ''' <summary>
    ''' Plain Integer with no flag, so it is always written, as "0" on a fresh instance. Nothing
    ''' here checks that it is unique among the entry's locations.
    ''' </summary>
    Private secuenciaField As Integer

    ''' <summary>
    ''' Pick-up and delivery quantities are flagged separately, so a location can carry only a
    ''' pick-up quantity, only a delivery quantity, both, or neither.
    ''' </summary>
    Private cantidadARecogerField As Decimal

    Private cantidadARecogerFieldSpecified As Boolean

    ''' <summary>
    ''' Backs CantiadAEntregar; the XML attribute takes exactly that spelling, which differs from
    ''' CantidadAEntregar in the series-or-lot class, so each document must use the spelling that
    ''' belongs to its element.
    ''' </summary>
    Private cantiadAEntregarField As Decimal

    Private cantiadAEntregarFieldSpecified As Boolean

    ''' <summary>
    ''' Each item becomes a SeriesLotes element inside this location's element, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("SeriesLotes")> _
    Public Property SeriesLotes() As EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes()
        Get
            Return Me.seriesLotesField
        End Get
        Set
            Me.seriesLotesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Secuencia() As Integer
        Get
            Return Me.secuenciaField
        End Get
        Set
            Me.secuenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CantidadARecoger() As Decimal
        Get
            Return Me.cantidadARecogerField
        End Get
        Set
            Me.cantidadARecogerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CantidadARecogerSpecified() As Boolean
        Get
            Return Me.cantidadARecogerFieldSpecified
        End Get
        Set
            Me.cantidadARecogerFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute name in the XML is CantiadAEntregar as spelled here; renaming the property
    ''' changes which attribute is read and written.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CantiadAEntregar() As Decimal
        Get
            Return Me.cantiadAEntregarField
        End Get
        Set
            Me.cantiadAEntregarField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CantiadAEntregarSpecified() As Boolean
        Get
            Return Me.cantiadAEntregarFieldSpecified
        End Get
        Set
            Me.cantiadAEntregarFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes

    ''' <summary>
    ''' One series or lot line under a location, with its own optional quantities. Nothing here
    ''' checks that lot quantities add up to the location's totals: a location with pick-up 10 and
    ''' lots of 4 and 5 is kept and written as given.
    ''' </summary>
    Private serieLoteField As String

    ''' <summary>
    ''' Stored as plain text with no format check; written only when it is not Nothing.
    ''' </summary>
    Private s_PedimentoField As String

    Private cantidadARecogerField As Decimal

    Private cantidadARecogerFieldSpecified As Boolean

    Private cantidadAEntregarField As Decimal

    Private cantidadAEntregarFieldSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SerieLote() As String
        Get
            Return Me.serieLoteField
        End Get
        Set
            Me.serieLoteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Pedimento() As String
        Get
            Return Me.s_PedimentoField
        End Get
        Set
            Me.s_PedimentoField = value
        End Set
    End Property

    ''' <summary>
    ''' Same attribute name as the location-level pick-up quantity, but stored separately, so
    ''' setting one never changes the other.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CantidadARecoger() As Decimal
        Get
            Return Me.cantidadARecogerField
        End Get
        Set
            Me.cantidadARecogerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CantidadARecogerSpecified() As Boolean
        Get
            Return Me.cantidadARecogerFieldSpecified
        End Get
        Set
            Me.cantidadARecogerFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CantidadAEntregar() As Decimal
        Get
            Return Me.cantidadAEntregarField
        End Get
        Set
            Me.cantidadAEntregarField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CantidadAEntregarSpecified() As Boolean
        Get
            Return Me.cantidadAEntregarFieldSpecified
        End Get
        Set
            Me.cantidadAEntregarFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculo

    ''' <summary>
    ''' One route leg between two sequence numbers, with the vehicle units and the trailers or
    ''' containers used on it. This field backs the UnidadesVehiculos wrapper element.
    ''' </summary>
    Private unidadesVehiculosField() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo

    ''' <summary>
    ''' Backs the RemolquesContenedores wrapper, whose items are written as
    ''' RemolqueContenedorBarcaza elements.
    ''' </summary>
    Private remolquesContenedoresField() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza

    ''' <summary>
    ''' Origin and destination sequence numbers are plain Integers with no flag, so both are always
    ''' written, as 0 when unset. Nothing here checks their order or that they match a location
    ''' Secuencia on the merchandise side.
    ''' </summary>
    Private secuenciaOrigenField As Integer

    Private secuenciaDestinoField As Integer

    ''' <summary>
    ''' Free-text transport key list, written only when it is not Nothing.
    ''' </summary>
    Private s_CvesTransporteField As String

    ''' <summary>
    ''' XmlArrayItem writes a wrapper element named after the property, UnidadesVehiculos, holding
    ''' one UnidadVehiculo element per item. A null array omits the wrapper, an empty array writes
    ''' an empty wrapper, and IsNullable:=False means no item is written with xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("UnidadVehiculo", IsNullable:=False)> _
    Public Property UnidadesVehiculos() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo()
        Get
            Return Me.unidadesVehiculosField
        End Get
        Set
            Me.unidadesVehiculosField = value
        End Set
    End Property

    ''' <summary>
    ''' Same wrapper layout as UnidadesVehiculos: RemolquesContenedores wraps one
    ''' RemolqueContenedorBarcaza element per item.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("RemolqueContenedorBarcaza", IsNullable:=False)> _
    Public Property RemolquesContenedores() As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza()
        Get
            Return Me.remolquesContenedoresField
        End Get
        Set
            Me.remolquesContenedoresField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SecuenciaOrigen() As Integer
        Get
            Return Me.secuenciaOrigenField
        End Get
        Set
            Me.secuenciaOrigenField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SecuenciaDestino() As Integer
        Get
            Return Me.secuenciaDestinoField
        End Get
        Set
            Me.secuenciaDestinoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_CvesTransporte() As String
        Get
            Return Me.s_CvesTransporteField
        End Get
        Set
            Me.s_CvesTransporteField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo

    ''' <summary>
    ''' One vehicle unit of a leg. The three section properties have no XML attribute, so each
    ''' becomes a child element named after the property and is left out when Nothing. Road and
    ''' maritime sections can both be set on one unit; nothing here keeps only one.
    ''' </summary>
    Private autotransporteFederalField As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal

    Private transporteMaritimoField As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo

    Private segurosField As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros

    ''' <summary>
    ''' Backs repeated TipoFigura child elements written directly inside the unit, without a
    ''' wrapper.
    ''' </summary>
    Private tipoFiguraField() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura

    ''' <summary>
    ''' Unit type enum, written only when TipoSpecified is True; a fresh instance leaves it out.
    ''' </summary>
    Private tipoField As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo

    Private tipoFieldSpecified As Boolean

    ''' <summary>
    ''' Identifier string with no uniqueness check across the units of a leg; written only when it
    ''' is not Nothing.
    ''' </summary>
    Private iDUnidadVehiculoField As String

    ''' <summary>
    ''' Without an XML attribute this defaults to a child element named AutotransporteFederal;
    ''' setting it to Nothing removes the element on write.
    ''' </summary>
    Public Property AutotransporteFederal() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal
        Get
            Return Me.autotransporteFederalField
        End Get
        Set
            Me.autotransporteFederalField = value
        End Set
    End Property

    Public Property TransporteMaritimo() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo
        Get
            Return Me.transporteMaritimoField
        End Get
        Set
            Me.transporteMaritimoField = value
        End Set
    End Property

    Public Property Seguros() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
        Get
            Return Me.segurosField
        End Get
        Set
            Me.segurosField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("TipoFigura")> _
    Public Property TipoFigura() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()
        Get
            Return Me.tipoFiguraField
        End Get
        Set
            Me.tipoFiguraField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Tipo() As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property TipoSpecified() As Boolean
        Get
            Return Me.tipoFieldSpecified
        End Get
        Set
            Me.tipoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property IDUnidadVehiculo() As String
        Get
            Return Me.iDUnidadVehiculoField
        End Get
        Set
            Me.iDUnidadVehiculoField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal

    ''' <summary>
    ''' Road-transport section of a unit; every member is an attribute. The first three strings
    ''' share names with the maritime section but are separate fields, so values set on one section
    ''' do not appear on the other.
    ''' </summary>
    Private s_ParteTransporteField As String

    Private s_PermSCTField As String

    Private s_NumPermisoSCTField As String

    Private s_ConfigVehicularField As String

    Private s_PlacaVMField As String

    ''' <summary>
    ''' Integer model year with no flag, so it is always written, as 0 if never set. No range is
    ''' checked.
    ''' </summary>
    Private s_AnioModeloVMField As Integer

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ParteTransporte() As String
        Get
            Return Me.s_ParteTransporteField
        End Get
        Set
            Me.s_ParteTransporteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PermSCT() As String
        Get
            Return Me.s_PermSCTField
        End Get
        Set
            Me.s_PermSCTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumPermisoSCT() As String
        Get
            Return Me.s_NumPermisoSCTField
        End Get
        Set
            Me.s_NumPermisoSCTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ConfigVehicular() As String
        Get
            Return Me.s_ConfigVehicularField
        End Get
        Set
            Me.s_ConfigVehicularField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PlacaVM() As String
        Get
            Return Me.s_PlacaVMField
        End Get
        Set
            Me.s_PlacaVMField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AnioModeloVM() As Integer
        Get
            Return Me.s_AnioModeloVMField
        End Get
        Set
            Me.s_AnioModeloVMField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo

    ''' <summary>
    ''' Maritime section of a unit, with vessel data, measurements and shipping-line details, all
    ''' written as attributes.
    ''' </summary>
    Private s_ParteTransporteField As String

    Private s_PermSCTField As String

    Private s_NumPermisoSCTField As String

    Private s_TipoEmbarcacionField As String

    Private s_MatriculaField As String

    Private s_NumeroOMIField As String

    ''' <summary>
    ''' Unlike the road section's model year, this year has a flag, so it is written only when
    ''' S_AnioEmbarcacionSpecified is True.
    ''' </summary>
    Private s_AnioEmbarcacionField As Integer

    Private s_AnioEmbarcacionFieldSpecified As Boolean

    Private s_NombreEmbarcField As String

    ''' <summary>
    ''' Enum with no flag, so it is always written; if never assigned, the enum's default member is
    ''' written.
    ''' </summary>
    Private s_NacionalidadEmbarcField As Cat_Pais

    ''' <summary>
    ''' Decimal with no flag, always written, as 0 when unset.
    ''' </summary>
    Private s_UnidadesDeArqBrutoField As Decimal

    ''' <summary>
    ''' Cargo-type enum with no flag, always written, using the default member if never assigned.
    ''' </summary>
    Private s_TipoCargaField As Cat_ClaveTipoCarga

    Private s_NumCertITCField As String

    ''' <summary>
    ''' Length, beam and draught each have their own flag, so any subset can be written; no
    ''' consistency between them is checked.
    ''' </summary>
    Private s_EsloraField As Decimal

    Private s_EsloraFieldSpecified As Boolean

    Private s_MangaField As Decimal

    Private s_MangaFieldSpecified As Boolean

    Private s_CaladoField As Decimal

    Private s_CaladoFieldSpecified As Boolean

    ''' <summary>
    ''' Shipping-line, agent, voyage and bill-of-lading strings are all independent and written only
    ''' when not Nothing.
    ''' </summary>
    Private s_LineaNavieraField As String

    Private s_NombreAgenteNavieroField As String

    Private s_NumAutorizacionNavieroField As String

    Private s_NumViajeField As String

    Private s_NumConocEmbarcField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ParteTransporte() As String
        Get
            Return Me.s_ParteTransporteField
        End Get
        Set
            Me.s_ParteTransporteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PermSCT() As String
        Get
            Return Me.s_PermSCTField
        End Get
        Set
            Me.s_PermSCTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumPermisoSCT() As String
        Get
            Return Me.s_NumPermisoSCTField
        End Get
        Set
            Me.s_NumPermisoSCTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoEmbarcacion() As String
        Get
            Return Me.s_TipoEmbarcacionField
        End Get
        Set
            Me.s_TipoEmbarcacionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Matricula() As String
        Get
            Return Me.s_MatriculaField
        End Get
        Set
            Me.s_MatriculaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumeroOMI() As String
        Get
            Return Me.s_NumeroOMIField
        End Get
        Set
            Me.s_NumeroOMIField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AnioEmbarcacion() As Integer
        Get
            Return Me.s_AnioEmbarcacionField
        End Get
        Set
            Me.s_AnioEmbarcacionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_AnioEmbarcacionSpecified() As Boolean
        Get
            Return Me.s_AnioEmbarcacionFieldSpecified
        End Get
        Set
            Me.s_AnioEmbarcacionFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NombreEmbarc() As String
        Get
            Return Me.s_NombreEmbarcField
        End Get
        Set
            Me.s_NombreEmbarcField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NacionalidadEmbarc() As Cat_Pais
        Get
            Return Me.s_NacionalidadEmbarcField
        End Get
        Set
            Me.s_NacionalidadEmbarcField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_UnidadesDeArqBruto() As Decimal
        Get
            Return Me.s_UnidadesDeArqBrutoField
        End Get
        Set
            Me.s_UnidadesDeArqBrutoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoCarga() As Cat_ClaveTipoCarga
        Get
            Return Me.s_TipoCargaField
        End Get
        Set
            Me.s_TipoCargaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumCertITC() As String
        Get
            Return Me.s_NumCertITCField
        End Get
        Set
            Me.s_NumCertITCField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when S_EsloraSpecified is True; the setter does not set that flag.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Eslora() As Decimal
        Get
            Return Me.s_EsloraField
        End Get
        Set
            Me.s_EsloraField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_EsloraSpecified() As Boolean
        Get
            Return Me.s_EsloraFieldSpecified
        End Get
        Set
            Me.s_EsloraFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Manga() As Decimal
        Get
            Return Me.s_MangaField
        End Get
        Set
            Me.s_MangaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_MangaSpecified() As Boolean
        Get
            Return Me.s_MangaFieldSpecified
        End Get
        Set
            Me.s_MangaFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Calado() As Decimal
        Get
            Return Me.s_CaladoField
        End Get
        Set
            Me.s_CaladoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_CaladoSpecified() As Boolean
        Get
            Return Me.s_CaladoFieldSpecified
        End Get
        Set
            Me.s_CaladoFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_LineaNaviera() As String
        Get
            Return Me.s_LineaNavieraField
        End Get
        Set
            Me.s_LineaNavieraField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NombreAgenteNaviero() As String
        Get
            Return Me.s_NombreAgenteNavieroField
        End Get
        Set
            Me.s_NombreAgenteNavieroField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumAutorizacionNaviero() As String
        Get
            Return Me.s_NumAutorizacionNavieroField
        End Get
        Set
            Me.s_NumAutorizacionNavieroField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumViaje() As String
        Get
            Return Me.s_NumViajeField
        End Get
        Set
            Me.s_NumViajeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumConocEmbarc() As String
        Get
            Return Me.s_NumConocEmbarcField
        End Get
        Set
            Me.s_NumConocEmbarcField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros

    ''' <summary>
    ''' Insurance section of a unit: insurer and policy strings for cargo, civil liability and
    ''' environment, plus an optional premium. Each string is independent, so a policy number
    ''' without its insurer is accepted and written.
    ''' </summary>
    Private s_PolizaCargaField As String

    Private s_AseguraCargaField As String

    Private s_AseguraRespCivilField As String

    Private s_PolizaRespCivilField As String

    Private s_AseguraMedAmbienteField As String

    Private s_PolizaMedAmbienteField As String

    ''' <summary>
    ''' Premium as Decimal, written only when the flag on the next field is True.
    ''' </summary>
    Private s_PrimaSeguroField As Decimal

    Private s_PrimaSeguroFieldSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaCarga() As String
        Get
            Return Me.s_PolizaCargaField
        End Get
        Set
            Me.s_PolizaCargaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraCarga() As String
        Get
            Return Me.s_AseguraCargaField
        End Get
        Set
            Me.s_AseguraCargaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraRespCivil() As String
        Get
            Return Me.s_AseguraRespCivilField
        End Get
        Set
            Me.s_AseguraRespCivilField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaRespCivil() As String
        Get
            Return Me.s_PolizaRespCivilField
        End Get
        Set
            Me.s_PolizaRespCivilField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AseguraMedAmbiente() As String
        Get
            Return Me.s_AseguraMedAmbienteField
        End Get
        Set
            Me.s_AseguraMedAmbienteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PolizaMedAmbiente() As String
        Get
            Return Me.s_PolizaMedAmbienteField
        End Get
        Set
            Me.s_PolizaMedAmbienteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PrimaSeguro() As Decimal
        Get
            Return Me.s_PrimaSeguroField
        End Get
        Set
            ' Assigning a premium leaves S_PrimaSeguroSpecified unchanged; set both, or the
            ' premium is not written.
            Me.s_PrimaSeguroField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_PrimaSeguroSpecified() As Boolean
        Get
            Return Me.s_PrimaSeguroFieldSpecified
        End Get
        Set
            Me.s_PrimaSeguroFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
