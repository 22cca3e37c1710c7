' Declares an empty business-layer class in the addenda namespace, with no members or behavior.
Imports LORVAVEX.MINETRA.CoreFoundation.Addenda.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaMabeBAL

End Class
End Namespace
