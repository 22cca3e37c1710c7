' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit: settings and drop-down columns of a look-up.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemLookUpEditBase

        Public ReadOnly Property Columns As New Controls.LookUpColumnInfoCollection()
        Public Property AllowDropDownWhenReadOnly As DevExpress.Utils.DefaultBoolean

        ''' <summary>The drop-down is sized by the list itself.</summary>
        Public Sub BestFit()
        End Sub

        Public Sub PopulateColumns()
            Columns.Clear()
            Dim l = Rows()
            If l.Count = 0 Then Return
            For Each p As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(l(0))
                Columns.Add(New Controls.LookUpColumnInfo(p.Name))
            Next
        End Sub
    End Class
End Namespace
