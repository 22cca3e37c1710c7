' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemTextEdit: settings of a text editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Public Property PasswordChar As Char
        Public Property UseSystemPasswordChar As Boolean
        Public Property MaxLength As Integer
        Public Property CharacterCasing As CharacterCasing
        Public Property ValidateOnEnterKey As Boolean
    End Class
End Namespace
