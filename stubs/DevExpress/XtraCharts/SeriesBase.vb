' Stand-in for DevExpress.XtraCharts.SeriesBase: the settings shared by series (view, labels, argument scale).
Namespace DevExpress.XtraCharts
    Public Class SeriesBase
        Public Property ArgumentScaleType As ScaleType
        Public Property CrosshairLabelPattern As String
        Public Property Label As SeriesLabelBase
        Public Property LabelsVisibility As DevExpress.Utils.DefaultBoolean
        Public Property LegendPointOptions As PointOptions
        Public Property SynchronizePointOptions As Boolean
        Public Property ValueDataMembersSerializable As String
        Public Property View As SeriesViewBase = New LineSeriesView()

        ''' <summary>Switches the series to the view of the given type (bar, area and pie kinds are drawn filled).</summary>
        Public Sub ChangeView(viewType As ViewType)
            Dim n = viewType.ToString()
            View = If(n.Contains("Area"), CType(New AreaSeriesView(), SeriesViewBase),
                   If(n.Contains("Bar"), New Bar3DSeriesView(), If(n.Contains("Pie") OrElse n.Contains("Doughnut"), New SimpleDiagramSeriesViewBase(), New LineSeriesView())))
        End Sub
    End Class
End Namespace
