' Stand-in for DevExpress.XtraLayout.SimpleLabelItem: a layout cell without a control showing its text.
Namespace DevExpress.XtraLayout
    Public Class SimpleLabelItem
        Inherits BaseLayoutItem

    End Class
End Namespace
