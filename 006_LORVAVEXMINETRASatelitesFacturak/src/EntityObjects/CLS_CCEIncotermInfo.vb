' Holds an incoterm code and its description as two unchecked strings. FieldName repeats both
' property names as constants for by-name access.
Namespace EntityObjects
Public Class CLS_CCEIncotermInfo

    Private _Incoterm As String
    Private _Descripcion As String

    Public Property Incoterm() As String
        Get
            Return Me._Incoterm
        End Get
        Set(ByVal value As String)
            Me._Incoterm = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property



    Public Class FieldName

        Public Const Incoterm As String = "Incoterm"
        Public Const Descripcion As String = "Descripcion"


    End Class


End Class
End Namespace
