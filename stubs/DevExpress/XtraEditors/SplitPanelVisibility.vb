' Stand-in for DevExpress.XtraEditors.SplitPanelVisibility.
Namespace DevExpress.XtraEditors
    Public Enum SplitPanelVisibility
        Both
        Panel1
        Panel2
    End Enum
End Namespace
