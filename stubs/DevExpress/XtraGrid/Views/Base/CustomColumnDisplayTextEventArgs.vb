' Stand-in for DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs: lets a handler change the text a cell shows.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class CustomColumnDisplayTextEventArgs
        Inherits EventArgs

        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property Value As Object
        Public Property DisplayText As String
        Public Property ListSourceRowIndex As Integer

        Public Sub New(column_ As DevExpress.XtraGrid.Columns.GridColumn, value_ As Object, displaytext_ As String, listsourcerowindex_ As Integer)
            Me.Column = column_ : Me.Value = value_ : Me.DisplayText = displaytext_ : Me.ListSourceRowIndex = listsourcerowindex_
        End Sub
    End Class
End Namespace
