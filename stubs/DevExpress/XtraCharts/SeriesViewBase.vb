' Stand-in for DevExpress.XtraCharts.SeriesViewBase: how a series is drawn (lines, or filled bars for bar/area views).
Namespace DevExpress.XtraCharts
    Public Class SeriesViewBase
        Friend Overridable ReadOnly Property Filled As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
