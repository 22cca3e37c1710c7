Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Withholding catalogue book "Impuestos retenidos (catálogo SAT de impuestos)": Clave and Descripcion, filled from the resource spreadsheet TipoImpuesto.</summary>
    Public Class CLS_TipoImpuesto_BAL
        Public Const BookName As String = DataLayer.CLS_TipoImpuesto_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Impuestos retenidos (catálogo SAT de impuestos)", TemplateVersion, {"Clave", "TEXTO", "Clave"}, {"Descripcion", "TEXTO", "Descripción"})
        End Function

        ''' <summary>Loads the catalogue's rows when the book is still empty.</summary>
        Public Sub InsertarRegistrosDefault()
            LoadCatalogue(BookName, "TipoImpuesto.xls", My.Resources.TipoImpuesto)
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return MOD_RetencionBooks.GetOrCreateHelp(BookName, "AYUDA-" & BookName, "Impuesto")
        End Function
    End Class
End Namespace
