' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemFontEdit: a combo box of the installed font names.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemFontEdit
        Inherits RepositoryItemComboBox

        Public Sub New()
            For Each f In FontFamily.Families
                Items.Add(f.Name)
            Next
        End Sub
    End Class
End Namespace
