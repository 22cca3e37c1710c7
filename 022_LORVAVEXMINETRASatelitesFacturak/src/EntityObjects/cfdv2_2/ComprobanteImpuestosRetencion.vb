' One withheld tax line: the tax, written by its enum name ISR or IVA, and its amount, both as
' attributes.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>One withheld tax (CFD 2.2 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteImpuestosRetencion
        <XmlAttribute()>
        Public Property impuesto As ComprobanteImpuestosRetencionImpuesto
        <XmlAttribute()>
        Public Property importe As Decimal
    End Class
End Namespace
