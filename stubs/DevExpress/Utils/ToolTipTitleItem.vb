' Stand-in for DevExpress.Utils.ToolTipTitleItem: a line of a SuperToolTip.
Namespace DevExpress.Utils
    Public Class ToolTipTitleItem
        Inherits BaseToolTipItem
    End Class
End Namespace
