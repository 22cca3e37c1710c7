Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>Tax of a withheld-tax line (CFD 2.2 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteImpuestosRetencionImpuesto
        ISR
        IVA
    End Enum
End Namespace
