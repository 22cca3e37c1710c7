' Stand-in for DevExpress.XtraEditors.Controls.ChangingEventArgs: old and new value of an editor; Cancel keeps the old one.
Namespace DevExpress.XtraEditors.Controls
    Public Class ChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object

        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class
End Namespace
