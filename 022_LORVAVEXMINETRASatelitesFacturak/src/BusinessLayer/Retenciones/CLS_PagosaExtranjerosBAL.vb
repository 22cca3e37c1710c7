' Defines the foreign-payments complement book of a withholding and links two of its text fields
' to catalogues. GetBookStructure builds nine fields keyed by NoRetencin. VerifyHelpInFields puts
' the country help from CLS_Pais_BAL on PaisDeResidPara and the taxpayer-type help from
' CLS_TipoContribuyente_BAL on ConceptoPago.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Pagos a Extranjeros de una retención (NoRetencin).</summary>
    Public Class CLS_PagosaExtranjerosBAL
        Public Const BookName As String = DataLayer.CLS_PagosaExtranjeros_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Pagos a extranjeros", TemplateVersion,
                {"NoRetencin", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"EsBenefEfectDelCobro", "SINO", "Es beneficiario efectivo del cobro"}, {"PaisDeResidPara", "TEXTO", "País de residencia para efectos fiscales"}, {"ConceptoPago", "TEXTO", "Concepto de pago (tipo de contribuyente)"}, {"DescripcionConc", "TEXTO", "Descripción del concepto"}, {"RFC", "TEXTO", "RFC del beneficiario"}, {"CURP", "TEXTO", "CURP del beneficiario"}, {"NomDenRazSocB", "TEXTO", "Nombre o razón social del beneficiario"})
        End Function

        ''' <summary>Links the catalogue helps to the fields that take their keys; False when a field or its help is missing.</summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim ok As Boolean = True
            ' Each call comes before AndAlso, so both links are always tried. If the country link
            ' returns False, ok stays False and the ConceptoPago link still runs.
            ok = SetFieldHelp(BookName, "PaisDeResidPara", (New CLS_Pais_BAL).GetOrCreateHelp()) AndAlso ok
            ok = SetFieldHelp(BookName, "ConceptoPago", (New CLS_TipoContribuyente_BAL).GetOrCreateHelp()) AndAlso ok
            Return ok
        End Function
    End Class
End Namespace
