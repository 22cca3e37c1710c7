' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection: multiple selection of a
' grid view's rows through a check-mark column (clicking the column's cell toggles the row, the cell shows it).
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns

Namespace LORVAVEX.MINETRA.WinForms.Common
    Public Class GridCheckMarksSelection
        Private WithEvents View As GridView
        Private ReadOnly Selection As New List(Of Object)
        Public ReadOnly Property CheckMarkColumn As GridColumn

        ''' <summary>A selection not yet attached to a view: nothing is selected (a screen replaces it once its grid exists).</summary>
        Public Sub New()
        End Sub

        Public Sub New(view As GridView)
            Me.View = view
            CheckMarkColumn = view.Columns.AddField("CheckMarkSelection")
            ' Each row's cell tells whether it is selected.
            CheckMarkColumn.UnboundType = DevExpress.Data.UnboundColumnType.Boolean
            CheckMarkColumn.Caption = "Seleccionar"
            CheckMarkColumn.VisibleIndex = 0
        End Sub

        Public ReadOnly Property SelectedCount As Integer
            Get
                Return Selection.Count
            End Get
        End Property

        Public Function GetSelectedRow(index As Integer) As Object
            Return Selection(index)
        End Function

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return Selection.Contains(View.GetRow(rowHandle))
        End Function

        Public Sub SelectRow(rowHandle As Integer, [select] As Boolean)
            Dim row = View.GetRow(rowHandle)
            If row Is Nothing Then Return
            If [select] AndAlso Not Selection.Contains(row) Then Selection.Add(row)
            If Not [select] Then Selection.Remove(row)
        End Sub

        Public Sub SelectAll()
            Selection.Clear()
            For i = 0 To View.DataRowCount - 1
                SelectRow(i, True)
            Next
        End Sub

        Public Sub ClearSelection()
            Selection.Clear()
        End Sub

        Public Function IsSelectedAll() As Boolean
            Return View.DataRowCount > 0 AndAlso Selection.Count = View.DataRowCount
        End Function

        Private Sub View_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles View.RowCellClick
            If e.Column Is CheckMarkColumn Then SelectRow(e.RowHandle, Not IsRowSelected(e.RowHandle)) : View.GridControl?.Invalidate(True)
        End Sub

        Private Sub View_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles View.CustomUnboundColumnData
            If e.Column Is CheckMarkColumn AndAlso e.IsGetData Then e.Value = IsRowSelected(View.GetRowHandle(e.ListSourceRowIndex))
        End Sub
    End Class
End Namespace
