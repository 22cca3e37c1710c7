Public Class CLS_SpecialCustomerSender

    ''' <summary>
    ''' Realiza la forma especial de enviar AddendSend
    ''' </summary>
    Public Shared Function PerformSpecialCustomerAddendaSenderForm(AddendaTypeCode As String, Comprobante As CLS_ComprobanteInfo) As Boolean
        Dim result As Boolean
        Try
            ' Only DALVOLIO is handled, trimmed and case-insensitive. Other codes return False, and
            ' a Nothing code throws inside the Try, is shown to the user, and returns False.
            Select Case AddendaTypeCode.Trim.ToUpper
                Case "DALVOLIO"
                    ' Valida si ya fue enviado
                    result = SendToDalvolio(Comprobante)
            End Select
        Catch ex As Exception
            MessageBox.Show($"PerformSpecialCustomerAddendaSenderForm: {ex.Message}")
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns True only when the addenda form closes with OK. Cancelled invoices are always
    ''' refused, and an already-sent invoice needs the user's confirmation.
    ''' </summary>
    Private Shared Function SendToDalvolio(Comprobante As CLS_ComprobanteInfo) As Boolean
        Dim result As Boolean
        Try
            ' Si esta cancelado no se puede enviar
            If Comprobante.IsCancelled Then
                MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                Return False
            End If

            ' Si ya fue enviado
            If Comprobante.IsSent Then
                If MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
            End If

            Using oForm As eFacturasWinForms.xFEP120010 = New eFacturasWinForms.xFEP120010
                oForm.Comprobante = Comprobante
                If oForm.ShowDialog() = DialogResult.OK Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show($"SendToDalvolio: {ex.Message}")
        End Try
        Return result
    End Function

End Class
