' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
' (a signature cycle over a book's documents, a document of the internal book iCicloDeFirmas).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_CicloDeFirmasInfo
        Public Enum eTipoDeCiclo
            FirmaDigital
            Flujo
        End Enum
        Public Property Id As Integer
        Public Property BookId As Integer
        Public Property Clave As String = ""
        Public Property Descripcion As String = ""
        Public Property Nombre As String = ""
        Public Property TipodeCiclo As eTipoDeCiclo
    End Class
End Namespace
