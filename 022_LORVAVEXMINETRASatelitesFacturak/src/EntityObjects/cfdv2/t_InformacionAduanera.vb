' Customs document data for a goods line, written as three attributes of one element.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    ''' <summary>Customs document of a goods line (CFD 2.0 schema).</summary>
    <Serializable(), XmlType([Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class t_InformacionAduanera
        <XmlAttribute()>
        Public Property numero As String
        ''' <summary>
        ''' DataType date writes only the yyyy-MM-dd part and drops any time of day.
        ''' </summary>
        <XmlAttribute(DataType:="date")>
        Public Property fecha As Date
        <XmlAttribute()>
        Public Property aduana As String
    End Class
End Namespace
