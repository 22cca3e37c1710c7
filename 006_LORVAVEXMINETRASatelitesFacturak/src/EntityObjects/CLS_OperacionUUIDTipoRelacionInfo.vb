' Holds one record linking an operation, by OperacionId, to a UUID and an integer TipoRelacion,
' plus FieldNames constants that give each property an external field name.
Namespace EntityObjects
    Public Class CLS_OperacionUUIDTipoRelacionInfo


#Region "Propiedades"
        Public Property Id As Integer

        Public Property OperacionId As Integer

        Public Property UUID As String

        Public Property TipoRelacion As Integer
        Public Class FieldNames
            ''' <summary>
            ''' Id maps to "NUM_DOC" rather than "Id", so a lookup by the property's own name would
            ''' miss it.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const OperacionId As String = "OperacionId"
            Public Const UUID As String = "UUID"
            Public Const TipoRelacion As String = "TipoRelacion"

        End Class
#End Region

    End Class

End Namespace
