' Defines the interest complement book of a withholding: eight fields keyed by NoRetencin. Three
' are SINO yes-or-no flags for the financial system, the AORE withdrawal and a derived operation.
' The nominal interest, real interest and loss are numbers.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Intereses de una retención (NoRetencin).</summary>
    Public Class CLS_InteresesBAL
        Public Const BookName As String = DataLayer.CLS_Intereses_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Intereses", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"Sistemafinancie", "SINO", "Sistema financiero"}, {"RetiroAORESRetI", "SINO", "Retiro de AORE"}, {"Operacinderivad", "SINO", "Operación financiera derivada"}, {"InteresNominal", "NUMERO", "Interés nominal"}, {"Interesreal", "NUMERO", "Interés real"}, {"Perdida", "NUMERO", "Pérdida"})
        End Function
    End Class
End Namespace
