' One goods or service line of a CFDI 3.2 document: its figures are attributes, and its optional
' customs, property-tax, complement and part data nest as child elements.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Goods or service line of a CFDI 3.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteConcepto
        ''' <summary>
        ''' Each entry becomes its own InformacionAduanera element directly under Concepto, with no
        ''' wrapper.
        ''' </summary>
        <XmlElement("InformacionAduanera")>
        Public Property InformacionAduanera As List(Of t_InformacionAduanera)
        <XmlElement()>
        Public Property CuentaPredial As ComprobanteConceptoCuentaPredial
        <XmlElement()>
        Public Property ComplementoConcepto As ComprobanteConceptoComplementoConcepto
        <XmlElement("Parte")>
        Public Property Parte As List(Of ComprobanteConceptoParte)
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

        ''' <summary>
        ''' The two repeating lists start empty, so callers can add without a null check, and an
        ''' empty list writes no element at all.
        ''' </summary>
        Public Sub New()
            InformacionAduanera = New List(Of t_InformacionAduanera)
            Parte = New List(Of ComprobanteConceptoParte)
        End Sub
    End Class
End Namespace
