' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_GruposFirmantesInfo
' (a group of signers of a signature cycle, a document of the internal book iGruposFirmantes).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_GruposFirmantesInfo
        Public Property Id As Integer
        Public Property CicloId As Integer
        Public Property Clave As String = ""
        Public Property Descripcion As String = ""
        Public Property Nombre As String = ""
        Public Property OrdenJerarquico As Integer
    End Class
End Namespace
