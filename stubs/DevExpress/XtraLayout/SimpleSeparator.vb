' Stand-in for DevExpress.XtraLayout.SimpleSeparator: a layout cell without a control (space, line or splitter).
Namespace DevExpress.XtraLayout
    Public Class SimpleSeparator
        Inherits BaseLayoutItem

        Public Sub New()
            TextVisible = False
        End Sub
    End Class
End Namespace
