' Stand-in for DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs: a cell was clicked.
Namespace DevExpress.XtraGrid.Views.Grid
    Public Class RowCellClickEventArgs
        Inherits EventArgs

        Public Property RowHandle As Integer
        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property CellValue As Object
        Public Property Clicks As Integer
        Public Property Button As MouseButtons

        Public Sub New(rowhandle_ As Integer, column_ As DevExpress.XtraGrid.Columns.GridColumn, cellvalue_ As Object, clicks_ As Integer, button_ As MouseButtons)
            Me.RowHandle = rowhandle_ : Me.Column = column_ : Me.CellValue = cellvalue_ : Me.Clicks = clicks_ : Me.Button = button_
        End Sub
    End Class
End Namespace
