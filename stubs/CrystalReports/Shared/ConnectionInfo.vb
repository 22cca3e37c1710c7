' Stands in for CrystalDecisions.Shared.ConnectionInfo and TableLogOnInfo: the database logon of a report table.
Namespace CrystalDecisions.Shared
    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property IntegratedSecurity As Boolean
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
        Public Property TableName As String = ""
    End Class
End Namespace
