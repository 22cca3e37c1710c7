' Stands in for the maker's licence web service header LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd (the caller's credentials).
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
    Public Class AuthSoapHd
        Public Property UserName As String
        Public Property Password As String
    End Class
End Namespace
