' Stand-in for DevExpress.XtraPivotGrid.PivotArea (where a pivot field is placed).
Namespace DevExpress.XtraPivotGrid
    Public Enum PivotArea
        RowArea
        ColumnArea
        FilterArea
        DataArea
    End Enum
End Namespace
