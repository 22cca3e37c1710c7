' Holds one pairing of a Usuario with a Serie, plus an Id, as plain get/set properties with no
' checks. The nested FieldName class gives the name string each property is paired with.
Namespace EntityObjects
    Public Class CLS_UserSerieInfo
        Private m_ID As Integer
        ''' <summary>
        ''' Both string fields start as "", so on a new instance the properties read empty rather
        ''' than Nothing until they are assigned.
        ''' </summary>
        Private m_Usuario As String = ""
        Private m_Serie As String = ""

        Public Property Id As Integer
            Get
                Return m_ID
            End Get
            Set(value As Integer)
                m_ID = value
            End Set
        End Property
        Public Property Usuario As String
            Get
                Return m_Usuario
            End Get
            Set(value As String)
                m_Usuario = value
            End Set
        End Property
        Public Property Serie As String
            Get
                Return m_Serie
            End Get
            Set(value As String)
                m_Serie = value
            End Set
        End Property
        Public Sub New()

        End Sub
        Public Class FieldName
            Public Const Id As String = "num_doc"
            ''' <summary>
            ''' Usuario is paired with AsignadoAUsuario, not with its own property name.
            ''' </summary>
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Serie As String = "Serie"
        End Class
    End Class
End Namespace
