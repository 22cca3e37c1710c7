' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_IntegradorConfigInfo
        Public Property Id As Integer
        Public Property Count As Integer
        Public Property BookId As Integer
        Public Property Clave As String = ""
        Public Property Descripcion As String = ""
        Public Property Nombre As String = ""
        Public Property ScheduleId As String = ""
        Public Property UsarAgenda As String = ""
        Public Property FileFullPath As String = ""
        Public Property ShortDescription As String = ""
        Public Property ItemType As String = ""
        Public Property LongDescription As String = ""
        Public Property Parameters As String = ""
        Public Property OptionTypeId As String = ""
    End Class
End Namespace
