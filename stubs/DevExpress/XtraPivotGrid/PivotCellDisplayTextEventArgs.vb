' Stand-in for DevExpress.XtraPivotGrid.PivotCellDisplayTextEventArgs: lets a handler change the text of a pivot cell.
Namespace DevExpress.XtraPivotGrid
    Public Class PivotCellDisplayTextEventArgs
        Inherits PivotCellEventArgs

        Public Property DisplayText As String

        Friend Sub New(cell As PivotCellEventArgs, displayText As String)
            MyBase.New(cell.DataField, cell.Value, cell.ColumnIndex, cell.RowIndex, cell.Records)
            Me.DisplayText = displayText
        End Sub
    End Class
End Namespace
