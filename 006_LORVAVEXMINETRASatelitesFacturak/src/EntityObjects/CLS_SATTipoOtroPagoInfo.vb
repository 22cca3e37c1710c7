' Carries three text values through read-write properties over private fields, the same shape as
' CLS_SATTipoDeduccionInfo, and FieldName repeats each property name as a constant.
Namespace EntityObjects
Public Class CLS_SATTipoOtroPagoInfo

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

    Private _AgrupadorSAT As String
    Public Property AgrupadorSAT() As String
        Get
            Return _AgrupadorSAT
        End Get
        Set(ByVal value As String)
            _AgrupadorSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Each constant's text equals its property's name, so renaming a property needs the matching
    ''' constant changed to keep them aligned.
    ''' </summary>
    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const AgrupadorSAT = "AgrupadorSAT"
    End Class

End Class
End Namespace
