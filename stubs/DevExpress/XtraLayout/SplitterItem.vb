' Stand-in for DevExpress.XtraLayout.SplitterItem: a splitter line between layout cells (held only).
Namespace DevExpress.XtraLayout
    Public Class SplitterItem
        Inherits BaseLayoutItem

        Public Property IsCollapsible As DevExpress.Utils.DefaultBoolean
        Public Property IsCollapsed As Boolean
        Public Property Inverted As Boolean
        Public Event Click As EventHandler

        Public Sub New()
            TextVisible = False
        End Sub
    End Class
End Namespace
