' Stand-in for DevExpress.XtraCharts.ScaleType (argument scale of a chart series).
Namespace DevExpress.XtraCharts
    Public Enum ScaleType
        Qualitative
        Numerical
        DateTime
        Auto
    End Enum
End Namespace
