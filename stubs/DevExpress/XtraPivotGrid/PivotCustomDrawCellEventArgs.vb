' Stand-in for DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs: lets a handler colour a pivot cell.
Namespace DevExpress.XtraPivotGrid
    Public Class PivotCustomDrawCellEventArgs
        Inherits PivotCellEventArgs

        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject()
        Public Property Handled As Boolean

        Friend Sub New(cell As PivotCellEventArgs)
            MyBase.New(cell.DataField, cell.Value, cell.ColumnIndex, cell.RowIndex, cell.Records)
        End Sub
    End Class
End Namespace
