' Stands in for the maker's web service type LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.CLS_SuperUserInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS
    Public Class CLS_SuperUserInfo
        Public Property Initials As String
        Public Property Name As String
        Public Property Password As String
        Public Property Login As String
        Public Property Email As String
        Public Property Telefono As String
    End Class
End Namespace
