' Stand-in for DevExpress.XtraVerticalGrid.Rows.RowProperties: caption, bound field, value and editor of a vertical-grid row.
Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class RowProperties
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property Value As Object
        Public Property AllowEdit As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property RowEdit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Property Format As New DevExpress.Utils.FormatInfo()
    End Class
End Namespace
