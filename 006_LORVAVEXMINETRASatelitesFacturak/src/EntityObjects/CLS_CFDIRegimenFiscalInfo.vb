' Carries five text values through read-write properties backed by private fields, with no
' validation or conversion in any accessor. FieldName lists a constant for each property; four of
' them repeat the property name, but the one for Id does not.
Namespace EntityObjects
Public Class CLS_CFDIRegimenFiscalInfo

    Private _Id As String
    Public Property Id() As String
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
        End Set
    End Property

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
        ''' <summary>
        ''' Unlike every other constant in these FieldName classes, this text differs from its
        ''' property name: code that maps by FieldName.Id uses "NUM_DOC", while the property itself
        ''' is read as Id.
        ''' </summary>
        Public Const Id = "NUM_DOC"
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const Fisica = "Fisica"
        Public Const Moral = "Moral"
    End Class

End Class
End Namespace
