' Holds a currency's key, description and number of decimals as strings, with no validation.
' FieldName mirrors the property names for access by name.
Imports LORVAVEX.PROCNASA.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace EntityObjects
Public Class CLS_CFDIMonedaInfo
    Private _Clave As String
    Private _Descripcion As String
    ''' <summary>
    ''' Decimales is text, not Integer. Anyone rounding amounts with it must parse it first and
    ''' handle empty or non-numeric content.
    ''' </summary>
    Private _Decimales As String

    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property Decimales() As String
        Get
            Return _Decimales
        End Get
        Set(ByVal value As String)
            _Decimales = value
        End Set
    End Property


    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Decimales As String = "Decimales"
    End Class
End Class
End Namespace
