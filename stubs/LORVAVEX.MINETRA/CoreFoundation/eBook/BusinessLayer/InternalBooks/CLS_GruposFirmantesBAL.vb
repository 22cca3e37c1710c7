' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_GruposFirmantesBAL
' (the signer groups, documents of the internal book iGruposFirmantes).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_GruposFirmantesBAL
        Public Const BookName As String = "iGruposFirmantes"
        Public Property ConnectionString As String = ""

        ''' <summary>The group of this key; Nothing when there is none.</summary>
        Public Function GetEntityObject(clave As String) As CLS_GruposFirmantesInfo
            Return DefaultBooks.EntityBook.FindBy(BookName, New CLS_GruposFirmantesInfo With {.Clave = clave}, ConnectionString).FirstOrDefault()
        End Function

        ''' <summary>Stores the group (new document when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_GruposFirmantesInfo) As Integer
            Return DefaultBooks.EntityBook.Save(BookName, info, ConnectionString)
        End Function
    End Class
End Namespace
