' One goods or service line of a CFD 2.2 document, held entirely in attributes. The three Decimal
' values have no Specified flags, so they are always written, even when zero, and importe is
' stored as given rather than computed from cantidad and valorUnitario.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>Goods or service line of a CFD 2.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteConcepto
        <XmlAttribute()>
        Public Property cantidad As Decimal
        <XmlAttribute()>
        Public Property unidad As String
        <XmlAttribute()>
        Public Property noIdentificacion As String
        <XmlAttribute()>
        Public Property descripcion As String
        <XmlAttribute()>
        Public Property valorUnitario As Decimal
        <XmlAttribute()>
        Public Property importe As Decimal
    End Class
End Namespace
