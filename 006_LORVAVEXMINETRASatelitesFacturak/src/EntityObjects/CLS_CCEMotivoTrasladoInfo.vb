' Holds a transfer-reason code and its description as plain strings, with no validation. FieldName
' provides the same two names as constants for mapping by name.
Namespace EntityObjects
Public Class CLS_CCEMotivoTrasladoInfo

    Private _MotivoTraslado As String
    Private _Descripcion As String

    Public Property MotivoTraslado() As String
        Get
            Return Me._MotivoTraslado
        End Get
        Set(ByVal value As String)
            Me._MotivoTraslado = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property



    Public Class FieldName

        Public Const MotivoTraslado As String = "MotivoTraslado"
        Public Const Descripcion As String = "Descripcion"

    End Class


End Class
End Namespace
