' Pairs one user with one Serie value under a numeric key; FieldName holds the column names, which
' do not all match the property names.
Namespace Entities.Zalrevik
    Public Class CLS_UserSerieInfo
        Private m_ID As Integer
        ''' <summary>
        ''' Both strings start as empty strings rather than Nothing, so reading them before
        ''' assignment never yields Nothing.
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

        Class FieldName
            Public Const Id As String = "num_doc"
            ''' <summary>
            ''' Usuario reads from the column AsignadoAUsuario, so mapping by property name would
            ''' miss it.
            ''' </summary>
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Serie As String = "Serie"
        End Class

    End Class
End Namespace
