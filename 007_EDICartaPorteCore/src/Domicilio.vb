' Every property is written by XmlSerializer as an attribute of one flat element, and string
' attributes left as Nothing are omitted from the output.
Imports System.Xml.Serialization

Namespace EDICartaPorte30
''' <summary>
''' Address and contact of a stop or a transport figure (DatoContacto).
''' </summary>
<Serializable()>
Partial Public Class Domicilio
    <XmlAttribute()> Public Property Contacto As String
    <XmlAttribute()> Public Property ECorreo As String
    <XmlAttribute()> Public Property Telefono As String
    <XmlAttribute()> Public Property S_Calle As String
    <XmlAttribute()> Public Property S_NumeroExterior As String
    <XmlAttribute()> Public Property S_NumeroInterior As String
    <XmlAttribute()> Public Property S_Colonia As String
    <XmlAttribute()> Public Property S_Localidad As String
    <XmlAttribute()> Public Property S_Referencia As String
    <XmlAttribute()> Public Property S_Municipio As String
    <XmlAttribute()> Public Property S_Estado As String
    ''' <summary>
    ''' S_Pais has no S_PaisSpecified companion, unlike the country attributes of EDICartaPorte, so
    ''' it is written with every Domicilio.
    ''' </summary>
    <XmlAttribute()> Public Property S_Pais As Cat_Pais
    <XmlAttribute()> Public Property S_CodigoPostal As String
End Class
End Namespace
