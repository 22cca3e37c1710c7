Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    ''' <summary>Tax of a transferred-tax line (CFD 2.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteImpuestosTrasladoImpuesto
        IVA
        IEPS
    End Enum
End Namespace
