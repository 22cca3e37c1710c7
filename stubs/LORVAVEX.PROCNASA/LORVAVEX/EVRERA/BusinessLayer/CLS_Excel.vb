' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Excel: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Excel
        Inherits PROCNASA.BusinessLayer.CLS_Excel
    End Class
End Namespace
