' Stands in for the maker's web service type LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.CLS_SQLConnectionInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS
    Public Class CLS_SQLConnectionInfo
        Public Property Server As String
        Public Property UserName As String
        Public Property Password As String
        Public Property Database As String
    End Class
End Namespace
