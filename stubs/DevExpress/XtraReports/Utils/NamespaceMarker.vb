' Stand-in for the DevExpress.XtraReports.Utils namespace: the parts import it but use none of its types.
Namespace DevExpress.XtraReports.Utils
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace
