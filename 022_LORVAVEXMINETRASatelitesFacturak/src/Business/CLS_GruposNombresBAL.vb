Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gGruposNombre: the named groups of CFDI, with the month and year they cover.</summary>
    Public Class CLS_GruposNombresBAL
        Public Const BookName As String = "gGruposNombre"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Grupos de comprobantes", TemplateVersion, GetType(CLS_GruposNombresInfo))
        End Function
    End Class
End Namespace
