' Stand-in for DevExpress.XtraGrid.Views.Layout.ScrollBarOrientation.
Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum ScrollBarOrientation
        [Default]
        Horizontal
        Vertical
    End Enum
End Namespace
