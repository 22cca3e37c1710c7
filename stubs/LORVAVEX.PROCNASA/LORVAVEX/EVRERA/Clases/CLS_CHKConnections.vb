' Stand-in for the maker's LORVAVEX.EVRERA.Clases.CLS_CHKConnections: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.Clases
    Public Class CLS_CHKConnections
        Inherits PROCNASA.Clases.CLS_CHKConnections
    End Class
End Namespace
