Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3
    ''' <summary>Tax of a withheld-tax line (CFD 3.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum ComprobanteImpuestosRetencionImpuesto
        ISR
        IVA
    End Enum
End Namespace
