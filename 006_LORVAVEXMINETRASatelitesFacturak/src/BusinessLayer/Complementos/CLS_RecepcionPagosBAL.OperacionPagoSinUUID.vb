Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' The payment receipt operation for a receiver when the payment relates to no earlier CFDI:
        ''' CreateOperacionPago with an empty related UUID.
        ''' </summary>
        Public Function CreateOperacionPago(ByVal CodigoPostal As String,
                                            ByVal RFC As String,
                                            ByVal RazonSocial As String,
                                            ByVal ResidenciaFiscal As String,
                                            ByVal NumRegIdTrib As String) As CLS_OperacionInfo
            Return CreateOperacionPago(CodigoPostal, RFC, RazonSocial, ResidenciaFiscal, NumRegIdTrib, String.Empty)
        End Function

    End Class
End Namespace
