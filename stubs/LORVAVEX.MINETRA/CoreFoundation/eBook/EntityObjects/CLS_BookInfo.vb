' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo (a book's catalogue row).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_BookInfo
        Public Enum eStatus
            Draft
            Active
            Inactive
            ENABLED = Active
            Inicializado = Active
            ConValores = Active
            Activo = Active
            Open = Active
            Borrador = Draft
            _activo = Active
            ENABLE = Active
        End Enum

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property Status As eStatus = eStatus.Active
        Public Property InitialFolio As Integer = 1
        Public Property ActualFolio As Integer = 1
        Public Property LastUser As String = ""
        Public Property TemplateId As Integer
        Public Property HeaderTableName As String = ""
        Public Property DetailTableName As String = ""
        Public Property IsForModule As Boolean
        Public Property ModuleName As String = ""
        Public Property IsInternalBook As Boolean
        Public Property isMonthlyBook As Boolean
    End Class
End Namespace
