' Holds only the constant book name used for this addenda's data.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer.Addendas
Public Class CLS_AddendaVolkswagednDAO
    Public Const BookName As String = "eFact_AddendaVolkswagen"
End Class
End Namespace
