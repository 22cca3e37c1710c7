' Stand-in for DevExpress.XtraPivotGrid.PivotDrillDownDataSource: the source records summed into one pivot cell.
Namespace DevExpress.XtraPivotGrid
    Public Class PivotDrillDownDataSource
        Private ReadOnly Records As List(Of Object)

        Friend Sub New(records As List(Of Object))
            Me.Records = records
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return Records.Count
            End Get
        End Property

        Public Function GetValue(rowIndex As Integer, fieldName As String) As Object
            Return PivotGridControl.Field(Records(rowIndex), fieldName)
        End Function
    End Class
End Namespace
