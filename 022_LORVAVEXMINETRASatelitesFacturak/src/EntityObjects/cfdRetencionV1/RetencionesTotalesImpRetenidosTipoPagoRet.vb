Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1
    ''' <summary>Kind of payment of a withheld tax (Retenciones 1.0 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
    Public Enum RetencionesTotalesImpRetenidosTipoPagoRet
        <XmlEnum("Pago definitivo")>
        Pagodefinitivo
        <XmlEnum("Pago provisional")>
        Pagoprovisional
    End Enum
End Namespace
