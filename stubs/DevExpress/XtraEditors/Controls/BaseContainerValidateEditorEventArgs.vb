' Stand-in for DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs: lets a handler reject the value typed in a grid cell.
Namespace DevExpress.XtraEditors.Controls
    Public Class BaseContainerValidateEditorEventArgs
        Inherits EventArgs

        Public Property Value As Object
        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""

        Public Sub New(value_ As Object)
            Me.Value = value_
        End Sub
    End Class
End Namespace
