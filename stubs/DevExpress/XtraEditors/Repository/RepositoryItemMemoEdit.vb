' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit: settings of a multi-line editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit

        Public Property ScrollBars As ScrollBars = ScrollBars.Vertical
        Public Property WordWrap As Boolean = True
        Public Property AcceptsReturn As Boolean = True
    End Class
End Namespace
