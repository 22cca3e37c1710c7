' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo (the installed product's version). It is kept
' in a module so that files importing both Estuder layers reach the business class CLS_ProductInfo by its bare name.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Module ProductInfoEntity
        Public Class CLS_ProductInfo
            Public Property Id As Integer
            Public Property EstuderVersion As String = ""
        End Class
    End Module
End Namespace
