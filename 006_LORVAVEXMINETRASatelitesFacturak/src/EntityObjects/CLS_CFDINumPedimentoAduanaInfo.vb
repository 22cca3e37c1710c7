' Holds four text values behind read-write properties on private fields, storing and returning
' each one without checks. FieldName gives every property a constant whose text equals the
' property name.
Namespace EntityObjects
Public Class CLS_CFDINumPedimentoAduanaInfo

    Private _Clave As String
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Private _Patente As String
    Public Property Patente() As String
        Get
            Return _Patente
        End Get
        Set(ByVal value As String)
            _Patente = value
        End Set
    End Property

    ''' <summary>
    ''' Ejercicio and Cantidad are kept as Strings, so a value like "12" is not parsed into a number
    ''' here, and text such as "abc" is accepted unchanged.
    ''' </summary>
    Private _Ejercicio As String
    Public Property Ejercicio() As String
        Get
            Return _Ejercicio
        End Get
        Set(ByVal value As String)
            _Ejercicio = value
        End Set
    End Property

    Private _Cantidad As String
    Public Property Cantidad() As String
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As String)
            _Cantidad = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Patente = "Patente"
        Public Const Ejercicio = "Ejercicio"
        Public Const Cantidad = "Cantidad"
    End Class
End Class
End Namespace
