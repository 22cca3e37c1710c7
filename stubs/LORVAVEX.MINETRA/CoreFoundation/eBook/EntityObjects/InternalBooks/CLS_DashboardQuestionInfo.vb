' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
' (a question, i.e. parameter, asked before a dashboard is shown).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_DashboardQuestionInfo
        Public Property Id As Integer
        Public Property FilterName As String = ""
        Public Property FilterPrompt As String = ""
        Public Property FieldType As String = ""
        Public Property CompareOperator As String = ""
        Public Property Obligatorio As Boolean
        Public Property HelpId As Integer
    End Class
End Namespace
