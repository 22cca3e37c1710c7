' Holds three text values behind read-write properties on private fields, and FieldName gives each
' one a constant matching its name. Its members match CLS_SATTipoOtroPagoInfo one for one.
Namespace EntityObjects
Public Class CLS_SATTipoDeduccionInfo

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
    ''' AgrupadorSAT is kept as the exact text assigned; nothing here checks it against Clave or
    ''' against any list.
    ''' </summary>
    Private _AgrupadorSAT As String
    Public Property AgrupadorSAT() As String
        Get
            Return _AgrupadorSAT
        End Get
        Set(ByVal value As String)
            _AgrupadorSAT = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const AgrupadorSAT = "AgrupadorSAT"
    End Class

End Class
End Namespace
