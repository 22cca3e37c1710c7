' Stand-in for the maker's LORVAVEX.EVRERA.Classes.CLS_USUARIO: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.Classes
    Public Class CLS_USUARIO
        Inherits PROCNASA.Classes.CLS_USUARIO
    End Class
End Namespace
