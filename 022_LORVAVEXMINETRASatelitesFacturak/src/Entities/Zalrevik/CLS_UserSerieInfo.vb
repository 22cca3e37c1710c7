' Links a user to a series, with an integer Id. FieldName maps Id to num_doc and Usuario to
' AsignadoAUsuario, while Serie keeps its own name. The properties simply read and write private
' backing fields.
Namespace Entities.Zalrevik
    Public Class CLS_UserSerieInfo

        Public Class FieldName
            ''' <summary>
            ''' Lowercase here, unlike the uppercase NUM_DOC used by the other entities.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Serie As String = "Serie"
        End Class

        Private m_ID As Int32
        ''' <summary>
        ''' Strings start as "", so Usuario and Serie read as "" and not Nothing unless Nothing is
        ''' assigned later.
        ''' </summary>
        Private m_Usuario As String = ""
        Private m_Serie As String = ""

        Public Property Id() As Int32
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Int32)
                m_ID = Value
            End Set
        End Property

        Public Property Usuario() As String
            Get
                Return m_Usuario
            End Get
            Set(ByVal Value As String)
                m_Usuario = Value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return m_Serie
            End Get
            Set(ByVal Value As String)
                m_Serie = Value
            End Set
        End Property

    End Class

End Namespace
