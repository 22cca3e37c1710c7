' Stand-in for DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs: lets a handler colour a row.
Namespace DevExpress.XtraGrid.Views.Grid
    Public Class RowStyleEventArgs
        Inherits EventArgs

        Public Property RowHandle As Integer
        Public Property Appearance As DevExpress.Utils.AppearanceObject

        Public Sub New(rowhandle_ As Integer, appearance_ As DevExpress.Utils.AppearanceObject)
            Me.RowHandle = rowhandle_ : Me.Appearance = appearance_
        End Sub
    End Class
End Namespace
