' Stand-in for DevExpress.XtraEditors.LookUpEdit: a look-up editor (see LookUpEditBase).
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class LookUpEdit
        Inherits LookUpEditBase

        ''' <summary>
        ''' Changes made between BeginUpdate and EndUpdate still notify editors at once in this
        ''' stub, unlike DevExpress, which holds change notifications until EndUpdate.
        ''' </summary>
        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemLookUpEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return CType(PropertiesCore, RepositoryItemLookUpEdit)
            End Get
        End Property
    End Class
End Namespace
