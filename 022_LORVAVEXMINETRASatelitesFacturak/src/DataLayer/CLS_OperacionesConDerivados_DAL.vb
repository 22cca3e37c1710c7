' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_OperacionesConDerivados_DAL
    Public Const BookName As String = "Retencion_OpConDerivados"
End Class
End Namespace
