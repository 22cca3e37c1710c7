Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
''' <summary>
''' The leyendas fiscales complement of an operation (OperacionId, OperacionBookId): its version
''' in the header and one detail row per legend; see CLS_LeyendasFiscalesInfo and CLS_LeyendaInfo.
''' </summary>
Public Class CLS_LeyendasFiscalesBAL
    Public Const BookName As String = "LeyendasFiscales"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return BuildSectionedBook(AssemblyName, BookName, "Complemento Leyendas Fiscales", TemplateVersion,
            {CLS_LeyendasFiscalesInfo.FieldNames.OperacionId, "NUMERO", "Operación", "E"},
            {CLS_LeyendasFiscalesInfo.FieldNames.OperacionBookId, "NUMERO", "Book de la operación", "E"},
            {CLS_LeyendasFiscalesInfo.FieldNames.Version, "TEXTO", "Versión", "E"},
            {CLS_LeyendaInfo.FieldNames.DisposicionFiscal, "TEXTO", "Disposición fiscal", "D"},
            {CLS_LeyendaInfo.FieldNames.Norma, "TEXTO", "Norma", "D"},
            {CLS_LeyendaInfo.FieldNames.TextoLeyenda, "TEXTO", "Texto de la leyenda", "D"})
    End Function
End Class
End Namespace
