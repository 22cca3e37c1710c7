' Stand-in for DevExpress.XtraBars.Ribbon.RibbonPageCollection: the pages of a ribbon (or of a page category).
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of RibbonPage)

        Friend Event Changed As EventHandler

        Public Sub AddRange(pages As RibbonPage())
            For Each p In pages
                Add(p)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(text As String) As RibbonPage
            Get
                Return Me.FirstOrDefault(Function(p) p.Text = text)
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As RibbonPage)
            MyBase.InsertItem(index, item)
            AddHandler item.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Clear and item assignment raise no Changed, so the ribbon keeps stale tabs, unlike
        ''' DevExpress.
        ''' </summary>
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
