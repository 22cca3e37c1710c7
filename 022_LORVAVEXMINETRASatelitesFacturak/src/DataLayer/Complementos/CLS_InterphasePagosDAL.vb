Namespace DataLayer.Complementos
    ''' <summary>
    ''' The payment interface (PagoEncabezado/PagoDetalle) of the generic SQL interface: whether the
    ''' document being processed was cancelled, as the cancellation step marked it
    ''' (CLS_ComprobanteBAL.SetCanceloDocumento), so its cancellation entry and notice follow.
    ''' </summary>
    Public Class CLS_InterphasePagosDAL
        Public Function GetSeCancelo() As Boolean
            Dim value As String = New BusinessLayer.CLS_ComprobanteBAL().CanceloDocumento
            Return String.Equals(value, Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class
End Namespace
