' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemComboBox: settings and items of a combo box editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBase

        Public ReadOnly Property Items As New Controls.ComboBoxItemCollection()
        Public Property DropDownRows As Integer = 7
        Public Property AutoComplete As Boolean = True
        Public Property ImmediatePopup As Boolean
        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            AddHandler Items.Changed, Sub() OnChanged()
        End Sub

        Friend Sub RaiseSelectedIndexChanged(sender As Object)
            RaiseEvent SelectedIndexChanged(sender, EventArgs.Empty)
        End Sub
    End Class
End Namespace
