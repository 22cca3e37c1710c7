' Maps the EDICartaPorte root element for XmlSerializer: Ruta becomes a child element and the
' other properties become attributes. Each Integer, Decimal or Cat_Pais property paired with an
' XmlIgnore ...Specified Boolean is omitted unless that flag is True, so a caller that fills such
' a value must also set its flag.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
''' <summary>
''' Root of the EDI Carta Porte exchange XML: the sender, payer and contracting party, the
''' international-transport data and the route. Value attributes are written only when their
''' Specified flag is True.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True), XmlRoot("EDICartaPorte", IsNullable:=False)>
Partial Public Class EDICartaPorte
    ''' <summary>
    ''' Ruta is a child element, not an attribute; a Nothing Ruta is left out of the output.
    ''' </summary>
    Public Property Ruta As EDICartaPorteRuta
    <XmlAttribute()> Public Property Version As EDICartaPorteVersion
    <XmlAttribute()> Public Property IdentificadorUUID As String
    <XmlAttribute()> Public Property ReferenciaGuia As String
    <XmlAttribute()> Public Property Instruccion As String
    <XmlAttribute()> Public Property IDRemitente As Integer
    ''' <summary>
    ''' False by default, so IDRemitente is dropped from the XML, even when nonzero, until this is
    ''' set True.
    ''' </summary>
    <XmlIgnore()> Public Property IDRemitenteSpecified As Boolean
    <XmlAttribute()> Public Property IDPagador As Integer
    <XmlIgnore()> Public Property IDPagadorSpecified As Boolean
    <XmlAttribute()> Public Property IDContratante As Integer
    <XmlIgnore()> Public Property IDContratanteSpecified As Boolean
    ''' <summary>
    ''' String attributes have no Specified flag; XmlSerializer omits them when they are Nothing.
    ''' </summary>
    <XmlAttribute()> Public Property RFCPagador As String
    <XmlAttribute()> Public Property RFCContratante As String
    ''' <summary>
    ''' Written only together with its Specified flag, so a sequence of 0 can still be emitted by
    ''' setting that flag.
    ''' </summary>
    <XmlAttribute()> Public Property SecuenciaEntradaOSalidaDelPais As Integer
    <XmlIgnore()> Public Property SecuenciaEntradaOSalidaDelPaisSpecified As Boolean
    <XmlAttribute()> Public Property S_IdCCP As String
    <XmlAttribute()> Public Property S_RFCRemitente As String
    <XmlAttribute()> Public Property S_NombreRemitente As String
    <XmlAttribute()> Public Property S_NumRegIdTrib As String
    <XmlAttribute()> Public Property S_ResidenciaFiscal As Cat_Pais
    <XmlIgnore()> Public Property S_ResidenciaFiscalSpecified As Boolean
    ''' <summary>
    ''' Has no Specified flag, so it is always written, with its default value when never assigned.
    ''' </summary>
    <XmlAttribute()> Public Property S_TranspInternac As EDICartaPorteS_TranspInternac
    <XmlAttribute()> Public Property S_EntradaMerc As EDICartaPorteS_EntradaMerc
    <XmlIgnore()> Public Property S_EntradaMercSpecified As Boolean
    <XmlAttribute()> Public Property S_SalidaMerc As EDICartaPorteS_SalidaMerc
    <XmlIgnore()> Public Property S_SalidaMercSpecified As Boolean
    <XmlAttribute()> Public Property S_PaisOrigen As Cat_Pais
    <XmlIgnore()> Public Property S_PaisOrigenSpecified As Boolean
    <XmlAttribute()> Public Property S_PaisDestino As Cat_Pais
    <XmlIgnore()> Public Property S_PaisDestinoSpecified As Boolean
    <XmlAttribute()> Public Property S_ViaEntrada As String
    <XmlAttribute()> Public Property S_ViaSalida As String
    <XmlAttribute()> Public Property S_DescripGuiaIdentificacion As Decimal
    <XmlIgnore()> Public Property S_DescripGuiaIdentificacionSpecified As Boolean
    <XmlAttribute()> Public Property S_PesoGuiaIdentificacion As Decimal
    <XmlIgnore()> Public Property S_PesoGuiaIdentificacionSpecified As Boolean
End Class
End Namespace
