' Stand-in for DevExpress.XtraBars.PopupMenu: a context menu of bar item links.
Namespace DevExpress.XtraBars
    Public Class PopupMenu
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection()
        Public Property Manager As BarManager
        Public Property Ribbon As Ribbon.RibbonControl
        Public Property Name As String
        Public Property ShowCaption As Boolean
        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Sub AddItem(item As BarItem)
            ItemLinks.Add(item)
        End Sub

        Public Sub ShowPopup(screenPoint As Point)
            Dim menu As New ContextMenuStrip()
            For Each p In LinksPersistInfo
                ItemLinks.Add(New BarItemLink(p.Item, p.BeginGroup) With {.UserCaption = p.UserCaption})
            Next
            LinksPersistInfo.Clear()
            menu.Items.AddRange(ItemLinks.CreateStripItems(False).ToArray())
            AddHandler menu.Closed, Sub()
                                        RaiseEvent CloseUp(Me, EventArgs.Empty)
                                    End Sub
            RaiseEvent Popup(Me, EventArgs.Empty)
            menu.Show(screenPoint)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' This is empty here, and links in LinksPersistInfo reach ItemLinks only when ShowPopup
        ''' runs, so ItemLinks lacks them before the first popup; in DevExpress they are in
        ''' ItemLinks once initialization ends.
        ''' </summary>
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
