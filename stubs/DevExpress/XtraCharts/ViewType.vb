' Stand-in for DevExpress.XtraCharts.ViewType (kind of series view).
Namespace DevExpress.XtraCharts
    ''' <summary>
    ''' Lists fewer view kinds than DevExpress's ViewType, which also has funnel, Gantt and stock
    ''' views.
    ''' </summary>
    Public Enum ViewType
        Bar
        StackedBar
        FullStackedBar
        SideBySideStackedBar
        Pie
        Doughnut
        Point
        Bubble
        Line
        StepLine
        Spline
        ScatterLine
        Area
        StackedArea
        FullStackedArea
        SplineArea
        Bar3D
        Pie3D
        Line3D
        Area3D
        RadarPoint
        RadarLine
        RadarArea
    End Enum
End Namespace
