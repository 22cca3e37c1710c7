' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_SupplierInfo
        Public Enum eRFCType
            Nacional
            Extranjero
        End Enum
        Public Property RFC As String = ""
        Public Property ValInterna As String = ""
        Public Property Id As Integer
    End Class
End Namespace
