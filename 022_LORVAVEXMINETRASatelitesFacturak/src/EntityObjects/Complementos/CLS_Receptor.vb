Namespace EntityObjects.Complementos
    ''' <summary>Receiver of a foreign-trade (Comercio Exterior) complement: its ids and its address.</summary>
    Public Class CLS_Receptor
        Public Property Curp As String
        Public Property NumRegIdTrib As String
        Public Property Domicilio As CLS_Domicilio
    End Class
End Namespace
