' Keeps five text values behind read-write properties over private fields: the same four location
' members as CLS_CFDICodigoPostal2Info, plus EstimuloFranjaFronteriza. No member validates or
' converts input; every field starts as Nothing and the setters store any string as given.
' FieldName repeats each property name as a constant string, so the names can be referenced
' without literals.
Namespace EntityObjects
Public Class CLS_CFDICodigoPostalInfo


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
    ''' Held as plain text like the other members, so any interpretation of its content is left to
    ''' the code that reads it.
    ''' </summary>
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
        Public Const CodigoPostal = "CodigoPostal"
        Public Const Estado = "Estado"
        Public Const Municipio = "Municipio"
        Public Const Localidad = "Localidad"
        Public Const EstimuloFranjaFronteriza = "EstimuloFranjaFronteriza"
    End Class

End Class
End Namespace
