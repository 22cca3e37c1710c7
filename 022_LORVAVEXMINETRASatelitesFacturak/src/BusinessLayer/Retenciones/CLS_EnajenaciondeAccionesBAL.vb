' Defines the share-sale complement book of a withholding through BuildBook. It has five fields
' keyed by NoRetencin: ContratoInterme is text, Ganancia and Perdida are numbers, and no field
' gets a catalogue help.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Enajenación de Acciones de una retención (NoRetencin).</summary>
    Public Class CLS_EnajenaciondeAccionesBAL
        Public Const BookName As String = DataLayer.CLS_EnajenaciondeAcciones_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Enajenación de acciones", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"ContratoInterme", "TEXTO", "Contrato de intermediación"}, {"Ganancia", "NUMERO", "Ganancia"}, {"Perdida", "NUMERO", "Pérdida"})
        End Function
    End Class
End Namespace
