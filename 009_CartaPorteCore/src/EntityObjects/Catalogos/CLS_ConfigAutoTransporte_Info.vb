' Holds one vehicle-configuration catalog entry: code, description, axle and tire counts, a
' trailer text and a validity window. FieldName pairs each property with its upper-case name
' string.
Namespace EntityObjects.Catalogos
    Public Class CLS_ConfigAutoTransporte_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' Axle and tire counts are kept as text, so they must be parsed before any arithmetic or
        ''' numeric comparison.
        ''' </summary>
        Public Property NumeroEjes As String
        Public Property NumeroLlantas As String
        Public Property Remolque As String
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime

        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion = "DESCRIPCION"
            Public Const NumeroEjes = "NUMERO_EJES"
            Public Const NumeroLlantas = "NUMERO_LLANTAS"
            Public Const Remolque = "REMOLQUE"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
        End Class

    End Class

End Namespace
