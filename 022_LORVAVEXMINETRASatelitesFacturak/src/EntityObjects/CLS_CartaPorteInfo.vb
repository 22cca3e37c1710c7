Namespace EntityObjects
    ''' <summary>
    ''' The Carta Porte (transport) data an operation carries: the trip's origin and destination,
    ''' the client named on it, the register it comes from, and its sub trip type.
    ''' </summary>
    Public Class CLS_CartaPorteInfo
        Public Enum eSubTipoViaje
            SENCILLO
            CON_REMOLQUE
        End Enum

        ''' <summary>One end of the trip.</summary>
        Public Class CLS_UbicacionInfo
            Public Property Nombre As String
            Public Property Localidad As String
            Public Property Fecha As Date
            Public Property FechaLlegada As Date
        End Class

        ''' <summary>The client the Carta Porte names.</summary>
        Public Class CLS_ClienteCartaPorteInfo
            Public Property NombreOficial As String
        End Class

        Public Property CartaPorteBookID As Integer
        Public Property CartaPorteID As Integer
        Public Property Rfc As String
        Public Property EsMaterialPeligroso As Boolean
        Public Property SubTipoViajeOrigen As eSubTipoViaje
        Public Property ExtraVarchar3 As String
        Public Property Origen As New CLS_UbicacionInfo
        Public Property Destino As New CLS_UbicacionInfo
        Public Property Cliente As New CLS_ClienteCartaPorteInfo
    End Class
End Namespace
