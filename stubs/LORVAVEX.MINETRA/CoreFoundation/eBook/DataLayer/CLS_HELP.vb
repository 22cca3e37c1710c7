' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP (data access of the helps, dbTAB_EST).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_HELP
        Inherits CLS_TAB_EST
    End Class
End Namespace
