Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2_2
    ''' <summary>One tax regime of the issuer (CFD 2.2 schema).</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class ComprobanteEmisorRegimenFiscal
        <XmlAttribute()>
        Public Property Regimen As String
    End Class
End Namespace
