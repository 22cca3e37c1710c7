' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit: settings of a link editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit

        Public Property Caption As String
        Public Property SingleClick As Boolean
        Public Event OpenLink As EventHandler(Of Controls.OpenLinkEventArgs)

        Friend Sub RaiseOpenLink(sender As Object, e As Controls.OpenLinkEventArgs)
            RaiseEvent OpenLink(sender, e)
        End Sub
    End Class
End Namespace
