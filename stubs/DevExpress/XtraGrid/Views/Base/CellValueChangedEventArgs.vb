' Stand-in for DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs: a cell's value changed.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class CellValueChangedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Settable here; DevExpress exposes these read-only.
        ''' </summary>
        Public Property RowHandle As Integer
        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property Value As Object

        Public Sub New(rowhandle_ As Integer, column_ As DevExpress.XtraGrid.Columns.GridColumn, value_ As Object)
            Me.RowHandle = rowhandle_ : Me.Column = column_ : Me.Value = value_
        End Sub
    End Class
End Namespace
