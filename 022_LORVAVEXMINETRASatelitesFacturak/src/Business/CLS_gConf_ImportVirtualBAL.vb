Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gConf_ImportVirtual: each import from an origin book into a destination book (and the procedure run), with its field map in the detail (origin field, destination field).</summary>
    Public Class CLS_gConf_ImportVirtualBAL
        Public Const BookName As String = "gConf_ImportVirtual"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Configuración de importación virtual", TemplateVersion, GetType(CLS_gConf_ImportVirtualInfo), GetType(CLS_gConf_ImportVirtualDETInfo))
        End Function
    End Class
End Namespace
