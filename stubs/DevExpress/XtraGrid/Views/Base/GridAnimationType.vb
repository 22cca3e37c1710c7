' Stand-in for DevExpress.XtraGrid.Views.Base.GridAnimationType.
Namespace DevExpress.XtraGrid.Views.Base
    Public Enum GridAnimationType
        [Default]
        NeverAnimate
        AnimateAllContent
        AnimateFocusedItem
    End Enum
End Namespace
