' Stand-in for DevExpress.XtraEditors.MarqueeProgressBarControl: a progress bar that keeps moving while work runs.
Namespace DevExpress.XtraEditors
    Public Class MarqueeProgressBarControl
        Inherits ProgressBarControl

        Public Sub New()
            Bar.Style = ProgressBarStyle.Marquee
        End Sub
    End Class
End Namespace
