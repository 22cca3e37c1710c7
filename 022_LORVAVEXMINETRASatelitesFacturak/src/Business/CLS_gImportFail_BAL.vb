Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gImportFail: the CFDI an import could not store (UUID, series, folio) and why.</summary>
    Public Class CLS_gImportFail_BAL
        Public Const BookName As String = "gImportFail"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Comprobantes que no pudieron importarse", TemplateVersion, GetType(CLS_gImportFail_Info))
        End Function
    End Class
End Namespace
