' Tax summary of a CFD 2.2 document: the withheld and transferred tax lines sit inside Retenciones
' and Traslados wrapper elements, and their totals are attributes that appear only when flagged.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>Taxes of a CFD 2.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteImpuestos
        <XmlArray(), XmlArrayItem("Retencion", IsNullable:=False)>
        Public Property Retenciones As List(Of ComprobanteImpuestosRetencion)
        <XmlArray(), XmlArrayItem("Traslado", IsNullable:=False)>
        Public Property Traslados As List(Of ComprobanteImpuestosTraslado)
        <XmlAttribute()>
        Public Property totalImpuestosRetenidos As Decimal
        ''' <summary>
        ''' Leave this False to omit totalImpuestosRetenidos; setting only the amount keeps it out
        ''' of the XML.
        ''' </summary>
        <XmlIgnore()>
        Public Property totalImpuestosRetenidosSpecified As Boolean
        <XmlAttribute()>
        Public Property totalImpuestosTrasladados As Decimal
        <XmlIgnore()>
        Public Property totalImpuestosTrasladadosSpecified As Boolean

        ''' <summary>
        ''' Both lists start empty, and an empty list still writes an empty wrapper element.
        ''' </summary>
        Public Sub New()
            Retenciones = New List(Of ComprobanteImpuestosRetencion)
            Traslados = New List(Of ComprobanteImpuestosTraslado)
        End Sub
    End Class
End Namespace
