' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_UsuariosFirmantesBAL
' (the signing users, documents of the internal book iUsuariosFirmantes).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_UsuariosFirmantesBAL
        Public Const BookName As String = "iUsuariosFirmantes"
        Public Property ConnectionString As String = ""

        ''' <summary>The signer of this user id; Nothing when there is none.</summary>
        Public Function GetEntityObject(idUsuario As String) As CLS_UsuariosFirmantesInfo
            Return DefaultBooks.EntityBook.FindBy(BookName, New CLS_UsuariosFirmantesInfo, ConnectionString).FirstOrDefault(Function(u) CStr(u.IdUsuario) = idUsuario)
        End Function

        ''' <summary>Stores the signer (new document when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_UsuariosFirmantesInfo) As Integer
            Return DefaultBooks.EntityBook.Save(BookName, info, ConnectionString)
        End Function
    End Class
End Namespace
