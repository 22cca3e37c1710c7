' Stand-in for DevExpress.XtraGrid.GridColumnSummaryItem: a total shown under a column.
Imports DevExpress.Data

Namespace DevExpress.XtraGrid
    Public Class GridColumnSummaryItem
        Inherits GridSummaryItem

        Public Sub New()
        End Sub

        Public Sub New(summaryType As SummaryItemType, Optional fieldName As String = "", Optional displayFormat As String = "")
            MyBase.New(summaryType, fieldName, displayFormat)
        End Sub
    End Class
End Namespace
