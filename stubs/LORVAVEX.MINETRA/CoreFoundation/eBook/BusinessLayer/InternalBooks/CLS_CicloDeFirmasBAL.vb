' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL (the signature cycle (ciclo de firmas)).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_CicloDeFirmasBAL
        Public Property ConnectionString As String = ""

        ''' <summary>Verifies the framework tables the signature cycle (ciclo de firmas) rests on.</summary>
        Public Sub VerificaPermisivoCicloFirmas()
            EnsureCatalog(ConnectionString)
        End Sub
    End Class
End Namespace
