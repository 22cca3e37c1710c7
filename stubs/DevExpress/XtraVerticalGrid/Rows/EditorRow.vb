' Stand-in for DevExpress.XtraVerticalGrid.Rows.EditorRow: a vertical-grid row showing a value.
Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class EditorRow
        Inherits BaseRow
    End Class
End Namespace
