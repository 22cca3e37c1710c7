' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_LicenseInfo
        Public Property SerialKey As String = ""
        Public Property Id As Integer
        Public Property ClientId As Integer
        Public Property LicenseKey As String = ""
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property ExpirationDate As Date
    End Class
End Namespace
