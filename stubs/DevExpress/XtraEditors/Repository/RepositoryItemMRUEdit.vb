' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemMRUEdit: a combo box that remembers the values entered.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemMRUEdit
        Inherits RepositoryItemComboBox

        Public Property MaxItemCount As Integer = 10
    End Class
End Namespace
