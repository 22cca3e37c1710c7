' Stands in for the maker's web service type LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.CLS_LicenseInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS
    Public Class CLS_LicenseInfo
        Public Property ClientId As Integer
        Public Property SerialKey As String
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property ExpirationDate As Date
    End Class
End Namespace
