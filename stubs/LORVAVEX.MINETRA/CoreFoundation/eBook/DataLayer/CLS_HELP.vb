' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP (data access of the helps, dbTAB_EST). It is
' kept in a module so that files importing both layers reach the business class CLS_HELP by its bare name.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Module HelpDataLayer
        Public Class CLS_HELP
            Inherits CLS_TAB_EST
        End Class
    End Module
End Namespace
