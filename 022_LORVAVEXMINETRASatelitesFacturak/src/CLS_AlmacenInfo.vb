''' <summary>
''' Holds one warehouse's settings as read/write properties: server, connection user, password and
''' database, plus department, document, warehouse id and name, and invoice series. Each property
''' only reads or writes its own backing field, with no checks, so any value is accepted, Nothing
''' included. Every string field starts as "" and the Id starts at 0, so a new object returns ""
''' rather than Nothing until a value is set.
''' </summary>
Public Class CLS_AlmacenInfo
    Private m_ID As Integer = 0
    Private m_Servidor As String = ""
    Private m_UsuarioConexion As String = ""
    ''' <summary>
    ''' The getter hands back the exact string the setter stored, with no transformation.
    ''' </summary>
    Private m_Pass As String = ""
    Private m_Departamento As String = ""
    Private m_Documento As String = ""
    ''' <summary>
    ''' Kept as a String and separate from the Integer m_ID, so the two ids hold different values
    ''' and are never synchronised here.
    ''' </summary>
    Private m_IDAlmacen As String = ""
    Private m_NombreAlmacen As String = ""
    Private m_BaseDatos As String = ""
    ''' <summary>
    ''' Defaults to "", like the other strings, so reading SerieFactura before it is set gives an
    ''' empty series rather than Nothing.
    ''' </summary>
    Private m_SerieFactura As String = ""

    Property Id() As Integer
        Get
            Return Me.m_ID
        End Get
        Set(ByVal Value As Integer)
            Me.m_ID = Value
        End Set
    End Property
    Property Servidor() As String
        Get
            Return Me.m_Servidor
        End Get
        Set(ByVal Value As String)
            Me.m_Servidor = Value
        End Set
    End Property
    Property UsuarioConexion() As String
        Get
            Return Me.m_UsuarioConexion
        End Get
        Set(ByVal Value As String)
            Me.m_UsuarioConexion = Value
        End Set
    End Property
    Property Pass() As String
        Get
            Return Me.m_Pass
        End Get
        Set(ByVal Value As String)
            Me.m_Pass = Value
        End Set
    End Property
    Property BaseDatos() As String
        Get
            Return Me.m_BaseDatos
        End Get
        Set(ByVal Value As String)
            Me.m_BaseDatos = Value
        End Set
    End Property
    Property Departamento() As String
        Get
            Return Me.m_Departamento
        End Get
        Set(ByVal Value As String)
            Me.m_Departamento = Value
        End Set
    End Property
    Property Documento() As String
        Get
            Return Me.m_Documento
        End Get
        Set(ByVal Value As String)
            Me.m_Documento = Value
        End Set
    End Property
    Property IDAlmacen() As String
        Get
            Return Me.m_IDAlmacen
        End Get
        Set(ByVal Value As String)
            Me.m_IDAlmacen = Value
        End Set
    End Property
    Property NombreAlmacen() As String
        Get
            Return Me.m_NombreAlmacen
        End Get
        Set(ByVal Value As String)
            Me.m_NombreAlmacen = Value
        End Set
    End Property
    Property SerieFactura() As String
        Get
            Return Me.m_SerieFactura
        End Get
        Set(ByVal Value As String)
            Me.m_SerieFactura = Value
        End Set
    End Property
End Class
