' Exposes the core Facturak general configuration type under this namespace, adding nothing.
Imports SUCORE = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Namespace EntityObjects

Public Class CLS_GeneralConfigInfo
    Inherits SUCORE.CLS_GeneralConfigInfo
End Class
End Namespace
