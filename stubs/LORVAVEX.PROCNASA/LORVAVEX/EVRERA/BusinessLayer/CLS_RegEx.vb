' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_RegEx: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_RegEx
        Inherits PROCNASA.BusinessLayer.CLS_RegEx
    End Class
End Namespace
