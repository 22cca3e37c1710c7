Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
''' <summary>The entities of an INE complement (OperacionId = the complement's document): ClaveEntidad and Ambito; their accounting ids sit in CLS_ContabilidadBAL's book.</summary>
Public Class CLS_EntidadBAL
    Public Const BookName As String = "ComplementoINEEntidad"
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, BookName, "Entidades del Complemento INE", TemplateVersion,
            {"OperacionId", "NUMERO", "Complemento INE"}, {"ClaveEntidad", "TEXTO", "Clave de la entidad"}, {"Ambito", "TEXTO", "Ámbito"})
    End Function
End Class
End Namespace
