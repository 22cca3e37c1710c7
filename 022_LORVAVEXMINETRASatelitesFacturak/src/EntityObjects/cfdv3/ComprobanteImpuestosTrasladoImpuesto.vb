Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3
    ''' <summary>Tax of a transferred-tax line (CFD 3.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum ComprobanteImpuestosTrasladoImpuesto
        IVA
        IEPS
    End Enum
End Namespace
