Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
''' <summary>
''' The INE complement of an operation (OperacionId): version, process and committee types and the
''' accounting id; its entities hang from it in CLS_EntidadBAL's book.
''' </summary>
Public Class CLS_INEBAL
    Public Const BookName As String = "ComplementoINE"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, BookName, "Complemento INE", TemplateVersion,
            {"OperacionId", "NUMERO", "Operación"}, {"Version", "TEXTO", "Versión"}, {"TipoProceso", "TEXTO", "Tipo de proceso"},
            {"TipoComite", "TEXTO", "Tipo de comité"}, {"IdContabilidad", "NUMERO", "Id. contabilidad"})
    End Function
End Class
End Namespace
