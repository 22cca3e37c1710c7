' Stand-in for DevExpress.XtraEditors.Controls.CheckedListBoxItemCollection: the items of a CheckedListBoxControl, each a
' CheckedListBoxItem; a plain value added is wrapped in one, as DevExpress does.
Namespace DevExpress.XtraEditors.Controls
    Public Class CheckedListBoxItemCollection
        Inherits CheckedListBox.ObjectCollection

        Public Sub New(owner As CheckedListBox)
            MyBase.New(owner)
        End Sub

        Public Overloads Function Add(item As Object) As Integer
            Return MyBase.Add(If(TypeOf item Is CheckedListBoxItem, item, New CheckedListBoxItem(item)))
        End Function
    End Class
End Namespace
