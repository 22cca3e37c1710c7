' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Encryption
        Inherits PROCNASA.BusinessLayer.CLS_Encryption
    End Class
End Namespace
