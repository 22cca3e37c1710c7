' Stores one transferred tax. Base, Impuesto and TipoFactor are always written, while TasaOCuota
' and Importe appear only when their Specified flags are True.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>One transferred tax of a line (CFDI 3.3 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteConceptoImpuestosTraslado
        <XmlAttribute()>
        Public Property Base As Decimal
        <XmlAttribute()>
        Public Property Impuesto As String
        <XmlAttribute()>
        Public Property TipoFactor As c_TipoFactor
        <XmlAttribute()>
        Public Property TasaOCuota As Decimal
        <XmlIgnore()>
        Public Property TasaOCuotaSpecified As Boolean
        ''' <summary>
        ''' Not derived from Base and TasaOCuota: with Base 100 and TasaOCuota 0.5, the caller still
        ''' sets Importe to 50 and ImporteSpecified to True for it to appear.
        ''' </summary>
        <XmlAttribute()>
        Public Property Importe As Decimal
        <XmlIgnore()>
        Public Property ImporteSpecified As Boolean
    End Class
End Namespace
