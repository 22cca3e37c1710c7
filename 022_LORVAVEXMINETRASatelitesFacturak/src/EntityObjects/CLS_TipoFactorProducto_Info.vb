' Holds one row pairing a ClaveProdServ code with TipoFactor and TipoImpuesto strings; FieldNames
' gives column names, where Id alone maps to a differently named column, Num_Doc.
Namespace EntityObjects
Public Class CLS_TipoFactorProducto_Info

#Region "Properties"
    Property Id As Integer
    Property ClaveProdServ As String
    Property TipoFactor As String
    Property TipoImpuesto As String
#End Region

    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const ClaveProdServ As String = "ClaveProdServ"
        Public Const TipoFactor As String = "TipoFactor"
        Public Const TipoImpuesto As String = "TipoImpuesto"
    End Class
End Class
End Namespace
