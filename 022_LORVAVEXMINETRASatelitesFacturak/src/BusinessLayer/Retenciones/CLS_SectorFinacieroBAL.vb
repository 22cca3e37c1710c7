' Defines the financial sector complement book of a withholding: five fields keyed by NoRetencion.
' The trust's identifier, name and purpose are text, built through BuildBook with no catalogue
' help.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Complemento Sector Financiero de una retención (NoRetencion).</summary>
    Public Class CLS_SectorFinacieroBAL
        ''' <summary>
        ''' Read from the data layer's constant so both layers name the same book.
        ''' </summary>
        Public Const BookName As String = DataLayer.CLS_SectorFinaciero_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Sector financiero", TemplateVersion,
                {"NoRetencion", "NUMERO", "Retención"}, {"Version", "TEXTO", "Versión"}, {"IdFideicom", "TEXTO", "Identificador del fideicomiso"}, {"NomFideicom", "TEXTO", "Nombre del fideicomiso"}, {"DescripFideicom", "TEXTO", "Objeto del fideicomiso"})
        End Function
    End Class
End Namespace
