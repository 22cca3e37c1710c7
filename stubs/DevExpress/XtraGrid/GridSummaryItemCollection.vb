' Stand-in for DevExpress.XtraGrid.GridSummaryItemCollection: the summaries of a column or of a view's groups.
Namespace DevExpress.XtraGrid
    Public Class GridSummaryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridSummaryItem)

        ''' <summary>Adds a column total of the given kind over the column's own field.</summary>
        Public Overloads Function Add(summaryType As DevExpress.Data.SummaryItemType) As GridSummaryItem
            Dim item As New GridColumnSummaryItem(summaryType)
            Add(item)
            Return item
        End Function

        Public Sub AddRange(items As GridSummaryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
