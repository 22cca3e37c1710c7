' Stand-in for DevExpress.XtraBars.BarCheckItem: a bar item that toggles Checked on each click.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Each click flips Checked, updates every button that shows the item, and then raises
    ''' CheckedChanged and ItemClick.
    ''' </summary>
    Public Class BarCheckItem
        Inherits BarItem

        Private _checked As Boolean
        Public Event CheckedChanged As EventHandler(Of ItemClickEventArgs)

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                For Each v In Views.OfType(Of ToolStripButton) : v.Checked = value : Next
            End Set
        End Property

        Friend Overrides Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim b As New ToolStripButton With {.Checked = _checked}
            AddHandler b.Click, Sub()
                                    Checked = Not Checked
                                    RaiseEvent CheckedChanged(Me, New ItemClickEventArgs(Me, link))
                                    OnClick(link)
                                End Sub
            Return b
        End Function
    End Class
End Namespace
