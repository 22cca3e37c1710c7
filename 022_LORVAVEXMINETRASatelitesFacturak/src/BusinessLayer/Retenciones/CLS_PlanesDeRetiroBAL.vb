' Defines the retirement plans complement book of a withholding through BuildBook: eleven fields
' keyed by NoRetencin. SINO flags cover the financial system and withdrawals in the prior year and
' in the period; contribution, interest and withdrawal totals are numbers. No catalogue help is
' set on any field.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Planes de Retiro de una retención (NoRetencin).</summary>
    Public Class CLS_PlanesDeRetiroBAL
        Public Const BookName As String = DataLayer.CLS_PlanesDeRetiro_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Planes de retiro", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"SistemaFinanc", "SINO", "Sistema financiero"}, {"MontTotAportAni", "NUMERO", "Aportaciones del año inmediato anterior"}, {"MontIntRealesDe", "NUMERO", "Intereses reales devengados"}, {"HuRetAnioInmAnt", "SINO", "Hubo retiros en el año inmediato anterior"}, {"MontTotRetirado", "NUMERO", "Total retirado"}, {"MontTotExentRet", "NUMERO", "Total exento retirado"}, {"MontTotExedente", "NUMERO", "Total excedente"}, {"HuRetAnioAntPer", "SINO", "Hubo retiros en el periodo"}, {"MontTotRetAnInA", "NUMERO", "Total retirado en el periodo"})
        End Function
    End Class
End Namespace
