' Defines the dividends complement book of a withholding and links its one catalogue field.
' GetBookStructure builds eleven fields keyed by NoRetencin. VerifyHelpInFields puts the
' CLS_TipoDividendo_BAL help on MontISRAcredRet, a text field labelled as the dividend or profit
' type.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Dividendos de una retención (NoRetencin).</summary>
    Public Class CLS_DividendosBAL
        Public Const BookName As String = DataLayer.CLS_Dividendos_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Dividendos", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"TipoSocDistrDiv", "TEXTO", "Tipo de sociedad que distribuye"}, {"MontISRAcredRet", "TEXTO", "Tipo de dividendo o utilidad"}, {"MontISRAcredNal", "NUMERO", "ISR acreditable nacional"}, {"MontISRAcrRetEx", "NUMERO", "ISR acreditable retenido en México"}, {"ImporteExtranje", "NUMERO", "ISR acreditable retenido en el extranjero"}, {"MontRetExtDivEx", "NUMERO", "Retención en el extranjero"}, {"MontDivAcumNal", "NUMERO", "Dividendo acumulable nacional"}, {"MontDivAcumExt", "NUMERO", "Dividendo acumulable extranjero"}, {"ProporcionRem", "NUMERO", "Proporción del remanente"})
        End Function

        ''' <summary>Links the catalogue helps to the fields that take their keys; False when a field or its help is missing.</summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim ok As Boolean = True
            ' SetFieldHelp sits before AndAlso, so it always runs. With ok on the left, a False
            ' from an earlier link would skip every later one. ok only records that some link
            ' failed.
            ok = SetFieldHelp(BookName, "MontISRAcredRet", (New CLS_TipoDividendo_BAL).GetOrCreateHelp()) AndAlso ok
            Return ok
        End Function
    End Class
End Namespace
