' Stand-in for DevExpress.XtraNavBar.NavBarGroupCollection: the groups of a nav bar.
Namespace DevExpress.XtraNavBar
    Public Class NavBarGroupCollection
        Inherits System.Collections.ObjectModel.Collection(Of NavBarGroup)

        Private ReadOnly Owner As NavBarControl

        Public Sub New(owner As NavBarControl)
            Me.Owner = owner
        End Sub

        Public Sub AddRange(groups As NavBarGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub

        ''' <summary>
        ''' Only insertion lays out the bar again here; DevExpress also updates the bar when a group
        ''' is removed.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As NavBarGroup)
            item.Owner = Owner
            MyBase.InsertItem(index, item)
            Owner.PerformLayout()
        End Sub
    End Class
End Namespace
