' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo (the installed product's version).
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_ProductInfo
        Public Property EstuderVersion As String = ""
    End Class
End Namespace
