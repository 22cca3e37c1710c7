' Stand-in for the DevExpress.Printing namespace: the parts import it but use none of its types.
Namespace DevExpress.Printing
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace
