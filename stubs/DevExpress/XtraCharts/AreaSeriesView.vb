' Stand-in for DevExpress.XtraCharts.AreaSeriesView: a series drawn filled (bars), with a transparency.
Namespace DevExpress.XtraCharts
    Public Class AreaSeriesView
        Inherits SeriesViewBase
        Implements ISupportTransparency

        Public Property Transparency As Byte Implements ISupportTransparency.Transparency

        Friend Overrides ReadOnly Property Filled As Boolean
            Get
                Return True
            End Get
        End Property
    End Class
End Namespace
