' Stand-in for DevExpress.XtraBars.BarDockControl: the strip along a form edge where a BarManager's bars are docked.
Namespace DevExpress.XtraBars
    Public Class BarDockControl
        Inherits Panel

        Public Property Manager As BarManager

        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
        End Sub
    End Class
End Namespace
