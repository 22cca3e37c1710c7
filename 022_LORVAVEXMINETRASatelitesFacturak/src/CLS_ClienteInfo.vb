''' <summary>
''' Carries one customer's invoicing data: identifiers, RFC, names, the CFDI receiver attributes
''' (tax regime, UsoCFDI, foreign tax id and residence), contact details and a nested fiscal address
''' object. Most properties are plain field accessors. Rfc is passed through
''' MOD_Funciones.ParseRfcString on each read, and DomicilioFiscalReceptor derives the postal code
''' from the address. The nested FieldName class holds the external field names, including those for
''' address parts that live on the CLS_DomicilioInfo rather than on this class.
''' </summary>
Public Class CLS_ClienteInfo
    Dim m_ID As Integer = 0
    Dim m_clave As String = ""
    Dim m_rfc As String = ""
    Dim m_nombreComercial As String = ""
    Dim m_razonSocial As String = ""
    Dim m_regimenFiscalReceptor As String = ""
    ''' <summary>
    ''' Created eagerly, so DomicilioFical is not Nothing on a new instance. A caller can still
    ''' assign Nothing, which DomicilioFiscalReceptor handles by returning an empty string.
    ''' </summary>
    Dim m_DOMICILIO As CLS_DomicilioInfo = New CLS_DomicilioInfo()
    Dim m_telefono1 As String = ""
    Dim m_telefono2 As String = ""
    Dim m_email As String = ""
    Dim m_web As String = ""
    ''' <summary>
    ''' This field, m_Pais and m_UsoCFDI have no initializer, so they read Nothing rather than an
    ''' empty string until assigned. String concatenation accepts Nothing, but calling an instance
    ''' method such as Trim on the returned value would throw.
    ''' </summary>
    Dim _Observaciones As String
    Dim m_claveProveedor As String = ""
    Dim m_control As String = ""
    ''' <summary>
    ''' Defaults to one copy per invoice.
    ''' </summary>
    Dim m_copias As Integer = 1
    Dim m_CveCtaContable As String = ""
    Dim m_Pais As String
    Dim m_UsoCFDI As String

    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property ClaveCliente() As String
        Get
            Return m_clave
        End Get
        Set(ByVal value As String)
            m_clave = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the raw value, and the getter returns it through
    ''' MOD_Funciones.ParseRfcString on every read. A value read back can therefore differ from the
    ''' one written, and the raw text is only reachable through the field.
    ''' </summary>
    Public Property Rfc() As String
        Get
            Return MOD_Funciones.ParseRfcString(m_rfc)
        End Get
        Set(ByVal value As String)
            m_rfc = value
        End Set
    End Property
    Public Property NombreComercial() As String
        Get
            Return m_nombreComercial
        End Get
        Set(ByVal value As String)
            m_nombreComercial = value
        End Set
    End Property
    Public Property RazonSocial() As String
        Get
            Return m_razonSocial
        End Get
        Set(ByVal value As String)
            m_razonSocial = value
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
    ''' <summary>The receiver's tax domicile as CFDI 4.0 names it: the postal code of its fiscal address.</summary>
    Public ReadOnly Property DomicilioFiscalReceptor() As String
        Get
            Return If(m_DOMICILIO Is Nothing, "", m_DOMICILIO.CodigoPostal)
        End Get
    End Property
    Public Property RegimenFiscalReceptor() As String
        Get
            Return m_regimenFiscalReceptor
        End Get
        Set(ByVal value As String)
            m_regimenFiscalReceptor = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_telefono1, while Fax is backed by m_telefono2; these two phone slots are exposed
    ''' under these names.
    ''' </summary>
    Public Property Telefono() As String
        Get
            Return m_telefono1
        End Get
        Set(ByVal value As String)
            m_telefono1 = value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return m_telefono2
        End Get
        Set(ByVal value As String)
            m_telefono2 = value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return m_email
        End Get
        Set(ByVal value As String)
            m_email = value
        End Set
    End Property
    Public Property Web() As String
        Get
            Return m_web
        End Get
        Set(ByVal value As String)
            m_web = value
        End Set
    End Property
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property
    Public Property ControlInterno As String
        Get
            Return m_control
        End Get
        Set(ByVal value As String)
            m_control = value
        End Set
    End Property
    Public Property CopiasFactura As Integer
        Get
            Return m_copias
        End Get
        Set(ByVal value As Integer)
            m_copias = value
        End Set
    End Property

    Public Property ClaveProveedor As String
        Get
            Return m_claveProveedor
        End Get
        Set(ByVal value As String)
            m_claveProveedor = value
        End Set
    End Property
    Public Property CveCtaContable As String
        Get
            Return m_CveCtaContable
        End Get
        Set(ByVal value As String)
            m_CveCtaContable = value
        End Set
    End Property

    Public Property Pais As String
        Get
            Return m_Pais
        End Get
        Set(ByVal value As String)
            m_Pais = value
        End Set
    End Property

    Public Property UsoCFDI As String
        Get
            Return m_UsoCFDI
        End Get
        Set(ByVal value As String)
            m_UsoCFDI = value
        End Set
    End Property
    ''' <summary>
    ''' These auto-properties default to empty strings, unlike Pais and UsoCFDI, whose fields start
    ''' as Nothing.
    ''' </summary>
    Public Property NumRegIdTrib As String = ""
    Public Property ResidenciaFiscal As String = ""

    ''' <summary>
    ''' Field names for mapping, some of which differ from the property names: ControlInterno maps
    ''' to RefCliente and CopiasFactura maps to NumCopias. Address constants such as Calle, Colonia
    ''' and CodigoPostal have no matching property here; those values belong to the
    ''' CLS_DomicilioInfo held in DomicilioFical.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Clave As String = "num_doc"
        Public Const Rfc As String = "RFC"
        Public Const NombreComercial As String = "nombrecomercial"
        Public Const RazonSocial As String = "razonsocial"
        Public Const RegimenFiscalReceptor As String = "RegimenFiscalReceptor"
        Public Const Calle As String = "CALLE"
        Public Const NoExterior As String = "NOEXTERIOR"
        Public Const NoInterior As String = "NOINTERIOR"
        Public Const Referencia As String = "REFERENCIA"
        Public Const Colonia As String = "COLONIA"
        Public Const Localidad As String = "LOCALIDAD"
        Public Const Municipio As String = "MUNICIPIO"
        Public Const Estado As String = "ESTADO"
        Public Const Pais As String = "PAIS"
        Public Const UsoCFDI As String = "UsoCFDI"
        Public Const CodigoPostal As String = "CODIGOPOSTAL"
        Public Const Telefono As String = "TELEFONO"
        Public Const Fax As String = "fax"
        Public Const Email As String = "email"
        Public Const Web As String = "web"
        Public Const Observaciones As String = "Observaciones"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const ControlInterno As String = "RefCliente"
        Public Const CopiasFactura As String = "NumCopias"
        Public Const CveCtaContable As String = "CveCtaContable"
        Public Const NumRegIdTrib As String = "NumRegIdTrib"
        Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
    End Class
End Class
