' Stand-in for DevExpress.XtraVerticalGrid.Rows.VGridRows: rows of a vertical grid (or child rows of a row).
Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class VGridRows
        Inherits System.Collections.ObjectModel.Collection(Of BaseRow)

        Friend Event Changed As EventHandler

        Public Sub AddRange(rows As BaseRow())
            For Each r In rows
                Add(r)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseRow)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
