' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_ContactUserInfo
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public Property ClientId As Integer
        Public Property Name As String = ""
        Public Property Empresa As String = ""
        Public Property Email As String = ""
        Public Property City As String = ""
        Public Property District As String = ""
        Public Property Extension As String = ""
        Public Property Fax As String = ""
        Public Property FaxExtension As String = ""
        Public Property Position As String = ""
        Public Property PostCode As String = ""
        Public Property Street As String = ""
        Public Property Telephone As String = ""
        Public Property Telephone2 As String = ""
        Public Property StateId As Integer
        Public Property IsActive As Boolean
        Public Property IsWhoDecides As Boolean
    End Class
End Namespace
