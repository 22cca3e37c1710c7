' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_ReportQuestionInfo
        Public Enum EnvironmentVariablesEnum
            NickName
        End Enum
        Public Property FilterName As String = ""
        Public Property FilterPrompt As String = ""
        Public Property FieldType As String = ""
        Public Property CompareOperator As String = ""
        Public Property Obligatorio As String = ""
        Public Property HelpId As Integer
        Public Property DefaultValue As String = ""
        Public Property EnvironmentVariable As EnvironmentVariablesEnum
        Public Property SoloLectura As String = ""
        Public Property Id As Integer
    End Class
End Namespace
