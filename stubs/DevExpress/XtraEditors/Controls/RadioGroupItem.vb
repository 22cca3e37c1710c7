' Stand-in for DevExpress.XtraEditors.Controls.RadioGroupItem: a value and its caption in a radio group.
Namespace DevExpress.XtraEditors.Controls
    Public Class RadioGroupItem
        Public Property Value As Object
        Public Property Description As String = ""
        Public Property Enabled As Boolean = True
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(value As Object, description As String, Optional enabled As Boolean = True, Optional tag As Object = Nothing)
            Me.Value = value : Me.Description = description : Me.Enabled = enabled : Me.Tag = tag
        End Sub
    End Class
End Namespace
