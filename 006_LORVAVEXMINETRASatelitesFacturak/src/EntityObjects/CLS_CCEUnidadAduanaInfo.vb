' Holds a customs unit code and its description as two unvalidated string properties. FieldName
' gives their names as constants for by-name access.
Namespace EntityObjects
Public Class CLS_CCEUnidadAduanaInfo

    Private _UnidadAduana As String
    Private _Descripcion As String

    Public Property UnidadAduana() As String
        Get
            Return Me._UnidadAduana
        End Get
        Set(ByVal value As String)
            Me._UnidadAduana = value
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

        Public Const UnidadAduana As String = "UnidadAduana"
        Public Const Descripcion As String = "Descripcion"

    End Class


End Class
End Namespace
