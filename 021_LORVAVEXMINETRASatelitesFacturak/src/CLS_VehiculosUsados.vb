' Opens an edit dialog for the used-vehicle complement of a given operation. It looks up any
' complement already stored for that operation, finds the book named by the business layer, and
' configures the book's form with that document and the operation's keys.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.eBook

Public Class CLS_VehiculosUsados

    ''' <summary>
    ''' Returns the dialog's result; if the operation is missing, the book is not found, or an
    ''' exception is caught, execution falls through to the default DialogResult.None.
    ''' </summary>
    Public Shared Function PerformComplementoVehiculoUsadoEditForm(ByVal OperationInfo As CLS_OperacionInfo, ByVal AutoUsadoInfo As CLS_VehiculoUsadoInfo) As Windows.Forms.DialogResult

        ' Stays 0 when the operation has no stored complement, so the form opens without an
        ' existing document.
        Dim docNumber As Integer = 0

        Try

            If OperationInfo IsNot Nothing AndAlso OperationInfo.Id > 0 Then

                Dim bal As New CLS_VehiculosUsadosBAL
                Dim info = bal.GetComplementoByOperationId(OperationInfo.BookId, OperationInfo.Id)

                If info IsNot Nothing Then
                    docNumber = info.Id
                End If

                Dim bookInfo As CLS_BookInfo = New CLS_Book().GetBook(bal._BookName)

                If bookInfo IsNot Nothing Then

                    Using form As New xEBC110014
                        form.BookId = bookInfo.Id
                        form.TemplateId = bookInfo.TemplateId
                        form.DocumentNumber = docNumber
                        form.OnlyOneDocument = True

                        With form
                            ' Parameter keys are stored upper-cased, for example "OPERACIONID".
                            .ParameterValues.Add("OperacionId".Trim.ToUpper(), OperationInfo.Id)
                            .ParameterValues.Add("OperacionBookId".Trim.ToUpper(), OperationInfo.BookId)
                        End With

                        Return form.ShowDialog()
                    End Using

                End If

            Else
                MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformComplementoVehiculoUsadoEditForm: {0}", ex.Message))
        End Try

    End Function

End Class
