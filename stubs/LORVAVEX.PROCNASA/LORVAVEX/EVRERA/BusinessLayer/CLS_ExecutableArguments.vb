' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_ExecutableArguments: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_ExecutableArguments
        Inherits PROCNASA.BusinessLayer.CLS_ExecutableArguments
    End Class
End Namespace
