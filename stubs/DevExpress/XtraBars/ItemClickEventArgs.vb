' Stand-in for DevExpress.XtraBars.ItemClickEventArgs: the bar item (and its link) that was clicked.
Namespace DevExpress.XtraBars
    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink

        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
    End Class
End Namespace
