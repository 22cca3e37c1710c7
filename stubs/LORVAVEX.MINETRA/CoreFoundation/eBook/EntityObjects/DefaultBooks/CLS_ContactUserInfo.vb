' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_ContactUserInfo
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public Property ClientId As Integer
        Public Property Name As String = ""
        Public Property Empresa As String = ""
        Public Property Email As String = ""
    End Class
End Namespace
