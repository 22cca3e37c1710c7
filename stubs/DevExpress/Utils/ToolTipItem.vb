' Stand-in for DevExpress.Utils.ToolTipItem: a line of a SuperToolTip.
Namespace DevExpress.Utils
    Public Class ToolTipItem
        Inherits BaseToolTipItem
    End Class
End Namespace
