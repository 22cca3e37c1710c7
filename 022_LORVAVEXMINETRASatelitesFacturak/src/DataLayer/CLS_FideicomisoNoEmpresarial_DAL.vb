' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_FideicomisoNoEmpresarial_DAL
    Public Const BookName As String = "Retencion_FideicomisoNoEmpresarial"
End Class
End Namespace
