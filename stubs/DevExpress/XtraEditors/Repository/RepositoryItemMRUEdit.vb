' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemMRUEdit: a combo box that remembers the values entered.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemMRUEdit
        Inherits RepositoryItemComboBox

    End Class
End Namespace
