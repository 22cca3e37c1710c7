' Issuer element of a CFDI 3.2 document, with rfc and nombre as attributes and its addresses and
' tax regimes as child elements.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Issuer of a CFDI 3.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteEmisor
        <XmlElement()>
        Public Property DomicilioFiscal As t_UbicacionFiscal
        <XmlElement()>
        Public Property ExpedidoEn As t_Ubicacion
        <XmlElement("RegimenFiscal")>
        Public Property RegimenFiscal As List(Of ComprobanteEmisorRegimenFiscal)
        <XmlAttribute()>
        Public Property rfc As String
        <XmlAttribute()>
        Public Property nombre As String

        ''' <summary>
        ''' RegimenFiscal starts empty; because the list carries XmlElement, an empty list writes no
        ''' RegimenFiscal element.
        ''' </summary>
        Public Sub New()
            RegimenFiscal = New List(Of ComprobanteEmisorRegimenFiscal)
        End Sub
    End Class
End Namespace
