' Stand-in for DevExpress.XtraEditors.MemoEdit: a multi-line text box.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class MemoEdit
        Inherits TextEdit

        Protected Overrides Function CreateInner() As Control
            Return New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemMemoEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return CType(PropertiesCore, RepositoryItemMemoEdit)
            End Get
        End Property
    End Class
End Namespace
