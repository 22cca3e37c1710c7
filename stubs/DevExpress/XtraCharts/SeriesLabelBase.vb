' Stand-in for DevExpress.XtraCharts.SeriesLabelBase: the value labels of a series' points (held only).
Namespace DevExpress.XtraCharts
    Public Class SeriesLabelBase
        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
