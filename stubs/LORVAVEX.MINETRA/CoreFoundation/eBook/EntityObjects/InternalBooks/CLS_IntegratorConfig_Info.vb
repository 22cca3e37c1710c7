' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegratorConfig_Info (a capture wizard's configuration).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_IntegratorConfig_Info
        Public Property Id As Integer
        Public Property Key As String = ""
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property ViewKey As String = ""
        Public Property BookName As String = ""
        Public Property UseSchedule As Boolean
        Public Property ScheduleKey As String = ""
        Public Property ShowEmailButton As Boolean
    End Class
End Namespace
