' Stand-in for DevExpress.XtraEditors.Controls.ImageComboBoxItem: a value with its caption (and image index) in an image combo.
Namespace DevExpress.XtraEditors.Controls
    Public Class ImageComboBoxItem
        Public Property Description As String = ""
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1

        Public Sub New()
        End Sub

        Public Sub New(description As String, value As Object, Optional imageIndex As Integer = -1)
            Me.Description = description : Me.Value = value : Me.ImageIndex = imageIndex
        End Sub

        Public Sub New(value As Object, Optional imageIndex As Integer = -1)
            Me.New(If(value?.ToString(), ""), value, imageIndex)
        End Sub

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class
End Namespace
