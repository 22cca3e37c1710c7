' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit: the panel a popup container editor drops down.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPopupContainerEdit
        Inherits RepositoryItemPopupBase

        Public Property PopupControl As PopupContainerControl
    End Class
End Namespace
