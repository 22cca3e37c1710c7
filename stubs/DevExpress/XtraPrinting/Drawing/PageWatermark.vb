' Stand-in for DevExpress.XtraPrinting.Drawing.PageWatermark: text printed across each page.
Namespace DevExpress.XtraPrinting.Drawing
    Public Class PageWatermark
        Public Property Text As String = ""
        Public Property Font As Font
        Public Property ForeColor As Color
    End Class
End Namespace
