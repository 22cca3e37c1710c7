' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo (a
' dashboard: its layout XML and where its data comes from).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_DashboardInfo
        Public Enum eDashboardType
            SqlQuery
            SqlStore_ConnBD
        End Enum
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property XMLName As String = ""
        Public Property XMLContent As String = ""
        Public Property DashboardType As eDashboardType
        ''' <summary>The dashboard is rewritten when the project is verified (set for new dashboards).</summary>
        Public Property UpdateByChk As Boolean = True
    End Class
End Namespace
