' Stand-in for DevExpress.XtraBars.BarItems: the items of a BarManager (or ribbon); adding an item sets its manager.
Namespace DevExpress.XtraBars
    Public Class BarItems
        Inherits System.Collections.ObjectModel.Collection(Of BarItem)

        Private ReadOnly Owner As Object

        Public Sub New(owner As Object)
            Me.Owner = owner
        End Sub

        Public Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As BarItem
            Get
                Return Me.FirstOrDefault(Function(i) i.Name = name)
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            item.Manager = Owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class
End Namespace
