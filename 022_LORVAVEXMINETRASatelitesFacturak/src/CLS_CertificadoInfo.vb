''' <summary>
''' Holds one certificate record as a plain property bag: identity and validity fields, paths and
''' passwords for a key and a certificate, their raw bytes, a PFX payload with its own password, and
''' the path of a result key file. Every property reads or writes its backing field with no checks,
''' so callers must keep the paths and the byte arrays consistent with each other. The nested
''' FieldName class supplies the external field names used to map these properties, and it has no
''' entry for KeyFile or CetificateFile.
''' </summary>
Public Class CLS_CertificadoInfo

    Private m_ID As Integer = 0
    Private m_SerialNumber As String = ""
    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, so an unset validity range reads as
    ''' Date.MinValue rather than as null, and checks for "not set" must compare against that value.
    ''' </summary>
    Private m_ValidFrom As Date = Nothing
    Private m_ValidTo As Date = Nothing
    Private m_Active As Boolean = True
    Private m_Data As String = ""
    Private m_KeyFile As String = ""
    Private m_CetificateFile As String = ""
    Private m_Password As String = ""
    ''' <summary>
    ''' Evaluated once per instance at construction, so the default follows the working directory at
    ''' that moment. For example, a working directory of C:\App gives C:\App\keyconf.fkey, and a
    ''' later change of directory does not move it.
    ''' </summary>
    Private m_ResultFile As String = String.Format("{0}\keyconf.fkey", System.Environment.CurrentDirectory)
    Private m_PfxFile As Byte() = Nothing
    Private m_PfxPassword As String = ""
    ''' <summary>
    ''' Has no initializer, like m_CetificateFileBytes, so both read Nothing until they are
    ''' assigned; check for Nothing before reading Length.
    ''' </summary>
    Private m_KeyFileBytes As Byte()
    Private m_CetificateFileBytes As Byte()
    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property SerialNumber As String
        Get
            Return m_SerialNumber
        End Get
        Set(ByVal value As String)
            m_SerialNumber = value
        End Set
    End Property
    Public Property ValidFrom As Date
        Get
            Return m_ValidFrom
        End Get
        Set(ByVal value As Date)
            m_ValidFrom = value
        End Set
    End Property

    Public Property ValidTo As Date
        Get
            Return m_ValidTo
        End Get
        Set(ByVal value As Date)
            m_ValidTo = value
        End Set
    End Property


    Public Property Active As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal value As Boolean)
            m_Active = value
        End Set
    End Property
    Public Property Data As String
        Get
            Return m_Data
        End Get
        Set(ByVal value As String)
            m_Data = value
        End Set
    End Property

    Public Property KeyFile As String
        Get
            Return m_KeyFile
        End Get
        Set(ByVal value As String)
            m_KeyFile = value
        End Set
    End Property
    Public Property CetificateFile As String
        Get
            Return m_CetificateFile
        End Get
        Set(ByVal value As String)
            m_CetificateFile = value
        End Set
    End Property
    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property
    Public Property ResultKeyFile As String
        Get
            Return m_ResultFile
        End Get
        Set(ByVal value As String)
            m_ResultFile = value
        End Set
    End Property
    Public Property PfxFile As Byte()
        Get
            Return m_PfxFile
        End Get
        Set(ByVal value As Byte())
            m_PfxFile = value
        End Set
    End Property
    Public Property PfxPassword As String
        Get
            Return m_PfxPassword
        End Get
        Set(ByVal value As String)
            m_PfxPassword = value
        End Set
    End Property

    Public Property KeyFileBytes As Byte()
        Get
            Return m_KeyFileBytes
        End Get
        Set(value As Byte())
            m_KeyFileBytes = value
        End Set
    End Property

    Public Property CetificateFileBytes As Byte()
        Get
            Return m_CetificateFileBytes
        End Get
        Set(value As Byte())
            m_CetificateFileBytes = value
        End Set
    End Property

    ''' <summary>
    ''' Each new instance starts at 1024 unless a caller overrides it.
    ''' </summary>
    Public Property PrivateKeyLength As Integer = 1024

    ''' <summary>
    ''' Maps properties to storage field names that do not always match the property names: Id maps
    ''' to num_doc and ResultKeyFile to KeyConfigFile, so lookups must use these constants.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const SerialNumber As String = "SerialNumber"
        Public Const ValidFrom As String = "ValidFrom"
        Public Const ValidTo As String = "ValidTo"
        Public Const Active As String = "Active"
        Public Const Data As String = "Data"
        Public Const ResultKeyFile As String = "KeyConfigFile"
        Public Const PfxFile As String = "PfxFile"
        Public Const PfxPassword As String = "PfxPassword"
        Public Const Password As String = "Password"
        Public Const KeyFileBytes As String = "KeyFileBytes"
        Public Const CetificateFileBytes As String = "CetificateFileBytes"
        Public Const PrivateKeyLength As String = "PrivateKeyLength"
    End Class
End Class
