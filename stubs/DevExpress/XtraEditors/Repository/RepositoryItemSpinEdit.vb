' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit: range and step of a numeric editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit

        Public Property MinValue As Decimal
        Public Property MaxValue As Decimal
        Public Property Increment As Decimal = 1
        Public Property IsFloatValue As Boolean = True
        Public Property AllowNullInput As DevExpress.Utils.DefaultBoolean
    End Class
End Namespace
