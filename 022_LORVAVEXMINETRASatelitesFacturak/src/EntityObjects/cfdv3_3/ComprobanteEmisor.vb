' Holds the issuer's three string attributes. A property left as Nothing is omitted, while an
' empty string is written as an empty attribute.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Issuer of a CFDI 3.3 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteEmisor
        <XmlAttribute()>
        Public Property Rfc As String
        <XmlAttribute()>
        Public Property Nombre As String
        <XmlAttribute()>
        Public Property RegimenFiscal As String
    End Class
End Namespace
