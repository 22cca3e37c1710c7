Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
''' <summary>The accounting ids of an entity of the INE complement (OperacionId = the entity's document).</summary>
Public Class CLS_ContabilidadBAL
    Public Const BookName As String = "ComplementoINEContabilidad"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, BookName, "Contabilidad del Complemento INE", TemplateVersion,
            {"OperacionId", "NUMERO", "Entidad"}, {"IdContabilidad", "NUMERO", "Id. contabilidad"})
    End Function
End Class
End Namespace
