' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_EventLog
        Inherits PROCNASA.BusinessLayer.CLS_EventLog
    End Class
End Namespace
