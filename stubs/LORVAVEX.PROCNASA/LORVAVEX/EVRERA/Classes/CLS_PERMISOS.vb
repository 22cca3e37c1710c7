' Stand-in for the maker's LORVAVEX.EVRERA.Classes.CLS_PERMISOS: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.Classes
    Public Class CLS_PERMISOS
        Inherits PROCNASA.Classes.CLS_PERMISOS
    End Class
End Namespace
