' Maps one route stop for XmlSerializer: every scalar is an XML attribute, and the contact address
' DatoContacto is a child element. Optional value-type attributes come in pairs with a Boolean
' Specified flag, which the serializer itself reads and writes.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
''' <summary>
''' One stop of the route. S_IDUbicacion carries the origin ("OR") or destination ("DE") prefix
''' and Secuencia its order, which the goods' MercanciaUbicacion entries refer to.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True)>
Partial Public Class EDICartaPorteRutaUbicacionParada
    Public Property DatoContacto As Domicilio
    <XmlAttribute()> Public Property Secuencia As Integer
    <XmlAttribute()> Public Property AccionRealizar As Cat_AccionRealizar
    ''' <summary>
    ''' The serializer writes AccionRealizar only while this flag is True, and sets it to True when
    ''' the attribute is present on read. KMDelTramo, Latitud, Longitud, S_ResidenciaFiscal and
    ''' S_NavegacionTrafico follow the same pairing.
    ''' </summary>
    <XmlIgnore()> Public Property AccionRealizarSpecified As Boolean
    <XmlAttribute()> Public Property DescripcionDeAccionRealizar As String
    <XmlAttribute()> Public Property Instruccion As String
    <XmlAttribute()> Public Property KMDelTramo As Decimal
    <XmlIgnore()> Public Property KMDelTramoSpecified As Boolean
    <XmlAttribute()> Public Property Latitud As Decimal
    <XmlIgnore()> Public Property LatitudSpecified As Boolean
    <XmlAttribute()> Public Property Longitud As Decimal
    <XmlIgnore()> Public Property LongitudSpecified As Boolean
    <XmlAttribute()> Public Property S_IDUbicacion As String
    <XmlAttribute()> Public Property S_RFCDestinatario As String
    <XmlAttribute()> Public Property S_NombreDestinatario As String
    <XmlAttribute()> Public Property S_NumRegIdTrib As String
    <XmlAttribute()> Public Property S_ResidenciaFiscal As Cat_Pais
    <XmlIgnore()> Public Property S_ResidenciaFiscalSpecified As Boolean
    <XmlAttribute()> Public Property S_NumEstacion As String
    <XmlAttribute()> Public Property S_NombreEstacion As String
    <XmlAttribute()> Public Property S_NavegacionTrafico As EDICartaPorteRutaUbicacionParadaS_NavegacionTrafico
    <XmlIgnore()> Public Property S_NavegacionTraficoSpecified As Boolean
    ''' <summary>
    ''' Secuencia and both dates have no Specified flag, so they are always written; an unset date
    ''' is written as DateTime.MinValue.
    ''' </summary>
    <XmlAttribute()> Public Property S_FechaHoraSalida As DateTime
    <XmlAttribute()> Public Property S_FechaHoraLlegada As DateTime
    <XmlAttribute()> Public Property S_TipoEstacion As String
End Class
End Namespace
