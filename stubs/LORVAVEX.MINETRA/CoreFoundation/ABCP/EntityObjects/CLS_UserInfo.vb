' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects.CLS_UserInfo: a user of the password
' database (table USUARIOS); Level is the user's puesto (CVEPUESS), 1 being the administrator.
Namespace LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
    Public Class CLS_UserInfo
        Public Property Id As Integer
        Public Property Login As String = ""
        Public Property Name As String = ""
        Public Property Initials As String = ""
        Public Property Email As String = ""
        Public Property Level As Integer
    End Class
End Namespace
