' Holds the request-template book name prefix and that book's column names as constants; the class
' has no behavior of its own.
Namespace DataLayer

Public Class CLS_RequestTemplateDAO
    Public Const m_BookNamePrefix As String = "eFact_RequestTemplates"

#Region "Nombre de campos"

    Public Class FieldNames
        Public Const idRequest As String = "idRequest"
        Public Const status As String = "status"
        Public Const name As String = "name"
        Public Const type As String = "type"
        Public Const idOperation As String = "idOperation"
    End Class

#End Region

End Class

End Namespace
