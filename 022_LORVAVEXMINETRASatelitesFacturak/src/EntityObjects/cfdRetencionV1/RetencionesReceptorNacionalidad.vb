' Receiver nationality values; with no XmlEnum names, XmlSerializer writes Nacional or Extranjero
' exactly as declared.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1
    ''' <summary>Nationality of the receiver (Retenciones 1.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
    Public Enum RetencionesReceptorNacionalidad
        Nacional
        Extranjero
    End Enum
End Namespace
