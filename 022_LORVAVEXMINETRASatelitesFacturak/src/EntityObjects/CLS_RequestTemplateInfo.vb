' Holds one request template record (id, status, type, operation id and name) as a plain object
' whose fields start at 0 or an empty string.
Namespace EntityObjects
Public Class CLS_RequestTemplateInfo
    Private m_idRequest As Integer = 0
    Private m_status As Integer = 0
    Private m_type As String = ""
    Private m_idOperation As Int32 = 0
    Private m_name As String = ""

    ''' <summary>
    ''' Exposed as String but stored as Integer: the getter converts the number to text and the
    ''' setter converts the text back, so a non-numeric value raises an InvalidCastException.
    ''' </summary>
    Public Property idRequest() As String
        Get
            Return m_idRequest
        End Get
        Set(ByVal value As String)
            m_idRequest = value
        End Set
    End Property
    Public Property status() As Integer
        Get
            Return m_status
        End Get
        Set(ByVal value As Integer)
            m_status = value
        End Set
    End Property

    Public Property type() As String
        Get
            Return m_type
        End Get
        Set(ByVal value As String)
            m_type = value
        End Set
    End Property

    Public Property idOperacion() As Int32
        Get
            Return m_idOperation
        End Get
        Set(ByVal value As Int32)
            m_idOperation = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property

End Class
End Namespace
