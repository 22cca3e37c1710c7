''' <summary>
''' Holds the settings of one invoice series as a mutable data object: issuer RFC, operation type,
''' series text, approval number and year, a folio range with the next folio, an active flag, a
''' serial key, a list of folio entries, and flags for stamping and skipping invoices. Most numeric
''' fields start at zero and most strings start as empty text. Setters store values as given with no
''' range checks, so keeping FirstFolio, NextFolio and LastFolio consistent is left to callers.
''' </summary>
Public Class CLS_SerieInfo
    Private m_ID As Integer = 0
    Private m_RFC As String = ""
    ''' <summary>
    ''' Kept as the enum's underlying Integer. CDbl(0) converts back to 0, so a new instance reports
    ''' TypeCFD value 0 until OperationType is set.
    ''' </summary>
    Private m_OperationType As Integer = CDbl(0)
    Private m_Serie As String = ""
    Private m_ApprovalNumber As Integer = CDbl(0)
    Private m_ApprovalYear As Integer = CDbl(0)

    ''' <summary>
    ''' The folio counters are Long and start at 0. Nothing in this class keeps NextFolio between
    ''' FirstFolio and LastFolio.
    ''' </summary>
    Private m_FirstFolio As Long = CDbl(0)
    Private m_LastFolio As Long = CDbl(0)
    Private m_NextFolio As Long = CDbl(0)
    ''' <summary>
    ''' A new series starts active.
    ''' </summary>
    Private m_Active As Boolean = True
    Private m_SerialKey As String = ""

    ''' <summary>
    ''' Created empty so that Folios is not Nothing on a new instance.
    ''' </summary>
    Private m_FOLIOS As New List(Of CLS_FoliosInfo)
    Private m_BookId As Integer = 0
    Private m_TimbraFactura As String = ""
    Private m_OmitirFactura As Boolean = False
    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Public Property Rfc As String
        Get
            ' Each read passes the stored text through ParseRfcString, but the setter stores it
            ' unchanged. A read can therefore differ from the value written, while m_RFC keeps the
            ' raw text.
            Return ParseRfcString(m_RFC)
        End Get
        Set(ByVal Value As String)
            m_RFC = Value
        End Set
    End Property
    Public Property OperationType As TypeCFD
        Get
            ' CType does not check that the stored Integer is a defined TypeCFD member, so any
            ' number set earlier comes back as that enum value.
            Return CType(m_OperationType, TypeCFD)
        End Get
        Set(ByVal Value As TypeCFD)
            m_OperationType = CInt(Value)
        End Set
    End Property
    Public Property Serie As String
        Get
            Return m_Serie
        End Get
        Set(ByVal Value As String)
            m_Serie = Value
        End Set
    End Property
    Public Property ApprovalNumber As Integer
        Get
            Return m_ApprovalNumber
        End Get
        Set(ByVal Value As Integer)
            m_ApprovalNumber = Value
        End Set
    End Property
    Public Property ApprovalYear As Integer
        Get
            Return m_ApprovalYear
        End Get
        Set(ByVal Value As Integer)
            m_ApprovalYear = Value
        End Set
    End Property
    Public Property FirstFolio As Long
        Get
            Return m_FirstFolio
        End Get
        Set(ByVal Value As Long)
            m_FirstFolio = Value
        End Set
    End Property
    Public Property LastFolio As Long
        Get
            Return m_LastFolio
        End Get
        Set(ByVal Value As Long)
            m_LastFolio = Value
        End Set
    End Property
    Public Property NextFolio As Long
        Get
            Return m_NextFolio
        End Get
        Set(ByVal Value As Long)
            m_NextFolio = Value
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal Value As Boolean)
            m_Active = Value
        End Set
    End Property
    Public Property Folios As List(Of CLS_FoliosInfo)
        Get
            ' Returns the live list, so callers that add or remove entries change this instance.
            ' The setter replaces the whole reference and accepts Nothing.
            Return m_FOLIOS
        End Get
        Set(ByVal Value As List(Of CLS_FoliosInfo))
            m_FOLIOS = Value
        End Set
    End Property

    Public Property SerialKey As String
        Get
            Return m_SerialKey
        End Get
        Set(ByVal Value As String)
            m_SerialKey = Value
        End Set
    End Property

    Public Property XmlFolios As String
        Get
            Return m_XmlFolios
        End Get
        Set(ByVal Value As String)
            m_XmlFolios = Value
        End Set
    End Property
    Public Property BookId As Integer
        Get
            Return m_BookId
        End Get
        Set(ByVal Value As Integer)
            m_BookId = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other string fields this one has no initialiser, so XmlFolios returns Nothing
    ''' until it is set.
    ''' </summary>
    Private m_XmlFolios As String
    Public Property TimbraFactura As String
        Get
            Return m_TimbraFactura
        End Get
        Set(ByVal Value As String)
            m_TimbraFactura = Value
        End Set
    End Property
    Public Property OmitirFactura As Boolean
        Get
            Return m_OmitirFactura
        End Get
        Set(ByVal Value As Boolean)
            m_OmitirFactura = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented, so it defaults to False and has no explicit backing field.
    ''' </summary>
    Public Property IsRetencion As Boolean
End Class
