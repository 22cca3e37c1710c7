' Holds the receiver's string attributes. Any left as Nothing is omitted from the element, so
' ResidenciaFiscal and NumRegIdTrib can stay unset. An empty string still writes an empty
' attribute.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Receiver of a CFDI 3.3 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteReceptor
        <XmlAttribute()>
        Public Property Rfc As String
        <XmlAttribute()>
        Public Property Nombre As String
        <XmlAttribute()>
        Public Property ResidenciaFiscal As String
        <XmlAttribute()>
        Public Property NumRegIdTrib As String
        <XmlAttribute()>
        Public Property UsoCFDI As String
    End Class
End Namespace
