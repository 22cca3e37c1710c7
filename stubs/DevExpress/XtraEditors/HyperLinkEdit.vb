' Stand-in for DevExpress.XtraEditors.HyperLinkEdit: shows its value as a link; a click raises OpenLink.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class HyperLinkEdit
        Inherits BaseEdit

        Public Event OpenLink As EventHandler(Of Controls.OpenLinkEventArgs)

        Public Sub New()
            ' This handler never opens the link itself or reads Handled, unlike DevExpress, which
            ' launches the link unless Handled is set.
            AddHandler CType(Inner, LinkLabel).LinkClicked, Sub()
                                                                 Dim e As New Controls.OpenLinkEventArgs(EditValue)
                                                                 RaiseEvent OpenLink(Me, e)
                                                                 Properties.RaiseOpenLink(Me, e)
                                                             End Sub
        End Sub

        Protected Overrides Function CreateInner() As Control
            Return New LinkLabel()
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemHyperLinkEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemHyperLinkEdit
            Get
                Return CType(PropertiesCore, RepositoryItemHyperLinkEdit)
            End Get
        End Property

        Protected Overrides Sub ShowValueCore(value As Object)
            Inner.Text = If(String.IsNullOrEmpty(Properties.Caption), FormatValue(value), Properties.Caption)
        End Sub
    End Class
End Namespace
