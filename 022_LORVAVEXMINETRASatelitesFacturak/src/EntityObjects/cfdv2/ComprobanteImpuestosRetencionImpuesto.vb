Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    ''' <summary>Tax of a withheld-tax line (CFD 2.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteImpuestosRetencionImpuesto
        ISR
        IVA
    End Enum
End Namespace
