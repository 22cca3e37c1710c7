''' <summary>
''' Holds the issuing company's identity: RFC, names, telephone and a fiscal address object, with no
''' FieldName mapping class. As in CLS_ClienteInfo, Rfc stores the raw value and returns it through
''' MOD_Funciones.ParseRfcString on each read.
''' </summary>
Public Class CLS_CompaniaInfo
    Dim m_ID As Integer = 0
    Dim m_RFC As String = ""
    Dim m_NombreComercial As String = ""
    Dim m_RazonSocial As String = ""
    ''' <summary>
    ''' Created eagerly, so DomicilioFical is not Nothing on a new instance until a caller assigns
    ''' Nothing to it.
    ''' </summary>
    Dim m_DOMICILIO As CLS_DomicilioInfo = New CLS_DomicilioInfo()
    Dim m_Telefono As String = ""

    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property Rfc() As String
        Get
            Return MOD_Funciones.ParseRfcString(m_RFC)
        End Get
        Set(ByVal value As String)
            m_RFC = value
        End Set
    End Property
    Public Property NombreComercial() As String
        Get
            Return m_NombreComercial
        End Get
        Set(ByVal value As String)
            m_NombreComercial = value
        End Set
    End Property
    Public Property RazonSocial() As String
        Get
            Return m_RazonSocial
        End Get
        Set(ByVal value As String)
            m_RazonSocial = value
        End Set
    End Property
    Public Property DomicilioFical() As CLS_DomicilioInfo
        Get
            Return m_DOMICILIO
        End Get
        Set(ByVal value As CLS_DomicilioInfo)
            m_DOMICILIO = value
        End Set
    End Property
    Public Property Telefono() As String
        Get
            Return m_Telefono
        End Get
        Set(ByVal value As String)
            m_Telefono = value
        End Set
    End Property
End Class
