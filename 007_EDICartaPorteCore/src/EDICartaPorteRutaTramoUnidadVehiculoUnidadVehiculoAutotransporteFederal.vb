Imports System.Xml.Serialization

Namespace EDICartaPorte30
    ''' <summary>
    ''' The vehicle's gross weight (Carta Porte 3.0 PesoBrutoVehicular), read by the EDI import into the road-transport record.
    ''' </summary>
    Partial Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal
        <XmlAttribute()>
        Public Property S_PesoBrutoVehicular As String
    End Class
End Namespace
