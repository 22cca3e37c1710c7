' Holds one company configuration: an Id, a project Id, the RFC, the business name and a
' directory. FieldName gives each stored field name.
Namespace Entities.Zalrevik
    Public Class CLS_gConfigMultiempresa_Info

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const IdProject As String = "IdProject"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            ''' <summary>
            ''' This string differs from the property name Directory, so match stored fields through
            ''' this constant.
            ''' </summary>
            Public Const Directory As String = "Diretory"
        End Class
        Public Property Id As Integer
        Public Property IdProject As Integer
        Public Property RFC As String
        Public Property RazonSocial As String
        Public Property Directory As String
    End Class


End Namespace
