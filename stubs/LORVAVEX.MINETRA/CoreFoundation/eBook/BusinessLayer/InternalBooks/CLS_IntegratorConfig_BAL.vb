' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegratorConfig_BAL (the capture wizard (integrador)).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegratorConfig_BAL
        Public Property ConnectionString As String = ""

        ''' <summary>Verifies the framework tables the capture wizard (integrador) rests on.</summary>
        Public Sub VerifyIntegratorPermits()
            EnsureCatalog(ConnectionString)
        End Sub
    End Class
End Namespace
