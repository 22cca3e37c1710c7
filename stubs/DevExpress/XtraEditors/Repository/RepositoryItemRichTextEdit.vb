' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemRichTextEdit: settings of a rich text cell editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemRichTextEdit
        Inherits RepositoryItem

        Public Property ShowCaretInReadOnly As Boolean = True
        Public Property DocumentFormat As Object
    End Class
End Namespace
