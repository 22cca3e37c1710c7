' Holds only constants, a book-name prefix and five field names, with no methods or data access.
Namespace DataLayer
Public Class CLS_RequestTemplateDAO
    Public Const m_BookNamePrefix As String = "eFact_RequestTemplates"

    Public Class FieldNames
        Public Const idRequest As String = "idRequest"
        Public Const status As String = "status"
        Public Const name As String = "name"
        Public Const type As String = "type"
        Public Const idOperation As String = "idOperation"
    End Class

End Class
End Namespace
