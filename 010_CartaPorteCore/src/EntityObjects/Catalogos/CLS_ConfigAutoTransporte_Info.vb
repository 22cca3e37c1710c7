' Holds one vehicle configuration catalog entry: a key, its description, axle count, tire count,
' trailer value and validity dates, with FieldName giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_ConfigAutoTransporte_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' NumeroEjes and NumeroLlantas are strings rather than numbers, so any arithmetic or
        ''' numeric comparison needs an explicit conversion first.
        ''' </summary>
        Public Property NumeroEjes As String
        Public Property NumeroLlantas As String
        Public Property Remolque As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' As in the other catalog entries, Id pairs with NUM_DOC, while the remaining constants
        ''' are the upper-case form of their property names.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion As String = "DESCRIPCION"
            Public Const NumeroEjes As String = "NUMERO_EJES"
            Public Const NumeroLlantas As String = "NUMERO_LLANTAS"
            Public Const Remolque As String = "REMOLQUE"
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
#End Region

    End Class
End Namespace
