' XmlSerializer writes the chosen member's name, so tipoDeComprobante reads ingreso, egreso or
' traslado.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    ''' <summary>Kind of document (CFD 2.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteTipoDeComprobante
        ingreso
        egreso
        traslado
    End Enum
End Namespace
