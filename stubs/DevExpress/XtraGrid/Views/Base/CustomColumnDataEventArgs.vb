' Stand-in for DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs: asks a handler for an unbound column's value.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class CustomColumnDataEventArgs
        Inherits EventArgs

        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property ListSourceRowIndex As Integer
        Public Property Value As Object
        ''' <summary>
        ''' IsSetData is missing here; XtraGrid also has it for events that write a value.
        ''' </summary>
        Public Property IsGetData As Boolean

        Public Sub New(column_ As DevExpress.XtraGrid.Columns.GridColumn, listsourcerowindex_ As Integer, value_ As Object, isgetdata_ As Boolean)
            Me.Column = column_ : Me.ListSourceRowIndex = listsourcerowindex_ : Me.Value = value_ : Me.IsGetData = isgetdata_
        End Sub
    End Class
End Namespace
