Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gGruposComprobantes: the CFDI (UUID, gMaestra record, month, year, RFC, amount) filed in each named group (gGruposNombre).</summary>
    Public Class CLS_GruposComprobantesBAL
        Public Const BookName As String = "gGruposComprobantes"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Comprobantes de los grupos", TemplateVersion, GetType(CLS_GruposComprobantesInfo))
        End Function
    End Class
End Namespace
