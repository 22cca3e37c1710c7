' Stand-in for DevExpress.XtraEditors.Controls.LookUpColumnInfoCollection: the drop-down columns of a look-up.
Namespace DevExpress.XtraEditors.Controls
    Public Class LookUpColumnInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of LookUpColumnInfo)

        Public Sub AddRange(items As LookUpColumnInfo())
            For Each i In items
                Add(i)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As LookUpColumnInfo
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class
End Namespace
