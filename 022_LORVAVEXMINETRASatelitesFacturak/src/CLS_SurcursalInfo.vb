''' <summary>
''' Carries one branch's data as a mutable object: Id, Nombre, RFC, address parts (Calle,
''' NoExterior, NoInterior, Referencia, Colonia, Localidad, Municipio, Estado, Pais, CodigoPostal),
''' Telefono, LugarExpedicion and ZonaHoraria. Every string field starts as empty text, so unset
''' values read as empty rather than Nothing unless a caller assigns Nothing. Id starts at 0. Only
''' Rfc transforms its value, and it does so on read. Every other property returns exactly what was
''' stored, with no validation or trimming in either direction.
''' </summary>
Public Class CLS_SurcursalInfo
    Private m_ID As Integer = 0
    Private m_Nombre As String = ""

    ''' <summary>
    ''' Stored as given. The Rfc getter applies ParseRfcString on each read, so the raw text stays
    ''' only in this field.
    ''' </summary>
    Private m_RFC As String = ""

    Private m_Calle As String = ""
    Private m_NoExterior As String = ""
    Private m_NoInterior As String = ""
    Private m_Referencia As String = ""
    Private m_Colonia As String = ""
    Private m_Localidad As String = ""
    Private m_Municipio As String = ""
    Private m_Estado As String = ""

    ''' <summary>
    ''' Pais and CodigoPostal are plain strings, so a postal code keeps leading zeros and any
    ''' spacing exactly as written.
    ''' </summary>
    Private m_Pais As String = ""
    Private m_CodigoPostal As String = ""
    Private m_Telefono As String = ""
    ''' <summary>
    ''' LugarExpedicion and ZonaHoraria are held as free text with no parsing or check here. Any
    ''' format they must follow has to be ensured by whoever sets them.
    ''' </summary>
    Private m_LugarExpedicion As String = ""
    Private m_ZonaHoraria As String = ""

    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Public Property Nombre As String
        Get
            Return m_Nombre
        End Get
        Set(ByVal Value As String)
            m_Nombre = Value
        End Set
    End Property
    Public Property Rfc As String
        Get
            ' The read goes through ParseRfcString, while the setter stores raw text. Comparing
            ' Rfc with the value just assigned can fail if that function changes it.
            Return ParseRfcString(m_RFC)
        End Get
        Set(ByVal Value As String)
            m_RFC = Value
        End Set
    End Property
    Public Property Calle As String
        Get
            Return m_Calle
        End Get
        Set(ByVal Value As String)
            m_Calle = Value
        End Set
    End Property
    Public Property NoExterior As String
        Get
            Return m_NoExterior
        End Get
        Set(ByVal Value As String)
            m_NoExterior = Value
        End Set
    End Property
    Public Property NoInterior As String
        Get
            Return m_NoInterior
        End Get
        Set(ByVal Value As String)
            m_NoInterior = Value
        End Set
    End Property
    Public Property Referencia As String
        Get
            Return m_Referencia
        End Get
        Set(ByVal Value As String)
            m_Referencia = Value
        End Set
    End Property
    Public Property Colonia As String
        Get
            Return m_Colonia
        End Get
        Set(ByVal Value As String)
            m_Colonia = Value
        End Set
    End Property
    Public Property Localidad As String
        Get
            Return m_Localidad
        End Get
        Set(ByVal Value As String)
            m_Localidad = Value
        End Set
    End Property
    Public Property Municipio As String
        Get
            Return m_Municipio
        End Get
        Set(ByVal Value As String)
            m_Municipio = Value
        End Set
    End Property
    Public Property Estado As String
        Get
            Return m_Estado
        End Get
        Set(ByVal Value As String)
            m_Estado = Value
        End Set
    End Property
    Public Property Pais As String
        Get
            Return m_Pais
        End Get
        Set(ByVal Value As String)
            m_Pais = Value
        End Set
    End Property
    Public Property CodigoPostal As String
        Get
            Return m_CodigoPostal
        End Get
        Set(ByVal Value As String)
            m_CodigoPostal = Value
        End Set
    End Property
    Public Property Telefono As String
        Get
            Return m_Telefono
        End Get
        Set(ByVal Value As String)
            m_Telefono = Value
        End Set
    End Property
    Public Property LugarExpedicion As String
        Get
            Return m_LugarExpedicion
        End Get
        Set(ByVal Value As String)
            m_LugarExpedicion = Value
        End Set
    End Property
    Public Property ZonaHoraria As String
        Get
            Return m_ZonaHoraria
        End Get
        Set(ByVal Value As String)
            m_ZonaHoraria = Value
        End Set
    End Property

End Class
