' Carries four text values through plain read-write properties backed by private fields; nothing
' is parsed, trimmed or checked, so unset members read as Nothing. The nested FieldName constants
' repeat each property name as text, giving callers one place to take those names from.
Namespace EntityObjects
Public Class CLS_CFDICodigoPostal2Info

    Private _CodigoPostal As String
    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(ByVal value As String)
            _CodigoPostal = value
        End Set
    End Property

    Private _Estado As String
    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(ByVal value As String)
            _Estado = value
        End Set
    End Property

    Private _Municipio As String
    Public Property Municipio() As String
        Get
            Return _Municipio
        End Get
        Set(ByVal value As String)
            _Municipio = value
        End Set
    End Property

    Private _Localidad As String
    Public Property Localidad() As String
        Get
            Return _Localidad
        End Get
        Set(ByVal value As String)
            _Localidad = value
        End Set
    End Property

    ''' <summary>
    ''' Each constant's text matches its property name exactly, so renaming a property without its
    ''' constant leaves the two out of step.
    ''' </summary>
    Public Class FieldName
        Public Const CodigoPostal = "CodigoPostal"
        Public Const Estado = "Estado"
        Public Const Municipio = "Municipio"
        Public Const Localidad = "Localidad"
    End Class

End Class
End Namespace
