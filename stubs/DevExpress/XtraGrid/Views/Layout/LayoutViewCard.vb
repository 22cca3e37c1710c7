' Stand-in for DevExpress.XtraGrid.Views.Layout.LayoutViewCard: the template layout of a card (held only).
Namespace DevExpress.XtraGrid.Views.Layout
    Public Class LayoutViewCard
        Inherits DevExpress.XtraLayout.LayoutControlGroup

        Public Property HeaderButtonsLocation As Object
        Public Property ExpandButtonLocation As Object
    End Class
End Namespace
