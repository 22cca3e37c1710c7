' Stand-in for DevExpress.XtraPivotGrid.PivotGridField: a data field placed in the row, column, filter or data area.
Namespace DevExpress.XtraPivotGrid
    Public Class PivotGridField
        Inherits System.ComponentModel.Component

        Public Property Name As String
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Area As PivotArea = PivotArea.FilterArea
        Public Property AreaIndex As Integer
        Public Property Visible As Boolean = True
        Public Property Width As Integer = 100
        Public Property CellFormat As New DevExpress.Utils.FormatInfo()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property Options As Object = New OptionBag()
    End Class
End Namespace
