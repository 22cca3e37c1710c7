' Stand-in for DevExpress.XtraEditors.SplitCollapsePanel.
Namespace DevExpress.XtraEditors
    Public Enum SplitCollapsePanel
        None
        Panel1
        Panel2
    End Enum
End Namespace
