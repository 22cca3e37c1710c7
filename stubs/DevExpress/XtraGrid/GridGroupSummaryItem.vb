' Stand-in for DevExpress.XtraGrid.GridGroupSummaryItem: a total shown per group of rows (optionally under a column).
Imports DevExpress.Data

Namespace DevExpress.XtraGrid
    Public Class GridGroupSummaryItem
        Inherits GridSummaryItem

        Public Property ShowInGroupColumnFooter As Columns.GridColumn

        Public Sub New()
        End Sub

        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As Columns.GridColumn, displayFormat As String, Optional tag As Object = Nothing)
            MyBase.New(summaryType, fieldName, displayFormat)
            Me.ShowInGroupColumnFooter = showInGroupColumnFooter
            Me.Tag = tag
        End Sub
    End Class
End Namespace
