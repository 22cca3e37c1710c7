' Stand-in for DevExpress.XtraBars.BarLargeButtonItem: a bar button shown with a large image above its caption.
Namespace DevExpress.XtraBars
    Public Class BarLargeButtonItem
        Inherits BarButtonItem

        Public Property CaptionAlignment As BarItemCaptionAlignment
        Public Property MinSize As Size
        Public Property ShowCaptionOnBar As Boolean = True
    End Class
End Namespace
