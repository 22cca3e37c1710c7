' Holds one catalog entry as a Clave and Descripcion string pair; FieldName gives their
' identically spelled column names.
Namespace EntityObjects
Public Class CLS_SATTipoContratoInfo

#Region "Properties"
    Public Property Clave As String
    Public Property Descripcion As String
#End Region
#Region "FieldName"
    Public Class FieldName

        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"

    End Class
#End Region

End Class
End Namespace
