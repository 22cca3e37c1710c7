' Stand-in for DevExpress.XtraGrid.Views.Base.ScrollVisibility.
Namespace DevExpress.XtraGrid.Views.Base
    Public Enum ScrollVisibility
        Auto
        Always
        Never
    End Enum
End Namespace
