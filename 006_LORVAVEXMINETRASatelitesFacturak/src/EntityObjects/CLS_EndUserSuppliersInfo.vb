Namespace EntityObjects
''' -----------------------------------------------------------------------------
''' Project	 : eFacturas
''' Class	 : EntityObjects.CLS_EndUserSuppliersInfo
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Mantiene la información relativa a la clase CLS_EndUserSuppliers
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CLS_EndUserSuppliersInfo
    ''' <summary>
    ''' Obtiene o establece el identificador.
    ''' </summary>
    ''' <value>Identificador del objeto.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property
    ''' <summary>
    ''' Id, ClientId, Extension and StateId are Integers and read 0 until assigned.
    ''' </summary>
    Private m_Id As Integer

    ''' <summary>
    ''' Obtiene o establece el campo ClientId.
    ''' </summary>
    ''' <value>Cliente del proveedor.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property ClientId() As Integer
        Get
            Return m_ClientId
        End Get
        Set(ByVal value As Integer)
            m_ClientId = value
        End Set
    End Property
    ''' <summary>
    ''' ClientId links this contact to a client by number only; nothing here checks that the client
    ''' exists.
    ''' </summary>
    Private m_ClientId As Integer

    ''' <summary>
    ''' Obtiene o establece el campo IsActive.
    ''' </summary>
    ''' <value>Si está activo.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property
    ''' <summary>
    ''' IsActive and IsWhoDecides default to False on a new object.
    ''' </summary>
    Private m_IsActive As Boolean

    ''' <summary>
    ''' Obtiene o establece el campo IsWhoDecides.
    ''' </summary>
    ''' <value>Si es tomador de decisiones.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property IsWhoDecides() As Boolean
        Get
            Return m_IsWhoDecides
        End Get
        Set(ByVal value As Boolean)
            m_IsWhoDecides = value
        End Set
    End Property
    ''' <summary>
    ''' IsWhoDecides is independent of IsActive, so an inactive contact can still carry this flag.
    ''' </summary>
    Private m_IsWhoDecides As Boolean

    ''' <summary>
    ''' Obtiene o establece el campo City.
    ''' </summary>
    ''' <value>Ciudad.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property City() As String
        Get
            Return m_City
        End Get
        Set(ByVal value As String)
            m_City = value
        End Set
    End Property
    ''' <summary>
    ''' The string fields start as an empty string, so a new object reads as blank rather than
    ''' Nothing. The setters accept Nothing without a check, so this holds only until a caller
    ''' assigns it.
    ''' </summary>
    Private m_City As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo District.
    ''' </summary>
    ''' <value>Distrito.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property District() As String
        Get
            Return m_District
        End Get
        Set(ByVal value As String)
            m_District = value
        End Set
    End Property
    Private m_District As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Email.
    ''' </summary>
    ''' <value>Correo electrónico.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal value As String)
            m_Email = value
        End Set
    End Property
    Private m_Email As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Extension.
    ''' </summary>
    ''' <value>Extensión.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Extension() As Integer
        Get
            Return m_Extension
        End Get
        Set(ByVal value As Integer)
            m_Extension = value
        End Set
    End Property
    ''' <summary>
    ''' Extension is an Integer while FaxExtension is a String. Leading zeros or non-digit text fit
    ''' only the fax one, and an unset telephone extension reads as 0.
    ''' </summary>
    Private m_Extension As Integer

    ''' <summary>
    ''' Obtiene o establece el campo Fax.
    ''' </summary>
    ''' <value>Fax.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Fax() As String
        Get
            Return m_Fax
        End Get
        Set(ByVal value As String)
            m_Fax = value
        End Set
    End Property
    ''' <summary>
    ''' Fax and telephone numbers are free text, so any formatting characters are kept as entered.
    ''' </summary>
    Private m_Fax As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo FaxExtension.
    ''' </summary>
    ''' <value>Extensión del Fax.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property FaxExtension() As String
        Get
            Return m_FaxExtension
        End Get
        Set(ByVal value As String)
            m_FaxExtension = value
        End Set
    End Property
    Private m_FaxExtension As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Name.
    ''' </summary>
    ''' <value>Nombre.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property
    Private m_Name As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Password.
    ''' </summary>
    ''' <value>Password.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property
    ''' <summary>
    ''' The password is kept exactly as assigned; nothing in this class transforms it.
    ''' </summary>
    Private m_Password As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Position.
    ''' </summary>
    ''' <value>Posición.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Position() As String
        Get
            Return m_Position
        End Get
        Set(ByVal value As String)
            m_Position = value
        End Set
    End Property
    Private m_Position As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo PostCode.
    ''' </summary>
    ''' <value>Código Postal.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property PostCode() As String
        Get
            Return m_PostCode
        End Get
        Set(ByVal value As String)
            m_PostCode = value
        End Set
    End Property
    ''' <summary>
    ''' PostCode is a String, so leading zeros are kept.
    ''' </summary>
    Private m_PostCode As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo StateId.
    ''' </summary>
    ''' <value>Estado.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property StateId() As Integer
        Get
            Return m_StateId
        End Get
        Set(ByVal value As Integer)
            m_StateId = value
        End Set
    End Property
    ''' <summary>
    ''' StateId holds a number, not a state name, and 0 is also what an unassigned object reads.
    ''' </summary>
    Private m_StateId As Integer

    ''' <summary>
    ''' Obtiene o establece el campo Street.
    ''' </summary>
    ''' <value>Calle.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Street() As String
        Get
            Return m_Street
        End Get
        Set(ByVal value As String)
            m_Street = value
        End Set
    End Property
    Private m_Street As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Telephone.
    ''' </summary>
    ''' <value>Teléfono.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Telephone() As String
        Get
            Return m_Telephone
        End Get
        Set(ByVal value As String)
            m_Telephone = value
        End Set
    End Property
    Private m_Telephone As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo Telephone2.
    ''' </summary>
    ''' <value>Teléfono 2.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Telephone2() As String
        Get
            Return m_Telephone2
        End Get
        Set(ByVal value As String)
            m_Telephone2 = value
        End Set
    End Property
    Private m_Telephone2 As String = ""

    ''' <summary>
    ''' Obtiene o establece el campo UserName.
    ''' </summary>
    ''' <value>Nombre de usuario.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other strings, UserName has no initial value and is Nothing until set.
    ''' </summary>
    Private m_UserName As String

    ''' -----------------------------------------------------------------------------
    ''' Class	 : CLS_EndUserSuppliersInfo
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clase donde se guarda como string el nombre de cada campo.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Class FieldName

        ''' <summary>
        ''' The Id field name is lower-case num_doc, while CLS_ConfiguracionPacInfo uses NUM_DOC.
        ''' Keep each spelling as it stands, since a case-sensitive lookup would miss the other.
        ''' </summary>
        Public Const Id As String = "num_doc"
        ''' <summary>
        ''' The remaining values equal their property names; keep both in step when renaming either.
        ''' </summary>
        Public Const ClientId As String = "ClientId"
        Public Const IsActive As String = "IsActive"
        Public Const IsWhoDecides As String = "IsWhoDecides"
        Public Const City As String = "City"
        Public Const District As String = "District"
        Public Const Email As String = "Email"
        Public Const Extension As String = "Extension"
        Public Const Fax As String = "Fax"
        Public Const FaxExtension As String = "FaxExtension"
        Public Const Name As String = "Name"
        Public Const Password As String = "Password"
        Public Const Position As String = "Position"
        Public Const PostCode As String = "PostCode"
        Public Const StateId As String = "StateId"
        Public Const Street As String = "Street"
        Public Const Telephone As String = "Telephone"
        Public Const Telephone2 As String = "Telephone2"
        Public Const UserName As String = "UserName"

    End Class

End Class
End Namespace
