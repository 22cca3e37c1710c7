' Models a concentrator record made of a branch key, a root project id and a process date, with a
' list of detail rows. Each detail row pairs a serieSucursal with a bookDestino. The constructor
' sets the id, branch key and project id to zero or empty and the date to 1900-01-01, but leaves
' Detalle as Nothing. FieldName lists the column names for both the header and the detail class.
Namespace EntityObjects.Interfaces
    Public Class CLS_ConcentradorDetalleInfo
#Region "Atributos"
        Private m_serieSucursal As String

        Private m_bookDestino As String
#End Region

#Region "Propiedades"

        Public Property serieSucursal() As String
            Get
                Return m_serieSucursal
            End Get
            Set(ByVal value As String)
                m_serieSucursal = value
            End Set
        End Property

        Public Property bookDestino() As String
            Get
                Return m_bookDestino
            End Get
            Set(ByVal value As String)
                m_bookDestino = value
            End Set
        End Property
#End Region
    End Class
    Public Class CLS_ConcentradorInfo
#Region "Atributos"
        Private m_ID As Integer
        Private m_claveSucursal As String
        ''' <summary>
        ''' The root project id is kept as text, even though its property reads and writes an
        ''' Integer.
        ''' </summary>
        Private m_idProyectoRaiz As String
        Private m_fechaProceso As Date
        'Entidades relacionadas
        Protected m_DETALLE As List(Of CLS_ConcentradorDetalleInfo)
#End Region

#Region "Propiedades"
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal value As Integer)
                m_ID = value
            End Set
        End Property
        Public Property claveSucursal() As String
            Get
                Return m_claveSucursal
            End Get
            Set(ByVal value As String)
                m_claveSucursal = value
            End Set
        End Property

        Public Property idProyectoRaiz() As Integer
            Get
                ' The setter always stores CStr of an integer, so the getter's CInt reverses it.
                ' For example, setting 42 stores "42" and reads back 42.
                Return CInt(m_idProyectoRaiz)
            End Get
            Set(ByVal value As Integer)
                m_idProyectoRaiz = CStr(value)
            End Set
        End Property

        Public Property fechaProceso() As Date
            Get
                Return m_fechaProceso
            End Get
            Set(ByVal value As Date)
                m_fechaProceso = value
            End Set
        End Property

        Public Property Detalle() As List(Of CLS_ConcentradorDetalleInfo)
            Get
                Return m_DETALLE
            End Get
            Set(ByVal value As List(Of CLS_ConcentradorDetalleInfo))
                m_DETALLE = value
            End Set
        End Property
#End Region

#Region "Metodos"
        Public Sub New()
            MyBase.New()
            Id = 0
            claveSucursal = ""
            idProyectoRaiz = 0
            ' Uses 1900-01-01 to mark an unset process date, instead of the Date default value.
            fechaProceso = CDate("1900-01-01")
        End Sub
#End Region

#Region "Campos"
        Class FieldName
            ''' <summary>
            ''' The id column is written in lowercase as num_doc. serieSucursal and bookDestino name
            ''' the columns of the detail class rather than this one.
            ''' </summary>
            Public Const id As String = "num_doc"
            Public Const claveSucursal As String = "claveSucursal"
            Public Const idProyectoRaiz As String = "idProyectoRaiz"
            Public Const fechaProceso As String = "fechaProceso"
            Public Const serieSucursal As String = "serieSucursal"
            Public Const bookDestino As String = "bookDestino"


        End Class
#End Region
    End Class
End Namespace
