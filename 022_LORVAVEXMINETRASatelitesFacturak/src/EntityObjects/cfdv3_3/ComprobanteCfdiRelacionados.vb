' Groups the related CFDI under one TipoRelacion attribute. Each list item is written as a flat
' CfdiRelacionado element with no wrapper, so an empty list writes none.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Related CFDI of a CFDI 3.3 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteCfdiRelacionados
        <XmlElement("CfdiRelacionado")>
        Public Property CfdiRelacionado As List(Of ComprobanteCfdiRelacionadosCfdiRelacionado)
        <XmlAttribute()>
        Public Property TipoRelacion As String

        Public Sub New()
            CfdiRelacionado = New List(Of ComprobanteCfdiRelacionadosCfdiRelacionado)
        End Sub
    End Class
End Namespace
