' Keeps four text values in read-write properties over private fields, the same members as
' CLS_CFDIUsoCfdiInfo, with no validation in any getter or setter. FieldName repeats each property
' name as a constant string.
Namespace EntityObjects
Public Class CLS_SATRegimenFiscalInfo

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
    ''' Stored as text like the rest; an empty string and Nothing stay distinct, since the setter
    ''' does no normalising.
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
