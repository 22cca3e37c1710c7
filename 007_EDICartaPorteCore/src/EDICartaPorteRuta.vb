Imports System.Xml.Serialization

Namespace EDICartaPorte30
''' <summary>
''' The route of an EDI Carta Porte: its stops, the goods and the legs with their vehicles, each
''' entry written as a sibling element.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True)>
Partial Public Class EDICartaPorteRuta
    <XmlElement("UbicacionParada")> Public Property UbicacionParada As EDICartaPorteRutaUbicacionParada()
    <XmlElement("Mercancia")> Public Property Mercancias As EDICartaPorteRutaMercancia()
    <XmlElement("TramoUnidadVehiculo")> Public Property TramoUnidadVehiculo As EDICartaPorteRutaTramoUnidadVehiculo()
    <XmlAttribute()> Public Property IDRuta As String
    <XmlAttribute()> Public Property IDTarifaConvenio As String
    <XmlAttribute()> Public Property Instruccion As String
End Class
End Namespace
