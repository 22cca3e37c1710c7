' Holds one record with its detail list, and in FieldName the text keys its values are stored
' under. FieldName also lists serieSucursal and bookDestino, which no property here carries.
Namespace EntityObjects.Interfaces
Public Class CLS_ConcentradorInfo
    Public Property [Id] As Integer
    Public Property [claveSucursal] As String = ""
    Private m_idProyectoRaiz As String = 0
    Public Property [idProyectoRaiz] As Integer
        Get
            Return m_idProyectoRaiz
        End Get
        Set(ByVal Value As Integer)
            m_idProyectoRaiz = Value
        End Set
    End Property

    ''' <summary>
    ''' Converted from the literal text, so a new record reads 1 Jan 1900 instead of Date's zero
    ''' value.
    ''' </summary>
    Public Property [fechaProceso] As Date = "1900-01-01"


    ''' <summary>
    ''' Stays Nothing until a list is assigned, because no code here creates one; callers must
    ''' assign Detalle before adding rows.
    ''' </summary>
    Protected m_DETALLE As List(Of CLS_ConcentradorDetalleInfo)
    Public Property Detalle() As List(Of CLS_ConcentradorDetalleInfo)
        Get
            Return m_DETALLE
        End Get
        Set(ByVal value As List(Of CLS_ConcentradorDetalleInfo))
            m_DETALLE = value
        End Set
    End Property
    Public Class FieldName
        ''' <summary>
        ''' The key for Id is num_doc, not id.
        ''' </summary>
        Public Const [id] As String = "num_doc"
        Public Const claveSucursal As String = "claveSucursal"
        Public Const idProyectoRaiz As String = "idProyectoRaiz"
        Public Const fechaProceso As String = "fechaProceso"
        Public Const serieSucursal As String = "serieSucursal"
        Public Const bookDestino As String = "bookDestino"
    End Class
End Class
End Namespace
