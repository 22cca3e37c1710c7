' Wraps a single text value, Clave, in a read-write property, and FieldName repeats that name as a
' constant.
Namespace EntityObjects
Public Class CLS_CFDITipoFactorInfo


    Private _Clave As String
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
    End Class

End Class
End Namespace
