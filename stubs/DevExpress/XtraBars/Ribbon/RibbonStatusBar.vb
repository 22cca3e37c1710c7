' Stand-in for DevExpress.XtraBars.Ribbon.RibbonStatusBar: the status strip at the bottom of a ribbon form.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonStatusBar
        Inherits Control

        Private ReadOnly Strip As New StatusStrip With {.Dock = DockStyle.Fill, .SizingGrip = False}
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection()
        Public Property Ribbon As RibbonControl

        Public Sub New()
            Dock = DockStyle.Bottom
            ' Fixed at 24 pixels here, whereas DevExpress sizes the status bar from its skin and
            ' items.
            Height = 24
            Controls.Add(Strip)
            AddHandler ItemLinks.Changed, Sub() Rebuild()
        End Sub

        Private Sub Rebuild()
            If Not IsHandleCreated Then Return
            Strip.Items.Clear()
            For Each l In ItemLinks
                If l.Item.Manager Is Nothing Then l.Item.Manager = Ribbon
            Next
            Strip.Items.AddRange(ItemLinks.CreateStripItems(False).ToArray())
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Rebuild()
        End Sub
    End Class
End Namespace
