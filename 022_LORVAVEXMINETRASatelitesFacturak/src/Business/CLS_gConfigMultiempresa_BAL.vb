Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gConfigMultiempresa: the companies (project, RFC, name) and the folder each one imports from.</summary>
    Public Class CLS_gConfigMultiempresa_BAL
        Public Const BookName As String = "gConfigMultiempresa"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Configuración multiempresa", TemplateVersion, GetType(Entities.Zalrevik.CLS_gConfigMultiempresa_Info))
        End Function
    End Class
End Namespace
