' Stand-in for DevExpress.XtraLayout.LayoutGroupItemCollection: the items of a layout group.
Namespace DevExpress.XtraLayout
    Public Class LayoutGroupItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseLayoutItem)

        Private ReadOnly Owner As LayoutControlGroup

        Public Sub New(owner As LayoutControlGroup)
            Me.Owner = owner
        End Sub

        Public Sub AddRange(items As BaseLayoutItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseLayoutItem)
            item.Parent = Owner
            MyBase.InsertItem(index, item)
            Owner.NotifyChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Owner.NotifyChanged()
        End Sub
    End Class
End Namespace
