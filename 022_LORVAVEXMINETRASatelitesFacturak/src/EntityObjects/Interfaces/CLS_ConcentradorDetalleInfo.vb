' Holds a serieSucursal and bookDestino string pair, each stored unchanged in a private backing
' field. The property names start in lowercase, unlike the other entities here, and no name
' constants are defined.
Namespace EntityObjects.Interfaces
    Public Class CLS_ConcentradorDetalleInfo
        Private m_serieSucursal As String
        Private m_bookDestino As String
        Public Property serieSucursal As String
            Get
                Return m_serieSucursal
            End Get
            Set(value As String)
                m_serieSucursal = value
            End Set
        End Property
        Public Property bookDestino As String
            Get
                Return m_bookDestino
            End Get
            Set(value As String)
                m_bookDestino = value
            End Set
        End Property
    End Class
End Namespace
