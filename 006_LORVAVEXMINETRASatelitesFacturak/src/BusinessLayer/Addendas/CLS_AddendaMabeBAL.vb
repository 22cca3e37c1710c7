' Declares an addenda class in the same namespace that has no members.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Namespace BusinessLayer.Addendas
Public Class CLS_AddendaMabeBAL

End Class
End Namespace
