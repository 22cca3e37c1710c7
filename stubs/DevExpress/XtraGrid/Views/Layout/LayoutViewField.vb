' Stand-in for DevExpress.XtraGrid.Views.Layout.LayoutViewField: the place of a column inside a card (held only).
Namespace DevExpress.XtraGrid.Views.Layout
    Public Class LayoutViewField
        Inherits DevExpress.XtraLayout.LayoutControlItem

        Public Property EditorPreferredWidth As Integer
    End Class
End Namespace
