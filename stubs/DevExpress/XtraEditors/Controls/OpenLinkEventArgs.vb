' Stand-in for DevExpress.XtraEditors.Controls.OpenLinkEventArgs: the link about to open; Handled stops it.
Namespace DevExpress.XtraEditors.Controls
    Public Class OpenLinkEventArgs
        Inherits EventArgs

        Public Property EditValue As Object
        Public Property Handled As Boolean

        Public Sub New(editValue As Object)
            Me.EditValue = editValue
        End Sub
    End Class
End Namespace
