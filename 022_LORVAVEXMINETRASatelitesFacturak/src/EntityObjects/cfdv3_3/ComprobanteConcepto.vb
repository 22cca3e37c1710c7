' Describes one invoice line. Its scalar data are attributes. Taxes, customs entries, property
' account, line complement and parts are child elements, and each is omitted while it is Nothing.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Goods or service line of a CFDI 3.3 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteConcepto
        <XmlElement()>
        Public Property Impuestos As ComprobanteConceptoImpuestos
        ''' <summary>
        ''' Written as flat repeated elements with no wrapper; since the constructor makes both
        ''' lists empty, nothing is written until items are added.
        ''' </summary>
        <XmlElement("InformacionAduanera")>
        Public Property InformacionAduanera As List(Of ComprobanteConceptoInformacionAduanera)
        <XmlElement()>
        Public Property CuentaPredial As ComprobanteConceptoCuentaPredial
        <XmlElement()>
        Public Property ComplementoConcepto As ComprobanteConceptoComplementoConcepto
        <XmlElement("Parte")>
        Public Property Parte As List(Of ComprobanteConceptoParte)
        <XmlAttribute()>
        Public Property ClaveProdServ As String
        <XmlAttribute()>
        Public Property NoIdentificacion As String
        <XmlAttribute()>
        Public Property Cantidad As Decimal
        <XmlAttribute()>
        Public Property ClaveUnidad As String
        <XmlAttribute()>
        Public Property Unidad As String
        <XmlAttribute()>
        Public Property Descripcion As String
        <XmlAttribute()>
        Public Property ValorUnitario As Decimal
        ''' <summary>
        ''' Stored as assigned, not computed here from Cantidad and ValorUnitario: with Cantidad 3
        ''' and ValorUnitario 10, the line still carries whatever Importe the caller set.
        ''' </summary>
        <XmlAttribute()>
        Public Property Importe As Decimal
        <XmlAttribute()>
        Public Property Descuento As Decimal
        ''' <summary>
        ''' While this is False, Descuento is left off the Concepto element even when it is nonzero.
        ''' </summary>
        <XmlIgnore()>
        Public Property DescuentoSpecified As Boolean

        Public Sub New()
            InformacionAduanera = New List(Of ComprobanteConceptoInformacionAduanera)
            Parte = New List(Of ComprobanteConceptoParte)
        End Sub
    End Class
End Namespace
