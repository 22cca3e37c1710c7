' Stand-in for DevExpress.XtraBars.BarSubItem: a bar item that opens a menu of its own item links.
Namespace DevExpress.XtraBars
    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection()
        Public Event Popup As EventHandler

        Public Sub AddItem(item As BarItem)
            ItemLinks.Add(item)
        End Sub

        Public Sub AddItems(items As BarItem())
            ItemLinks.AddRange(items)
        End Sub

        Friend Overrides Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim dd As New ToolStripDropDownButton()
            AddHandler dd.DropDownOpening, Sub()
                                               RaiseEvent Popup(Me, EventArgs.Empty)
                                               dd.DropDownItems.Clear()
                                               dd.DropDownItems.AddRange(AllLinks().CreateStripItems(False).ToArray())
                                           End Sub
            dd.DropDownItems.Add(New ToolStripSeparator())
            Return dd
        End Function

        Friend Function AllLinks() As BarItemLinkCollection
            Dim all As New BarItemLinkCollection()
            For Each p In LinksPersistInfo
                all.Add(New BarItemLink(p.Item, p.BeginGroup) With {.UserCaption = p.UserCaption})
            Next
            For Each l In ItemLinks
                all.Add(l)
            Next
            Return all
        End Function
    End Class
End Namespace
