' Stand-in for DevExpress.XtraEditors.GridLookUpEdit: a look-up editor (see LookUpEditBase).
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class GridLookUpEdit
        Inherits LookUpEditBase

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemGridLookUpEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemGridLookUpEdit
            Get
                Return CType(PropertiesCore, RepositoryItemGridLookUpEdit)
            End Get
        End Property
    End Class
End Namespace
