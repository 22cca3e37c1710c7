' Describes one product entry: an integer Id, a ClaveProdServ code, and the TipoFactor and
' TipoImpuesto strings tied to it, with FieldNames giving each property's external name.
Namespace EntityObjects
    Public Class CLS_TipoFactorProducto_Info


#Region "Propiedades"
        Public Property Id As Integer

        Public Property ClaveProdServ As String

        Public Property TipoFactor As String

        Public Property TipoImpuesto As String
        Public Class FieldNames
            ''' <summary>
            ''' Spelled "Num_Doc" here but "NUM_DOC" in other entity classes, and a case-sensitive
            ''' comparison treats the two as different names.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const TipoFactor As String = "TipoFactor"
            Public Const TipoImpuesto As String = "TipoImpuesto"

        End Class
#End Region

    End Class

End Namespace
