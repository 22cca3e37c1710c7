' Document kinds in the cfd/3 namespace; each is serialized by its member name, such as traslado.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3
    ''' <summary>Kind of document (CFD 3.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum ComprobanteTipoDeComprobante
        ingreso
        egreso
        traslado
    End Enum
End Namespace
