' Stand-in for DevExpress.XtraGrid.GridSummaryItemCollection: the summaries of a column or of a view's groups.
Namespace DevExpress.XtraGrid
    Public Class GridSummaryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridSummaryItem)

        Public Sub AddRange(items As GridSummaryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
