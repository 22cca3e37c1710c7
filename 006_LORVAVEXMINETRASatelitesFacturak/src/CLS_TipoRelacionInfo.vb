''' <summary>
''' Holds one relation type with an id, a code, a description and a note. FindBy matches on Code
''' alone, so two entries with the same code match whatever their other fields hold. FieldName maps
''' each property to its column name and maps Id to NUM_DOC.
''' </summary>
Public Class CLS_TipoRelacionInfo

    Private _Id As Integer
    Private _Code As String
    Private _Description As String
    Private _Note As String

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal Value As String)
            _Code = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Note() As String
        Get
            Return _Note
        End Get
        Set(ByVal Value As String)
            _Note = Value
        End Set
    End Property

    ''' <summary>
    ''' Description and Note are ignored here. A Nothing argument throws, because its Code is read.
    ''' </summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoRelacionInfo) As Boolean
        Return (TipoInfo.Code = Code)
    End Function

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Code"
        Public Const Description As String = "Description"
        Public Const Note As String = "Note"
    End Class
End Class
