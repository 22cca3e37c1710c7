' Stand-in for DevExpress.XtraEditors.SplitFixedPanel.
Namespace DevExpress.XtraEditors
    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum
End Namespace
