' Sends a voucher by a path chosen from its addenda type code and reports success as a Boolean.
' The code is trimmed and upper-cased, so " dalvolio " selects the Dalvolio path; any other code
' goes to the mail selector of CLS_Invoices. Exceptions are shown in a message box and yield
' False.
Imports System.Windows.Forms
Public Class CLS_SpecialCustomerSender
    Public Shared Function PerformSpecialCustomerAddendaSenderForm(ByVal AddendaTypeCode As String, ByVal Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            ' A Nothing code throws here and lands in the catch, which returns False.
            Dim TCode As String = AddendaTypeCode.Trim.ToUpper
            Select Case TCode
                Case "DALVOLIO"
                    Return SendToDalvolio(Comprobante)
                Case Else
                    Dim tINVOICES As New CLS_Invoices
                    Return tINVOICES.SendByMailSelector(Comprobante)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSpecialCustomerAddendaSenderForm: {0}", ex.Message))
        End Try
    End Function

    Private Shared Function SendToDalvolio(ByVal Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            If Comprobante.IsCancelled = True Then
                MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                Return False
            End If

            ' A voucher that was already sent goes out again only if the user answers Yes.
            If Comprobante.IsSent = True Then
                Dim DRDialogAnswer As DialogResult = MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If DRDialogAnswer = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If

            Using Frm As New xFEP120010
                Frm.Comprobante = Comprobante
                ' Any result other than OK falls past this block with no Return, which yields
                ' False.
                If Frm.ShowDialog = DialogResult.OK Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("SendToDalvolio: {0}", ex.Message))
        End Try
    End Function
End Class
