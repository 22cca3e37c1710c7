' Stand-in for DevExpress.XtraRichEdit.Design.RepositoryItemRichEditStyleEdit: the style list of a rich editor (held only).
Namespace DevExpress.XtraRichEdit.Design
    Public Class RepositoryItemRichEditStyleEdit
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemComboBox

        Public Property Control As RichEditControl
    End Class
End Namespace
