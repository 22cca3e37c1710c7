' Stand-in for the DevExpress.XtraPrinting.BarCode namespace: the parts import it but use none of its types.
Namespace DevExpress.XtraPrinting.BarCode
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace
