' Stand-in for DevExpress.XtraGrid.Columns.GridColumnSortInfo: a column and the direction the view sorts it.
Namespace DevExpress.XtraGrid.Columns
    Public Class GridColumnSortInfo
        Public Property Column As GridColumn
        Public Property SortOrder As DevExpress.Data.ColumnSortOrder

        Public Sub New(column As GridColumn, sortOrder As DevExpress.Data.ColumnSortOrder)
            Me.Column = column : Me.SortOrder = sortOrder
        End Sub
    End Class
End Namespace
