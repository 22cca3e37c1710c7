' Defines the derivatives complement book of a withholding through BuildBook: four fields, the
' cumulative gain and deductible loss as numbers plus the version.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Operaciones con Derivados de una retención (NoVersion).</summary>
    Public Class CLS_OperacionesConDerivadosBAL
        Public Const BookName As String = DataLayer.CLS_OperacionesConDerivados_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' The link field's key here is NoVersion, labelled "Retención" like the NoRetencin of
            ' the other complement books.
            Return BuildBook(AssemblyName, BookName, "Operaciones con derivados", TemplateVersion,
                {"NoVersion", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"MontGanAcum", "NUMERO", "Ganancia acumulable"}, {"MontPerdDed", "NUMERO", "Pérdida deducible"})
        End Function
    End Class
End Namespace
