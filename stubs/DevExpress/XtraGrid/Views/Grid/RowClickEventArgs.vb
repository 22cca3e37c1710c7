' Stand-in for DevExpress.XtraGrid.Views.Grid.RowClickEventArgs: a row was clicked.
Namespace DevExpress.XtraGrid.Views.Grid
    Public Class RowClickEventArgs
        Inherits MouseEventArgs

        Public ReadOnly Property RowHandle As Integer

        Public Sub New(e As MouseEventArgs, rowHandle As Integer)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
        End Sub
    End Class
End Namespace
