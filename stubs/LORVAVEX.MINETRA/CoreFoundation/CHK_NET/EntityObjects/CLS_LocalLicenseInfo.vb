' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_LocalLicenseInfo:
' the licence installed on this site (its id) and the code of the project it runs.
Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_LocalLicenseInfo
        Public Property LicenseId As Integer
        Public Property ProjectId As String = ""
    End Class
End Namespace
