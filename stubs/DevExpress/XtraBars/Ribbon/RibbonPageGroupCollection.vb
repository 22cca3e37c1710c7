' Stand-in for DevExpress.XtraBars.Ribbon.RibbonPageGroupCollection: the groups of a ribbon page.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonPageGroupCollection
        Inherits System.Collections.ObjectModel.Collection(Of RibbonPageGroup)

        Friend Event Changed As EventHandler

        Public Sub AddRange(groups As RibbonPageGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As RibbonPageGroup)
            MyBase.InsertItem(index, item)
            AddHandler item.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
