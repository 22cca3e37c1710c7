Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Withholding catalogue book "Claves de retención": Clave and Descripcion, filled from the resource spreadsheet CatalogoRetenciones.</summary>
    Public Class CLS_TipoRetencion_BAL
        Public Const BookName As String = DataLayer.CLS_TipoRetencion_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Claves de retención", TemplateVersion, {"Clave", "TEXTO", "Clave"}, {"Descripcion", "TEXTO", "Descripción"})
        End Function

        ''' <summary>Loads the catalogue's rows when the book is still empty.</summary>
        Public Sub InsertarRegistrosDefault()
            LoadCatalogue(BookName, "CatalogoRetenciones.xls", My.Resources.CatalogoRetenciones)
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return MOD_RetencionBooks.GetOrCreateHelp(BookName, "AYUDA-" & BookName, "Retención")
        End Function

        ''' <summary>The binding (help over the catalogue's Clave and Descripcion) a field bound to this catalogue reads its values through.</summary>
        Public Function GetBindingTable(ByVal BindingField As String) As Integer
            Return (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST).GetBindingId(BookName, "Clave", "Descripcion")
        End Function
    End Class
End Namespace
