' Stand-in for DevExpress.XtraPivotGrid.PivotGridCells: the cells of a pivot grid (the focused one).
Namespace DevExpress.XtraPivotGrid
    Public Class PivotGridCells
        Private ReadOnly Owner As PivotGridControl

        Friend Sub New(owner As PivotGridControl)
            Me.Owner = owner
        End Sub

        Public Function GetFocusedCellInfo() As PivotCellEventArgs
            Return Owner.FocusedCell()
        End Function
    End Class
End Namespace
