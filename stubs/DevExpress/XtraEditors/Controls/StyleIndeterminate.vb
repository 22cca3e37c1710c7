' Stand-in for DevExpress.XtraEditors.Controls.StyleIndeterminate.
Namespace DevExpress.XtraEditors.Controls
    Public Enum StyleIndeterminate
        Unchecked
        Grayed
        Inactive
    End Enum
End Namespace
