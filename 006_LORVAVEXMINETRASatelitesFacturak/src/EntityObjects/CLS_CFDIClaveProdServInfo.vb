' Holds three text values in private backing fields behind read-write properties, with no checks
' in any getter or setter, so each starts as Nothing and takes whatever string is assigned,
' including an empty one. A nested FieldName class pairs every property with a constant whose text
' equals the property's name.
Namespace EntityObjects
Public Class CLS_CFDIClaveProdServInfo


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

    Private _EstimuloFranjaFronteriza As String
    Public Property EstimuloFranjaFronteriza() As String
        Get
            Return _EstimuloFranjaFronteriza
        End Get
        Set(ByVal value As String)
            _EstimuloFranjaFronteriza = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const EstimuloFranjaFronteriza = "EstimuloFranjaFronteriza"
    End Class
End Class
End Namespace
