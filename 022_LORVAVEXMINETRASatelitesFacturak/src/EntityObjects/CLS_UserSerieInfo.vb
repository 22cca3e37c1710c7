' Holds one pairing of a user with a Serie value, plus an integer Id. The nested FieldName class
' gives the text name for each property.
Namespace EntityObjects
Public Class CLS_UserSerieInfo

    Private m_ID As Integer
    ''' <summary>
    ''' Both strings start as empty text, so they read as "" and not Nothing until a caller assigns
    ''' them.
    ''' </summary>
    Private m_Usuario As String = ""
    Private m_Serie As String = ""
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property Usuario() As String
        Get
            Return m_Usuario
        End Get
        Set(ByVal value As String)
            m_Usuario = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return m_Serie
        End Get
        Set(ByVal value As String)
            m_Serie = value
        End Set
    End Property
    Public Class FieldName

        ''' <summary>
        ''' Id pairs with num_doc and Usuario pairs with AsignadoAUsuario. Only Serie matches its
        ''' property name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Usuario As String = "AsignadoAUsuario"
        Public Const Serie As String = "Serie"

    End Class

End Class
End Namespace
