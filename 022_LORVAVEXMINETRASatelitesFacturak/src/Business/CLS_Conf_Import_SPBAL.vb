Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book Conf_Import_SP: the ERP (Oracle) connection, package, function and procedure the FenreVik import uses.</summary>
    Public Class CLS_Conf_Import_SPBAL
        Public Const BookName As String = "Conf_Import_SP"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Configuración de importación desde el ERP", TemplateVersion, GetType(CLS_Conf_Import_SPInfo))
        End Function
    End Class
End Namespace
