' Stand-in for DevExpress.XtraCharts.PointSeriesLabel: point value labels (held only).
Namespace DevExpress.XtraCharts
    Public Class PointSeriesLabel
        Inherits SeriesLabelBase
    End Class
End Namespace
