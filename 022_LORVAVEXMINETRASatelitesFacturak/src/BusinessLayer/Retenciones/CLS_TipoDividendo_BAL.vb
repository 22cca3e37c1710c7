Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Withholding catalogue book "Tipos de dividendo o utilidad distribuida": Clave and Descripcion, filled from the resource spreadsheet DIvidendosoUtilidades.</summary>
    Public Class CLS_TipoDividendo_BAL
        Public Const BookName As String = DataLayer.CLS_TipoDividendo_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Tipos de dividendo o utilidad distribuida", TemplateVersion, {"Clave", "TEXTO", "Clave"}, {"Descripcion", "TEXTO", "Descripción"})
        End Function

        ''' <summary>Loads the catalogue's rows when the book is still empty.</summary>
        Public Sub InsertarRegistrosDefault()
            LoadCatalogue(BookName, "DIvidendosoUtilidades.xls", My.Resources.DIvidendosoUtilidades)
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return MOD_RetencionBooks.GetOrCreateHelp(BookName, "AYUDA-" & BookName, "Tipo de dividendo")
        End Function
    End Class
End Namespace
