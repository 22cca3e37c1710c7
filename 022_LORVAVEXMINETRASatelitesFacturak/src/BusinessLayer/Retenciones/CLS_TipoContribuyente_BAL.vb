Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Withholding catalogue book "Tipos de contribuyente sujeto a retención": Clave and Descripcion, filled from the resource spreadsheet TipoContribuyente.</summary>
    Public Class CLS_TipoContribuyente_BAL
        Public Const BookName As String = DataLayer.CLS_TipoContribuyente_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Tipos de contribuyente sujeto a retención", TemplateVersion, {"Clave", "TEXTO", "Clave"}, {"Descripcion", "TEXTO", "Descripción"})
        End Function

        ''' <summary>Loads the catalogue's rows when the book is still empty.</summary>
        Public Sub InsertarRegistrosDefault()
            LoadCatalogue(BookName, "TipoContribuyente.xls", My.Resources.TipoContribuyente)
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return MOD_RetencionBooks.GetOrCreateHelp(BookName, "AYUDA-" & BookName, "Tipo de contribuyente")
        End Function
    End Class
End Namespace
