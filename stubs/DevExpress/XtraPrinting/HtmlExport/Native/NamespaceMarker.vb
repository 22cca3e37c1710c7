' Stand-in for the DevExpress.XtraPrinting.HtmlExport.Native namespace: the parts import it but use none of its types.
Namespace DevExpress.XtraPrinting.HtmlExport.Native
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace
