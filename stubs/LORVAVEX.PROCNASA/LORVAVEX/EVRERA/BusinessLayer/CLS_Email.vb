' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Email: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Email
        Inherits PROCNASA.BusinessLayer.CLS_Email
    End Class
End Namespace
