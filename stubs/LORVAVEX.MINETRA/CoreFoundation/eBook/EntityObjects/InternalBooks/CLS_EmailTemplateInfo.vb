' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo:
' a named e-mail template (sender, subject, HTML body).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_EmailTemplateInfo
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property EmailSender As String = ""
        Public Property DisplayName As String = ""
    End Class
End Namespace
