' Stand-in for DevExpress.XtraEditors.Controls.RadioGroupItemCollection: the choices of a radio group.
Namespace DevExpress.XtraEditors.Controls
    Public Class RadioGroupItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RadioGroupItem)

        Public Sub AddRange(items As RadioGroupItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
