' Stand-in for the maker's LORVAVEX.EVRERA.DataAccess.SqlHelper: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.DataAccess
    Public Class SqlHelper
        Inherits PROCNASA.DataAccess.SqlHelper
    End Class
End Namespace
