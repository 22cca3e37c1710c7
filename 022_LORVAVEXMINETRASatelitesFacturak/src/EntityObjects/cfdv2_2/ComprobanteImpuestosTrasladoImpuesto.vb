Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>Tax of a transferred-tax line (CFD 2.2 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteImpuestosTrasladoImpuesto
        IVA
        IEPS
    End Enum
End Namespace
