' Stand-in for DevExpress.XtraGrid.Views.Layout.Events.LayoutViewCardStyleEventArgs: lets a handler colour a record's card.
Namespace DevExpress.XtraGrid.Views.Layout.Events
    Public Class LayoutViewCardStyleEventArgs
        Inherits EventArgs

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As DevExpress.Utils.AppearanceObject

        Public Sub New(rowHandle As Integer, appearance As DevExpress.Utils.AppearanceObject)
            Me.RowHandle = rowHandle : Me.Appearance = appearance
        End Sub
    End Class
End Namespace
