' Stand-in for DevExpress.XtraCharts.SimpleDiagramSeriesViewBase: views without axes (pie, doughnut); drawn as bars here.
Namespace DevExpress.XtraCharts
    Public Class SimpleDiagramSeriesViewBase
        Inherits SeriesViewBase

        Friend Overrides ReadOnly Property Filled As Boolean
            Get
                Return True
            End Get
        End Property
    End Class
End Namespace
