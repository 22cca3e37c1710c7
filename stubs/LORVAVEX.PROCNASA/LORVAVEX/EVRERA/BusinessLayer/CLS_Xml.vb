' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Xml: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Xml
        Inherits PROCNASA.BusinessLayer.CLS_Xml
    End Class
End Namespace
