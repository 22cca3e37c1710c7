' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit: the panel a popup container editor drops down.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPopupContainerEdit
        Inherits RepositoryItemPopupBase

        Public Property PopupControl As PopupContainerControl
        Public Property ShowPopupCloseButton As Boolean = True
        Public Property CloseOnLostFocus As Boolean = True
    End Class
End Namespace
