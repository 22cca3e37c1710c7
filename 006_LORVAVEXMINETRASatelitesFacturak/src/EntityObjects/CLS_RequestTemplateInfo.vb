' Holds one request template: request id, status, type, operation id and name. Each property
' starts from its initializer (0 or an empty string), not Nothing.
Namespace EntityObjects
    Public Class CLS_RequestTemplateInfo

        Private m_idRequest As Integer = 0
        Private m_status As Integer = 0
        Private m_type As String = ""
        Private m_idOperation As Integer = 0
        Private m_name As String = ""

        ''' <summary>
        ''' The value is stored as Integer but exposed as String. Reading converts the number to
        ''' text, and assigning converts the text to Integer, so a non-numeric value fails at
        ''' assignment.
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

        ''' <summary>
        ''' The property name and its field differ (idOperacion against m_idOperation), but both
        ''' refer to the same value.
        ''' </summary>
        Public Property idOperacion() As Integer
            Get
                Return m_idOperation
            End Get
            Set(ByVal value As Integer)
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
