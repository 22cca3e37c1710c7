' Defines the non-business trust complement book of a withholding through BuildBook: eleven fields
' keyed by NoRetencin. They cover period income with its proportional part and concept, period
' expenses with theirs, and the withholding tied to the payment with its description. No field
' here gets a catalogue help.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Fideicomiso no Empresarial de una retención (NoRetencin).</summary>
    Public Class CLS_FideicomisoNoEmpresarialBAL
        ''' <summary>
        ''' Shared with the data layer's constant, so renaming the book happens in one place.
        ''' </summary>
        Public Const BookName As String = DataLayer.CLS_FideicomisoNoEmpresarial_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Fideicomiso no empresarial", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"MontTotEntradas", "NUMERO", "Ingresos del periodo"}, {"PartPropAcumDel", "NUMERO", "Parte proporcional acumulable"}, {"PropDelMontTot", "NUMERO", "Proporción del monto total"}, {"ConceptoIngresos", "TEXTO", "Concepto de los ingresos"}, {"MontTotEgresPer", "NUMERO", "Egresos del periodo"}, {"PartPropDelFide", "NUMERO", "Parte proporcional del fideicomiso"}, {"ConceptoEgresos", "TEXTO", "Concepto de los egresos"}, {"MontRetRelPagFi", "NUMERO", "Retención relacionada con el pago"}, {"DescRetRelPagFi", "TEXTO", "Descripción de la retención"})
        End Function
    End Class
End Namespace
