' Extends the core CLS_GeneralConfigInfo unchanged, exposing only the inherited members within
' this namespace.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace EntityObjects
    Public Class CLS_GeneralConfigInfo
        Inherits Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

    End Class
End Namespace 'LORVAVEX.MINETRA.Satelites.Facturak
