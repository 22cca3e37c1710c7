' Stand-in for DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs: lets a handler colour a cell.
Namespace DevExpress.XtraGrid.Views.Grid
    Public Class RowCellStyleEventArgs
        Inherits EventArgs

        Public Property RowHandle As Integer
        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property CellValue As Object
        Public Property Appearance As DevExpress.Utils.AppearanceObject

        Public Sub New(rowhandle_ As Integer, column_ As DevExpress.XtraGrid.Columns.GridColumn, cellvalue_ As Object, appearance_ As DevExpress.Utils.AppearanceObject)
            Me.RowHandle = rowhandle_ : Me.Column = column_ : Me.CellValue = cellvalue_ : Me.Appearance = appearance_
        End Sub
    End Class
End Namespace
