' Holds the settings for reaching a web service (a user name, a password, a URL and the two values
' wsSing and wsOption) under a key, with FieldName naming each column. The object only stores
' these values; nothing here opens a connection or checks any of them.
Namespace Entities.Zalrevik
    Public Class CLS_gConfiguracionWS_Info
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _UserName As String
        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal Value As String)
                _UserName = Value
            End Set
        End Property

        ''' <summary>
        ''' Password is held as an ordinary string and passed through unchanged; nothing in this
        ''' class transforms it.
        ''' </summary>
        Private _Password As String
        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(ByVal Value As String)
                _Password = Value
            End Set
        End Property

        ''' <summary>
        ''' URL is not parsed or validated here, so a malformed address only shows up in whatever
        ''' uses it.
        ''' </summary>
        Private _URL As String
        Public Property URL() As String
            Get
                Return _URL
            End Get
            Set(ByVal Value As String)
                _URL = Value
            End Set
        End Property

        Private _wsSing As String
        Public Property wsSing() As String
            Get
                Return _wsSing
            End Get
            Set(ByVal Value As String)
                _wsSing = Value
            End Set
        End Property

        Private _wsOption As String
        Public Property wsOption() As String
            Get
                Return _wsOption
            End Get
            Set(ByVal Value As String)
                _wsOption = Value
            End Set
        End Property


        Class FieldName
            ''' <summary>
            ''' As in the other entity classes, the key maps to the column NUM_DOC.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const UserName As String = "UserName"
            Public Const Password As String = "Password"
            Public Const URL As String = "URL"
            Public Const wsSing As String = "wsSing"
            Public Const wsOption As String = "wsOption"
        End Class
    End Class
End Namespace
