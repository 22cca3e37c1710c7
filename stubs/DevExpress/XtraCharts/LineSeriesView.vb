' Stand-in for DevExpress.XtraCharts.LineSeriesView: a series drawn as a line.
Namespace DevExpress.XtraCharts
    Public Class LineSeriesView
        Inherits SeriesViewBase
    End Class
End Namespace
