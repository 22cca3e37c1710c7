' Defines the mortgage interest complement book of a withholding: nine fields keyed by NoRetencin.
' A SINO flag marks a financial institution's credit; the balance, deductible proportion and
' interest amounts are numbers, and the contract number is text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Intereses Hipotecarios de una retención (NoRetencin).</summary>
    Public Class CLS_InteresesHipotecariosBAL
        Public Const BookName As String = DataLayer.CLS_InteresesHipotecarios_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' The version field's key here is Versoin, so code that reads this book's version by
            ' key needs that spelling.
            Return BuildBook(AssemblyName, BookName, "Intereses hipotecarios", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Versoin", "TEXTO", "Versión"}, {"CreditoDeInstFi", "SINO", "Crédito de institución financiera"}, {"SaldoInsoluto", "NUMERO", "Saldo insoluto"}, {"PropDeducDelCre", "NUMERO", "Proporción deducible del crédito"}, {"MontTotIntNomin", "NUMERO", "Intereses nominales devengados"}, {"MoTotIntNDevYP", "NUMERO", "Intereses nominales devengados y pagados"}, {"MontTotIntRealP", "NUMERO", "Intereses reales pagados deducibles"}, {"NumContrato", "TEXTO", "Número de contrato"})
        End Function
    End Class
End Namespace
