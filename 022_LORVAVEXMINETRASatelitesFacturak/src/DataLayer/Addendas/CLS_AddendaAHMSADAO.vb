' Holds only the constant book name used for this addenda's data.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer.Addendas
Public Class CLS_AddendaAHMSADAO
    Public Const BookName As String = "eFact_AddendaAHMSA"
End Class
End Namespace
