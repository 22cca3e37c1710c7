' Stand-in for DevExpress.XtraBars.BarItemLinkCollection: the item links of a bar, menu or ribbon group.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Raises Changed on every insert, removal or clear, and Remove(item) drops every link to that
    ''' item. CreateStripItems makes one view per link and puts a separator before each BeginGroup
    ''' link, except the first.
    ''' </summary>
    Public Class BarItemLinkCollection
        Inherits System.Collections.ObjectModel.Collection(Of BarItemLink)

        Friend Event Changed As EventHandler

        Public Overloads Function Add(item As BarItem, Optional beginGroup As Boolean = False) As BarItemLink
            Dim l As New BarItemLink(item, beginGroup)
            Add(l)
            Return l
        End Function

        Public Overloads Function Add(item As BarItem, keyTip As String) As BarItemLink
            Dim l = Add(item)
            l.KeyTip = keyTip
            Return l
        End Function

        Public Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Public Overloads Sub Remove(item As BarItem)
            For Each l In Me.Where(Function(x) x.Item Is item).ToList()
                MyBase.Remove(l)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BarItemLink)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Creates the tool strip items showing these links.</summary>
        Friend Function CreateStripItems(large As Boolean) As List(Of ToolStripItem)
            Dim result As New List(Of ToolStripItem)
            For Each l In Me
                If l.BeginGroup AndAlso result.Count > 0 Then result.Add(New ToolStripSeparator())
                result.Add(l.Item.CreateView(l, large))
            Next
            Return result
        End Function
    End Class
End Namespace
