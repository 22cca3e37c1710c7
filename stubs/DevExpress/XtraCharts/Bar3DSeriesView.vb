' Stand-in for DevExpress.XtraCharts.Bar3DSeriesView: a series drawn filled (bars), with a transparency.
Namespace DevExpress.XtraCharts
    Public Class Bar3DSeriesView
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
