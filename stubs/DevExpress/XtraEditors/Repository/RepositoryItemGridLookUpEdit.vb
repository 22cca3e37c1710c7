' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit: a look-up whose drop-down is a grid view.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItemLookUpEditBase

        Public Property View As New DevExpress.XtraGrid.Views.Grid.GridView()
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection()
    End Class
End Namespace
