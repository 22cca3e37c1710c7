' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_FileAccess
        Inherits PROCNASA.BusinessLayer.CLS_FileAccess
    End Class
End Namespace
