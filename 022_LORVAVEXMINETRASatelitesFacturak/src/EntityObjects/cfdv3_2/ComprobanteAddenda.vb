Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Addenda of a CFDI 3.2 document, kept as XML elements.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteAddenda
        <XmlAnyElement()>
        Public Property Any As List(Of System.Xml.XmlElement)

        Public Sub New()
            Any = New List(Of System.Xml.XmlElement)
        End Sub
    End Class
End Namespace
