' Exposes CLS_ProductInfo unchanged under the name CLS_ProductoInfo, adding no members.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks

Public Class CLS_ProductoInfo
    Inherits CLS_ProductInfo
End Class
