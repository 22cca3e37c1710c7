' Holds one contact record tied to a client: Id, ClientId, the IsActive and IsWhoDecides flags,
' address fields, phone, fax and email data, and UserName and Password. Each property only reads
' and writes its private backing field, with no validation or conversion. Properties declared
' without a modifier are Public by default in a VB class. The nested FieldName constants give the
' key string for each property.
Namespace EntityObjects
Public Class CLS_EndUserSuppliersInfo
    Public Class FieldName

        ''' <summary>
        ''' This is the only key that differs from its property name: Id maps to lowercase num_doc.
        ''' Every other constant equals the name of its property.
        ''' </summary>
        Public Const Id As String = "num_doc"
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

#Region "Atributes"

    ''' <summary>
    ''' Integer and Boolean fields start at 0 and False. Every string field except m_UserName starts
    ''' as an empty string, so those getters never return Nothing on a new object.
    ''' </summary>
    Private m_Id As Integer
    Private m_ClientId As Integer
    Private m_IsActive As Boolean
    Private m_IsWhoDecides As Boolean
    Private m_City As String = ""
    Private m_District As String = ""
    Private m_Email As String = ""
    ''' <summary>
    ''' Extension is an Integer while FaxExtension is a String, so only digits fit in the phone
    ''' extension, but the fax extension accepts any text.
    ''' </summary>
    Private m_Extension As Integer
    Private m_Fax As String = ""
    Private m_FaxExtension As String = ""
    Private m_Name As String = ""
    Private m_Password As String = ""
    Private m_Position As String = ""
    Private m_PostCode As String = ""
    Private m_StateId As Integer
    Private m_Street As String = ""
    Private m_Telephone As String = ""
    Private m_Telephone2 As String = ""
    ''' <summary>
    ''' Has no initializer, so this field alone among the strings starts as Nothing.
    ''' </summary>
    Private m_UserName As String

#End Region

#Region "Properties"

    ''' <summary>
    ''' Id has no uniqueness or range check here; 0 is what a freshly built object reports.
    ''' </summary>
    Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
        End Set
    End Property

    Property ClientId() As Integer
        Get
            Return Me.m_ClientId
        End Get
        Set(ByVal value As Integer)
            Me.m_ClientId = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, so a new object reads as inactive until a caller sets it.
    ''' </summary>
    Property IsActive() As Boolean
        Get
            Return Me.m_IsActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsActive = value
        End Set
    End Property

    ''' <summary>
    ''' Also defaults to False on a new object.
    ''' </summary>
    Property IsWhoDecides() As Boolean
        Get
            Return Me.m_IsWhoDecides
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsWhoDecides = value
        End Set
    End Property

    Property City() As String
        Get
            Return Me.m_City
        End Get
        Set(ByVal value As String)
            Me.m_City = value
        End Set
    End Property

    Property District() As String
        Get
            Return Me.m_District
        End Get
        Set(ByVal value As String)
            Me.m_District = value
        End Set
    End Property

    Property Email() As String
        Get
            Return Me.m_Email
        End Get
        Set(ByVal value As String)
            Me.m_Email = value
        End Set
    End Property

    Property Extension() As Integer
        Get
            Return Me.m_Extension
        End Get
        Set(ByVal value As Integer)
            Me.m_Extension = value
        End Set
    End Property

    Property Fax() As String
        Get
            Return Me.m_Fax
        End Get
        Set(ByVal value As String)
            Me.m_Fax = value
        End Set
    End Property

    Property FaxExtension() As String
        Get
            Return Me.m_FaxExtension
        End Get
        Set(ByVal value As String)
            Me.m_FaxExtension = value
        End Set
    End Property

    Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as assigned; nothing in this class transforms the value.
    ''' </summary>
    Property Password() As String
        Get
            Return Me.m_Password
        End Get
        Set(ByVal value As String)
            Me.m_Password = value
        End Set
    End Property

    Property Position() As String
        Get
            Return Me.m_Position
        End Get
        Set(ByVal value As String)
            Me.m_Position = value
        End Set
    End Property

    Property PostCode() As String
        Get
            Return Me.m_PostCode
        End Get
        Set(ByVal value As String)
            Me.m_PostCode = value
        End Set
    End Property

    ''' <summary>
    ''' StateId is a numeric identifier, while City and District are stored as free text.
    ''' </summary>
    Property StateId() As Integer
        Get
            Return Me.m_StateId
        End Get
        Set(ByVal value As Integer)
            Me.m_StateId = value
        End Set
    End Property

    Property Street() As String
        Get
            Return Me.m_Street
        End Get
        Set(ByVal value As String)
            Me.m_Street = value
        End Set
    End Property

    Property Telephone() As String
        Get
            Return Me.m_Telephone
        End Get
        Set(ByVal value As String)
            Me.m_Telephone = value
        End Set
    End Property

    Property Telephone2() As String
        Get
            Return Me.m_Telephone2
        End Get
        Set(ByVal value As String)
            Me.m_Telephone2 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a new object because m_UserName has no initializer. Callers that
    ''' concatenate, trim or compare it must allow for null.
    ''' </summary>
    Property UserName() As String
        Get
            Return Me.m_UserName
        End Get
        Set(ByVal value As String)
            Me.m_UserName = value
        End Set
    End Property

#End Region

End Class
End Namespace
