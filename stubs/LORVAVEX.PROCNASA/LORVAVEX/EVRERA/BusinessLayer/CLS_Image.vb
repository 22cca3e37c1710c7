' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Image: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Image
        Inherits PROCNASA.BusinessLayer.CLS_Image
    End Class
End Namespace
