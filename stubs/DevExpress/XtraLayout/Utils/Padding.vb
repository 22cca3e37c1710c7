' Stand-in for DevExpress.XtraLayout.Utils.Padding: inner spacing of a layout item.
Namespace DevExpress.XtraLayout.Utils
    Public Structure Padding
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer

        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub

        Public Sub New(all As Integer)
            Me.New(all, all, all, all)
        End Sub
    End Structure
End Namespace
