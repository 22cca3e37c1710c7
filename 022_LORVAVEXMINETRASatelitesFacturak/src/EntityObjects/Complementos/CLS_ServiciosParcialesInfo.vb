' Holds one partial-services record as plain data. It contains a version, a NumPerLicoAut string,
' an address split into Calle, NoExterior, NoInterior, Referencia, Colonia, Localidad, Municipio,
' Estado and CodigoPostal, and three integer operation links. Each property only reads and writes
' its backing field, and the nested Fields class supplies a string key for each value. Nothing is
' validated or derived, so the address parts are stored exactly as the caller sets them.
Namespace EntityObjects.Complementos
Public Class CLS_ServiciosParcialesInfo

#Region "Nested Types"
    Public Class Fields

        ''' <summary>
        ''' ID maps to "NUM_DOC"; every other key equals its property name, so a caller can get from
        ''' a property to its key by name alone.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"

        Public Const Version As String = "Version"
        Public Const NumPerLicoAut As String = "NumPerLicoAut"
        Public Const Calle As String = "Calle"
        Public Const NoInterior As String = "NoInterior"
        Public Const NoExterior As String = "NoExterior"
        Public Const Referencia As String = "Referencia"
        Public Const Colonia As String = "Colonia"
        Public Const Localidad As String = "Localidad"
        Public Const Municipio As String = "Municipio"
        Public Const Estado As String = "Estado"
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionGenericId As String = "OperacionGenericId"

    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Sets the same defaults the declarations already gave: Version "1.0", empty strings for
    ''' NumPerLicoAut and every address part, and 0 for the ID and the three operation links. The
    ''' address fields use the m_ prefix and are assigned here without Me., but they are the same
    ''' private fields the properties use.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._version = "1.0"
        Me._NumPerLicoAut = String.Empty
        m_Calle = String.Empty
        m_NoExterior = String.Empty
        m_NoInterior = String.Empty
        m_Referencia = String.Empty
        m_Colonia = String.Empty
        m_Localidad = String.Empty
        m_Municipio = String.Empty
        m_Estado = String.Empty
        m_CodigoPostal = String.Empty
        Me._OperacionId = 0
        Me._OperacionBookId = 0
        Me._OperacionGenericId = 0
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    ''' <summary>
    ''' Version defaults to "1.0" and can be overwritten with any string; nothing here restricts it.
    ''' </summary>
    Private _version As String = "1.0"
    Public Property Version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value
        End Set
    End Property

    Private _NumPerLicoAut As String = String.Empty
    Public Property NumPerLicoAut() As String
        Get
            Return Me._NumPerLicoAut
        End Get
        Set(ByVal value As String)
            Me._NumPerLicoAut = value
        End Set
    End Property


    ''' <summary>
    ''' Each address part is a separate string, with String.Empty as the value when not given. An
    ''' unset NoInterior, for example, reads back as "" rather than Nothing, unless a caller assigns
    ''' Nothing.
    ''' </summary>
    Private m_Calle As String = String.Empty
    Public Property Calle() As String
        Get
            Return Me.m_Calle
        End Get
        Set(ByVal value As String)
            Me.m_Calle = value
        End Set
    End Property
    Private m_NoExterior As String = String.Empty
    Public Property NoExterior() As String
        Get
            Return Me.m_NoExterior
        End Get
        Set(ByVal value As String)
            Me.m_NoExterior = value
        End Set
    End Property
    Private m_NoInterior As String = String.Empty
    Public Property NoInterior() As String
        Get
            Return Me.m_NoInterior
        End Get
        Set(ByVal value As String)
            Me.m_NoInterior = value
        End Set
    End Property
    Private m_Colonia As String = String.Empty
    Public Property Colonia() As String
        Get
            Return Me.m_Colonia
        End Get
        Set(ByVal value As String)
            Me.m_Colonia = value
        End Set
    End Property
    Private m_Localidad As String = String.Empty
    Public Property Localidad() As String
        Get
            Return Me.m_Localidad
        End Get
        Set(ByVal value As String)
            Me.m_Localidad = value
        End Set
    End Property
    Private m_Referencia As String = String.Empty
    Public Property Referencia() As String
        Get
            Return Me.m_Referencia
        End Get
        Set(ByVal value As String)
            Me.m_Referencia = value
        End Set
    End Property
    Private m_Municipio As String = String.Empty
    Public Property Municipio() As String
        Get
            Return Me.m_Municipio
        End Get
        Set(ByVal value As String)
            Me.m_Municipio = value
        End Set
    End Property
    Private m_Estado As String = String.Empty
    Public Property Estado() As String
        Get
            Return Me.m_Estado
        End Get
        Set(ByVal value As String)
            Me.m_Estado = value
        End Set
    End Property
    ''' <summary>
    ''' CodigoPostal is text, so leading zeros in a code are kept, which an Integer would drop.
    ''' </summary>
    Private m_CodigoPostal As String = String.Empty
    Public Property CodigoPostal() As String
        Get
            Return Me.m_CodigoPostal
        End Get
        Set(ByVal value As String)
            Me.m_CodigoPostal = value
        End Set
    End Property

    ''' <summary>
    ''' OperacionId, OperacionBookId and OperacionGenericId are independent integers that all
    ''' default to 0. Nothing here requires that only one of them be set or checks them against each
    ''' other.
    ''' </summary>
    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    Private _OperacionBookId As Integer = 0
    Public Property OperacionBookId() As Integer
        Get
            Return Me._OperacionBookId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionBookId = value
        End Set
    End Property

    Private _OperacionGenericId As Integer = 0
    Public Property OperacionGenericId() As Integer
        Get
            Return Me._OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionGenericId = value
        End Set
    End Property

#End Region

End Class
End Namespace
