' Stand-in for DevExpress.XtraEditors.CheckButton: a button that stays pressed (Checked) until clicked again.
Namespace DevExpress.XtraEditors
    Public Class CheckButton
        Inherits CheckBox

        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public Property GroupIndex As Integer = -1
        Public Shadows Property ImageList As Object

        Public Sub New()
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
        End Sub
    End Class
End Namespace
