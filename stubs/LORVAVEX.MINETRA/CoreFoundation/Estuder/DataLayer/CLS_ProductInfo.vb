' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_ProductInfo: reads the product
' version of the Estuder database, the one that BusinessLayer.CLS_ProductInfo keeps.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
    Public Class CLS_ProductInfo
        Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
            Return New BusinessLayer.CLS_ProductInfo().GetEntityObject()
        End Function
    End Class
End Namespace
