' Stand-in for DevExpress.XtraEditors.Controls.ItemCheckEventArgs and ItemCheckEventHandler: the item of a checked list whose check
' state has changed, with its new state.
Namespace DevExpress.XtraEditors.Controls
    Public Class ItemCheckEventArgs
        Inherits EventArgs

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property State As CheckState

        Public Sub New(index As Integer, state As CheckState)
            Me.Index = index
            Me.State = state
        End Sub
    End Class

    Public Delegate Sub ItemCheckEventHandler(sender As Object, e As ItemCheckEventArgs)
End Namespace
