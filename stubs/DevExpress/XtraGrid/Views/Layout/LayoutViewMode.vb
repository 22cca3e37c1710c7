' Stand-in for DevExpress.XtraGrid.Views.Layout.LayoutViewMode.
Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum LayoutViewMode
        SingleRecord
        Row
        Column
        MultiRow
        MultiColumn
        MultiRecord
        Carousel
    End Enum
End Namespace
