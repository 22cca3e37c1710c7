' Stand-in for DevExpress.XtraEditors.Controls.CheckedListBoxItem: a value, its caption and its check state in a checked list.
Namespace DevExpress.XtraEditors.Controls
    Public Class CheckedListBoxItem
        Public Property Value As Object
        Public Property Description As String
        Public Property CheckState As CheckState
        Public Property Enabled As Boolean = True
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(value As Object, Optional description As String = Nothing, Optional checkState As CheckState = CheckState.Unchecked, Optional enabled As Boolean = True)
            Me.Value = value : Me.Description = description : Me.CheckState = checkState : Me.Enabled = enabled
        End Sub

        Public Sub New(value As Object, isChecked As Boolean)
            Me.New(value, Nothing, If(isChecked, CheckState.Checked, CheckState.Unchecked))
        End Sub

        Public Overrides Function ToString() As String
            Return If(Description, If(Value?.ToString(), ""))
        End Function
    End Class
End Namespace
