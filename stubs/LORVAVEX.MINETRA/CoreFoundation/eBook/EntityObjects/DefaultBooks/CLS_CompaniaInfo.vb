' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_CompaniaInfo
        Public Property Rfc As String = ""
        Public Property RazonSocial As String = ""
        Public Property DomicilioFical As New CLS_DomicilioFiscalInfo
        Public Property NombreComercial As String = ""
        Public Property Id As Integer
        Public Property Telefono As String = ""
    End Class
End Namespace
