''' <summary>
''' Clase de ejemplo para enviar comprobante a un cliente que tiene un acuerdo de envío
''' usando otra clase lógica
''' </summary>
Public Class CLS_SpecialCustomerSender
    ''' <summary>
    ''' Empieza el proceso de envío de factura usando ya sea la implementación personalizada o
    ''' la del sistema en base al AddendaTypeCode
    ''' </summary>
    ''' <param name="AddendaTypeCode">Código de la Addenda</param>
    ''' <param name="Comprobante">Comprobante</param>
    ''' <returns>True: Enviado correctamente false: falla en el envío</returns>
    Public Shared Function PerformSpecialCustomerAddendaSenderForm(AddendaTypeCode As String,
                                                                   Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            ' Trim and ToUpper make the match ignore case and surrounding spaces. A Nothing code
            ' throws here and is caught below.
            Select Case AddendaTypeCode.Trim().ToUpper()
                Case "DALVOLIO"
                    'Usa custom sender
                    Return SendToDalvolio(Comprobante)
                Case Else
                    'Usa implementación del sistema
                    Dim invoiceHelper As New CLS_Invoices
                    Return invoiceHelper.SendByMailSelector(Comprobante)
            End Select
        Catch ex As Exception
            ' After the message the function ends without a Return, so it yields False, the
            ' Boolean default.
            MessageBox.Show(String.Format("PerformSpecialCustomerAddendaSenderForm: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Envía un comprobante a Dalvolio
    ''' </summary>
    ''' <param name="Comprobante">Comprobante</param>
    ''' <returns>True: Enviado correctamente false: falla en el envío</returns>
    Private Shared Function SendToDalvolio(Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            'Validaciones previas al envío (El usuario decide si desea continuar o no)
            If Comprobante.IsCancelled Then
                MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                Return False
            End If

            ' The cancelled check runs first, so a cancelled invoice is refused without ever
            ' asking about resending.
            If Comprobante.IsSent Then
                If MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?",
                                   "Pregunta",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = vbNo Then
                    Return False
                End If
            End If

            'Inicialización del ambiente
            Using frm As New xFEP120010()
                With frm
                    .Comprobante = Comprobante
                    ' Any result other than OK, such as closing the form, returns False. The form
                    ' is disposed either way.
                    If .ShowDialog() = vbOK Then
                        Return True
                    End If
                End With
            End Using
        Catch ex As Exception
            ' An error shows the message and the function returns False.
            MessageBox.Show(String.Format("SendToDalvolio: {0}", ex.Message))
        End Try
    End Function
End Class
