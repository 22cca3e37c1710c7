' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo
' (an accounting system the framework posts to, by code, e.g. SINF).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_AccountingSystemInfo
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        ''' <summary>The key of the program section the system is opened for (e.g. Polizas).</summary>
        Public Property Clave As String
    End Class
End Namespace
