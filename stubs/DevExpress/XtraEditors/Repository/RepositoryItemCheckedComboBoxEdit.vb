' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit: the checkable items of a checked combo.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemCheckedComboBoxEdit
        Inherits RepositoryItemPopupBase

        ''' <summary>
        ''' A plain List here, not the DevExpress item collection.
        ''' </summary>
        Public ReadOnly Property Items As New List(Of Controls.CheckedListBoxItem)
        Public Property SeparatorChar As Char = ","c
        Public Property DataSource As Object
        Public Property DisplayMember As String
        Public Property ValueMember As String
    End Class
End Namespace
