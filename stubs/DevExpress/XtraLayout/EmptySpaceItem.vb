' Stand-in for DevExpress.XtraLayout.EmptySpaceItem: a layout cell without a control (space, line or splitter).
Namespace DevExpress.XtraLayout
    Public Class EmptySpaceItem
        Inherits BaseLayoutItem

        Public Sub New()
            TextVisible = False
        End Sub
    End Class
End Namespace
