' Holds one tax entry: integer Id and IdDetalle, text Tipo, Impuesto and TipoFactor, and Decimal
' TasaOCuota, Base and Importe, with FieldName constants giving each key.
Namespace Entity
Public Class CLS_ImpuestoProducto_Info

    Public Class FieldName

        Public Const Id As String = "Num_Doc"
        Public Const IdDetalle As String = "IdDetalle"
        Public Const Tipo As String = "Tipo"
        Public Const Impuesto As String = "Impuesto"
        Public Const TipoFactor As String = "TipoFactor"
        Public Const TasaOCuota As String = "TasaOCuota"
        Public Const Base As String = "Base"
        Public Const Importe As String = "Importe"

        Sub New()

        End Sub

    End Class


    Sub New()

    End Sub

    Public Property Id() As Integer
    Public Property IdDetalle() As Integer
    Public Property Tipo() As String
    Public Property Impuesto() As String
    Public Property TipoFactor() As String
    ''' <summary>
    ''' Importe is stored as set; nothing here computes it from Base and TasaOCuota.
    ''' </summary>
    Public Property TasaOCuota() As Decimal
    Public Property Base() As Decimal
    Public Property Importe() As Decimal

End Class
End Namespace
