' Carries only the UUID attribute of one referenced document; a Nothing UUID leaves the attribute
' out.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>One related CFDI (CFDI 3.3 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteCfdiRelacionadosCfdiRelacionado
        <XmlAttribute()>
        Public Property UUID As String
    End Class
End Namespace
