' Issuer element of a CFD 2.0 document: rfc and nombre become attributes, while the tax address
' and the place of issue nest as child elements.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    ''' <summary>Issuer of a CFD 2.0 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteEmisor
        <XmlElement()>
        Public Property DomicilioFiscal As t_UbicacionFiscal
        <XmlElement()>
        Public Property ExpedidoEn As t_Ubicacion
        <XmlAttribute()>
        Public Property rfc As String
        <XmlAttribute()>
        Public Property nombre As String
    End Class
End Namespace
