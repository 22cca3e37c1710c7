' Holds one link between an operation id, a UUID and an integer relation type; FieldNames gives
' column names, with Id mapped to NUM_DOC.
Namespace EntityObjects
Public Class CLS_OperacionUUIDTipoRelacionInfo

#Region "Properties"
    Property Id As Integer
    Property OperacionId As Integer
    Property UUID As String
    Property TipoRelacion As Integer
#End Region

    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionId As String = "OperacionId"
        Public Const UUID As String = "UUID"
        Public Const TipoRelacion As String = "TipoRelacion"
    End Class
End Class
End Namespace
