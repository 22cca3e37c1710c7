' Stand-in for DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs: the row focus moved.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs

        Public Property PrevFocusedRowHandle As Integer
        Public Property FocusedRowHandle As Integer

        Public Sub New(prevfocusedrowhandle_ As Integer, focusedrowhandle_ As Integer)
            Me.PrevFocusedRowHandle = prevfocusedrowhandle_ : Me.FocusedRowHandle = focusedrowhandle_
        End Sub
    End Class
End Namespace
