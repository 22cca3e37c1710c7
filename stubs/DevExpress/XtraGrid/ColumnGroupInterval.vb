' Stand-in for DevExpress.XtraGrid.ColumnGroupInterval.
Namespace DevExpress.XtraGrid
    Public Enum ColumnGroupInterval
        [Default]
        Value
        [Date]
        DateMonth
        DateYear
        DateRange
        DisplayText
        Alphabetical
    End Enum
End Namespace
