' Stand-in for DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection: the sort columns of a view.
Namespace DevExpress.XtraGrid.Columns
    Public Class GridColumnSortInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumnSortInfo)

        Public Sub AddRange(items As GridColumnSortInfo())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
