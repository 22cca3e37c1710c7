' Stand-in for DevExpress.XtraPivotGrid.PivotCellEventArgs: a pivot cell (its data field, value and source records).
Namespace DevExpress.XtraPivotGrid
    Public Class PivotCellEventArgs
        Inherits EventArgs

        Public ReadOnly Property DataField As PivotGridField
        Public ReadOnly Property Value As Object
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property RowIndex As Integer
        Friend ReadOnly Records As List(Of Object)

        Friend Sub New(dataField As PivotGridField, value As Object, columnIndex As Integer, rowIndex As Integer, records As List(Of Object))
            Me.DataField = dataField : Me.Value = value : Me.ColumnIndex = columnIndex : Me.RowIndex = rowIndex : Me.Records = records
        End Sub

        Public Function CreateDrillDownDataSource() As PivotDrillDownDataSource
            Return New PivotDrillDownDataSource(If(Records, New List(Of Object)))
        End Function
    End Class
End Namespace
