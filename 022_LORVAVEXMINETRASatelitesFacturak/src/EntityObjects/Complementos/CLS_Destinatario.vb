Namespace EntityObjects.Complementos
    ''' <summary>Addressee of the goods in a foreign-trade (Comercio Exterior) complement.</summary>
    Public Class CLS_Destinatario
        Public Property NumRegIdTrib As String
        Public Property Rfc As String
        Public Property Curp As String
        Public Property Nombre As String
        Public Property Domicilio As CLS_Domicilio
    End Class
End Namespace
