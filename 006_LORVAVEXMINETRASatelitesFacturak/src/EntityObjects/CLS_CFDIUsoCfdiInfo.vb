' Holds four text values behind read-write properties over private fields; the accessors only
' store and return, so unset members read as Nothing. FieldName provides one constant per
' property, with the property's own name as its text.
Namespace EntityObjects
Public Class CLS_CFDIUsoCfdiInfo

    Private _Clave As String
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    ''' <summary>
    ''' Fisica and Moral are Strings, not Booleans, so any text is kept and no flag logic happens in
    ''' this class.
    ''' </summary>
    Private _Fisica As String
    Public Property Fisica() As String
        Get
            Return _Fisica
        End Get
        Set(ByVal value As String)
            _Fisica = value
        End Set
    End Property

    Private _Moral As String
    Public Property Moral() As String
        Get
            Return _Moral
        End Get
        Set(ByVal value As String)
            _Moral = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const Fisica = "Fisica"
        Public Const Moral = "Moral"
    End Class

End Class
End Namespace
