' Stands in for the licence web service's data class LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_LicenseInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
    Public Class CLS_LicenseInfo
        Public Property Id As Integer
    End Class
End Namespace
