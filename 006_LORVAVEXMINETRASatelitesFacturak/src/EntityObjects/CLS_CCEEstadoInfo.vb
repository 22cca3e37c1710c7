' Holds a state's key, country and name as plain strings, each behind a property with no
' validation. FieldName gives the same three names as constants for code that reads or writes
' these values by name.
Namespace EntityObjects
Public Class CLS_CCEEstadoInfo
    Private _Clave As String
    Private _Pais As String
    Private _NombreEstado As String

    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return _Pais
        End Get
        Set(ByVal value As String)
            _Pais = value
        End Set
    End Property

    Public Property NombreEstado() As String
        Get
            Return _NombreEstado
        End Get
        Set(ByVal value As String)
            _NombreEstado = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Pais As String = "Pais"
        Public Const NombreEstado As String = "NombreEstado"
    End Class
End Class
End Namespace
