' Receiver of a CFD 2.2 document: rfc and nombre are attributes, and the address is a child
' element that is omitted when Nothing.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>Receiver of a CFD 2.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteReceptor
        <XmlElement()>
        Public Property Domicilio As t_Ubicacion
        <XmlAttribute()>
        Public Property rfc As String
        <XmlAttribute()>
        Public Property nombre As String
    End Class
End Namespace
