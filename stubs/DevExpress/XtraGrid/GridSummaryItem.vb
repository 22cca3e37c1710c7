' Stand-in for DevExpress.XtraGrid.GridSummaryItem: a total (sum, count...) over a field of the shown rows.
Imports DevExpress.Data

Namespace DevExpress.XtraGrid
    Public Class GridSummaryItem
        Public Property SummaryType As SummaryItemType = SummaryItemType.None
        Public Property FieldName As String = ""
        Public Property DisplayFormat As String = ""
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(summaryType As SummaryItemType, Optional fieldName As String = "", Optional displayFormat As String = "")
            Me.SummaryType = summaryType : Me.FieldName = If(fieldName, "") : Me.DisplayFormat = If(displayFormat, "")
        End Sub

        ''' <summary>The summary value over the given values.</summary>
        Public Function Compute(values As IEnumerable(Of Object)) As Object
            Dim nums = values.Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull)
            Select Case SummaryType
                Case SummaryItemType.Count : Return nums.Count()
                Case SummaryItemType.Sum : Return nums.Sum(Function(v) Convert.ToDecimal(v))
                Case SummaryItemType.Average : Return If(nums.Any(), nums.Average(Function(v) CDec(v)), 0D)
                Case SummaryItemType.Min : Return nums.Min()
                Case SummaryItemType.Max : Return nums.Max()
                ' A Custom summary gives Nothing here; DevExpress computes it through the view's
                ' CustomSummaryCalculate event.
                Case Else : Return Nothing
            End Select
        End Function
    End Class
End Namespace
