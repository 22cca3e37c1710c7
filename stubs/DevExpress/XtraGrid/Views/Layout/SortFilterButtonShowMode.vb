' Stand-in for DevExpress.XtraGrid.Views.Layout.SortFilterButtonShowMode.
Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum SortFilterButtonShowMode
        [Default]
        Nowhere
        WhileHover
        Always
    End Enum
End Namespace
