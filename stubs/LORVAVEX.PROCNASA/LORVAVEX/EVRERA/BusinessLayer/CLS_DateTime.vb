' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_DateTime: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_DateTime
        Inherits PROCNASA.BusinessLayer.CLS_DateTime
    End Class
End Namespace
