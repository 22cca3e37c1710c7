' Stand-in for DevExpress.XtraVerticalGrid.Rows.CategoryRow: a heading row grouping child rows.
Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class CategoryRow
        Inherits BaseRow

        Public Sub New()
        End Sub

        Public Sub New(caption As String)
            Properties.Caption = caption
        End Sub
    End Class
End Namespace
