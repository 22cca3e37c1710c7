' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit: settings of a memo shown in a drop-down.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemMemoExEdit
        Inherits RepositoryItemPopupBase

        Public Property WordWrap As Boolean = True
        Public Property ShowIcon As Boolean = True
        Public Property PopupResizeMode As Controls.ResizeMode
        Public Property ScrollBars As ScrollBars = ScrollBars.Vertical
    End Class
End Namespace
