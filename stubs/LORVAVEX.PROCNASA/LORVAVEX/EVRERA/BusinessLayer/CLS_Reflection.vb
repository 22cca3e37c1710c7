' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Reflection: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Reflection
        Inherits PROCNASA.BusinessLayer.CLS_Reflection
    End Class
End Namespace
