' Stand-in for DevExpress.XtraBars.BarStaticItem: a text shown in a bar (usually the status bar).
Namespace DevExpress.XtraBars
    Public Class BarStaticItem
        Inherits BarItem

        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        Public Property Width As Integer
        Public Property Size As Size
        Public Property TextAlignment As StringAlignment
        Public Property LeftIndent As Integer
        Public Property AllowHtmlText As DevExpress.Utils.DefaultBoolean

        ''' <summary>
        ''' Only AutoSize reaches the strip item here; DevExpress also applies Width and
        ''' TextAlignment.
        ''' </summary>
        Friend Overrides Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim l As New ToolStripStatusLabel With {.Spring = AutoSize = BarStaticItemSize.Spring}
            AddHandler l.Click, Sub() OnClick(link)
            Return l
        End Function
    End Class
End Namespace
