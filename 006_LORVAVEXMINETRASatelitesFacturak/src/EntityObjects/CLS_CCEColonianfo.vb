' Holds three strings for one colony: its name, postal code and settlement name. Each is a
' property over a private field, with no validation or trimming. The nested FieldName class
' repeats the property names as constants, so name-based mapping can avoid literal strings.
Namespace EntityObjects
Public Class CLS_CCEColonianfo
    Private _Colonia As String
    Private _CodigoPostal As String
    Private _NombreAsentamiento As String

    Public Property Colonia() As String
        Get
            Return _Colonia
        End Get
        Set(ByVal value As String)
            _Colonia = value
        End Set
    End Property

    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(ByVal value As String)
            _CodigoPostal = value
        End Set
    End Property

    Public Property NombreAsentamiento() As String
        Get
            Return _NombreAsentamiento
        End Get
        Set(ByVal value As String)
            _NombreAsentamiento = value
        End Set
    End Property

    ''' <summary>
    ''' Each constant's text is identical to its property name. Renaming one without the other
    ''' breaks any lookup done by name.
    ''' </summary>
    Public Class FieldName
        Public Const Colonia As String = "Colonia"
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const NombreAsentamiento As String = "NombreAsentamiento"

    End Class

End Class
End Namespace
