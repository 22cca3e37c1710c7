' Holds one line's taxes as two wrapped lists: Traslados of Traslado items and Retenciones of
' Retencion items.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Taxes of one line (CFDI 3.3 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteConceptoImpuestos
        <XmlArray(), XmlArrayItem("Traslado", IsNullable:=False)>
        Public Property Traslados As List(Of ComprobanteConceptoImpuestosTraslado)
        <XmlArray(), XmlArrayItem("Retencion", IsNullable:=False)>
        Public Property Retenciones As List(Of ComprobanteConceptoImpuestosRetencion)

        ''' <summary>
        ''' Both lists start empty rather than Nothing, so each wrapper element is written, empty,
        ''' even for a line with no such taxes.
        ''' </summary>
        Public Sub New()
            Traslados = New List(Of ComprobanteConceptoImpuestosTraslado)
            Retenciones = New List(Of ComprobanteConceptoImpuestosRetencion)
        End Sub
    End Class
End Namespace
