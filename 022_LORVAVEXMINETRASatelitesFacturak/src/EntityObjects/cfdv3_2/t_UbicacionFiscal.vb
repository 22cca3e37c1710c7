' Issuer tax address in the cfd/3 namespace, written entirely as attributes. Every property is a
' String, so a value left as Nothing is omitted, while an empty string is still written as an
' empty attribute.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Tax address of the issuer (CFD 3.2 schema).</summary>
    <Serializable(), XmlType([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class t_UbicacionFiscal
        <XmlAttribute()>
        Public Property calle As String
        <XmlAttribute()>
        Public Property noExterior As String
        <XmlAttribute()>
        Public Property noInterior As String
        <XmlAttribute()>
        Public Property colonia As String
        <XmlAttribute()>
        Public Property localidad As String
        <XmlAttribute()>
        Public Property referencia As String
        <XmlAttribute()>
        Public Property municipio As String
        <XmlAttribute()>
        Public Property estado As String
        <XmlAttribute()>
        Public Property pais As String
        <XmlAttribute()>
        Public Property codigoPostal As String
    End Class
End Namespace
