''' <summary>
''' Holds one folio authorization record: an id, an approval number and year, a first and last
''' folio, a serial key and a folio XML string. It has plain get/set properties and a constructor
''' that zeroes the numbers and empties the strings.
''' </summary>
Public Class CLS_FoliosInfo

#Region " Class Member Declarations "
    Private m_ID As Integer
    Private m_ApprovalNumber As Integer
    Private m_ApprovalYear As Integer
    ''' <summary>
    ''' The folio bounds are Long rather than Integer, so values above 2,147,483,647 fit. Nothing in
    ''' this class checks FirstFolio against LastFolio.
    ''' </summary>
    Private m_FirstFolio As Long
    Private m_LastFolio As Long
    Private m_SerialKey As String
    ''' <summary>
    ''' Keeps XML as an unparsed string, starting empty rather than Nothing.
    ''' </summary>
    Private m_XmlFolios As String
#End Region

#Region " Class Property Declarations "
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Public Property ApprovalNumber() As Integer
        Get
            Return m_ApprovalNumber
        End Get
        Set(ByVal Value As Integer)
            m_ApprovalNumber = Value
        End Set
    End Property
    Public Property ApprovalYear() As Integer
        Get
            Return m_ApprovalYear
        End Get
        Set(ByVal Value As Integer)
            m_ApprovalYear = Value
        End Set
    End Property
    Public Property FirstFolio() As Long
        Get
            Return m_FirstFolio
        End Get
        Set(ByVal Value As Long)
            m_FirstFolio = Value
        End Set
    End Property
    Public Property LastFolio() As Long
        Get
            Return m_LastFolio
        End Get
        Set(ByVal Value As Long)
            m_LastFolio = Value
        End Set
    End Property
    Public Property SerialKey() As String
        Get
            Return m_SerialKey
        End Get
        Set(ByVal Value As String)
            m_SerialKey = Value
        End Set
    End Property
    Public Property XmlFolios() As String
        Get
            Return m_XmlFolios
        End Get
        Set(ByVal Value As String)
            m_XmlFolios = Value
        End Set
    End Property
#End Region

#Region " Constructors "
    '-------------------------------------------------------------------------------
    Public Sub New()
        ' After construction every numeric field is 0 and both strings are empty; the setters
        ' later store values exactly as given.
        m_ID = 0
        m_ApprovalNumber = 0
        m_ApprovalYear = 0
        m_FirstFolio = 0
        m_LastFolio = 0
        m_SerialKey = ""
        m_XmlFolios = ""
    End Sub
#End Region

End Class
