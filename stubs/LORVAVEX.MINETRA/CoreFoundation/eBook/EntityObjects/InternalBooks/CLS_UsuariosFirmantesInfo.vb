' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_UsuariosFirmantesInfo
' (a user who signs for a group, a document of the internal book iUsuariosFirmantes).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_UsuariosFirmantesInfo
        Public Property Id As Integer
        Public Property IdGrupo As Integer
        Public Property IdUsuario As Integer
        Public Property Iniciales As String = ""
        Public Property Nombre As String = ""
    End Class
End Namespace
