' Stand-in for DevExpress.XtraPrinting.HtmlExport.Native.DXHttpUtility: URL-encodes text for a query string.
Namespace DevExpress.XtraPrinting.HtmlExport.Native
    Public NotInheritable Class DXHttpUtility
        Public Shared Function UrlEncodeToUnicodeCompatible(ByVal text As String) As String
            Return Uri.EscapeDataString(If(text, ""))
        End Function
    End Class
End Namespace
