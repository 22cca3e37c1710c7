' Holds web service connection settings: an Id, user name, password, URL and the wsSing and
' wsOption values. FieldName gives each stored field name, with Id as NUM_DOC.
Namespace Entities.Zalrevik
    Public Class CLS_gConfiguracionWS_Info

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const UserName As String = "UserName"
            Public Const Password As String = "Password"
            Public Const URL As String = "URL"
            Public Const wsSing As String = "wsSing"
            Public Const wsOption As String = "wsOption"
        End Class
        Public Property Id As Integer
        Public Property UserName As String
        Public Property Password As String
        Public Property URL As String
        Public Property wsSing As String
        Public Property wsOption As String
    End Class


End Namespace
