' Defines the trust-lease complement book of a withholding: GetBookStructure passes nine fields to
' BuildBook. The first, NoRetencin, is a number that ties each row to its withholding; the rest
' are the version, the numeric amounts and a text description of other concepts.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Arrendamiento en Fideicomiso de una retención (NoRetencin).</summary>
    Public Class CLS_ArrendamientoenFideicomisoBAL
        ''' <summary>
        ''' Taken from the data layer's constant so both layers open the same book.
        ''' </summary>
        Public Const BookName As String = DataLayer.CLS_ArrendamientoenFideicomiso_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Arrendamiento en fideicomiso", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"PagProvEfecPorF", "NUMERO", "Pago provisional efectuado por el fiduciario"}, {"RendimFideicom", "NUMERO", "Rendimientos del fideicomiso"}, {"DeduccCorresp", "NUMERO", "Deducciones correspondientes"}, {"MontTotRet", "NUMERO", "Monto total retenido"}, {"MontResFiscDist", "NUMERO", "Resultado fiscal distribuido (FIBRAS)"}, {"MontOtrosConcep", "NUMERO", "Otros conceptos distribuidos"}, {"DescrMontOtrosC", "TEXTO", "Descripción de otros conceptos"})
        End Function
    End Class
End Namespace
