' Customs document data for a CFDI 3.2 goods line, written as three attributes.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Customs document of a goods line (CFD 3.2 schema).</summary>
    <Serializable(), XmlType([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class t_InformacionAduanera
        <XmlAttribute()>
        Public Property numero As String
        ''' <summary>
        ''' The date DataType keeps only the calendar date in the XML, so any time part is lost on a
        ''' round trip.
        ''' </summary>
        <XmlAttribute(DataType:="date")>
        Public Property fecha As Date
        <XmlAttribute()>
        Public Property aduana As String
    End Class
End Namespace
