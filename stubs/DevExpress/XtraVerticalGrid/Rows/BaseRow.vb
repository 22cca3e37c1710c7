' Stand-in for DevExpress.XtraVerticalGrid.Rows.BaseRow: a row of a vertical grid, with child rows.
Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class BaseRow
        Inherits System.ComponentModel.Component

        Public Property Name As String
        Public Property Visible As Boolean = True
        Public Property Height As Integer
        Public ReadOnly Property Properties As New RowProperties()
        Public ReadOnly Property ChildRows As New VGridRows()
        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
