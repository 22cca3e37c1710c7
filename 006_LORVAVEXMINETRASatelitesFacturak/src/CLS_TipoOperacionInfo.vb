''' <summary>
''' Holds one operation type: its id, its description and a CFD type stored as Double. FindBy tells
''' whether another instance has the same TypeDescription, so it can serve as a match predicate.
''' FieldName gives the column name behind each property and maps Id to NUM_DOC.
''' </summary>
Public Class CLS_TipoOperacionInfo
    Private _Id As Integer
    Private _TypeDescription As String
    Private _CFDType As Double


    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property TypeDescription() As String
        Get
            Return _TypeDescription
        End Get
        Set(ByVal Value As String)
            _TypeDescription = Value
        End Set
    End Property

    Public Property CFDType() As Double
        Get
            Return _CFDType
        End Get
        Set(ByVal Value As Double)
            _CFDType = Value
        End Set
    End Property


    ''' <summary>
    ''' Only TypeDescription is compared; Id and CFDType play no part. A Nothing argument throws.
    ''' </summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoOperacionInfo) As Boolean
        Return (TipoInfo.TypeDescription = TypeDescription)
    End Function

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const TypeDescription As String = "TypeDescription"
        Public Const CFDType As String = "CFDType"
    End Class
End Class
