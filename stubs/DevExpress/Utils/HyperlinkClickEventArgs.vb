' Stand-in for DevExpress.Utils.HyperlinkClickEventArgs: the link (and its text) clicked in an HTML caption.
Namespace DevExpress.Utils
    Public Class HyperlinkClickEventArgs
        Inherits EventArgs

        Public Property Link As String
        Public Property Text As String
    End Class
End Namespace
