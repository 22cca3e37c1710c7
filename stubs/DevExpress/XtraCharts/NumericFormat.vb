' Stand-in for DevExpress.XtraCharts.NumericFormat (how axis and label numbers are written; held only).
Namespace DevExpress.XtraCharts
    Public Enum NumericFormat
        General
        Scientific
        FixedPoint
        Currency
        Percent
        Number
    End Enum
End Namespace
