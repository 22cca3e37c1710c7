' Opens a modal edit dialog for the vehicle-sale complement of an operation and returns the
' dialog's result. It looks up any existing complement by the operation's book id and id, resolves
' the complement book through the business layer's book name, and then configures the dialog with
' that book, a document number and the operation parameters. Failures are reported in a message
' box instead of being raised.
Option Strict On
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Public Class CLS_VentaVehiculos

#Region "Methods"
    Public Shared Function PerformComplementoVentaVehiculosEditForm(OperationInfo As CLS_OperacionInfo, AutoUsadoInfo As CLS_VehiculoUsadoInfo) As DialogResult
        Dim _Result As DialogResult
        Dim _Id As Integer = 0

        Try
            If OperationInfo IsNot Nothing AndAlso OperationInfo.Id > 0 Then
                Dim _BAL As CLS_VentaVehiculosBAL = New CLS_VentaVehiculosBAL
                Dim _Info As CLS_VentaVehiculosInfo = _BAL.GetComplementoByOperationId(OperationInfo.BookId, OperationInfo.Id)

                ' When no complement exists yet, _Id stays 0 and that becomes the dialog's
                ' document number.
                If _Info IsNot Nothing Then _Id = _Info.Id

                Dim _Book As CLS_Book = New CLS_Book
                Dim _BookInfo As CLS_BookInfo = _Book.GetBook(_BAL._BookName)

                ' If the book is not found, no dialog appears and the default DialogResult.None is
                ' returned.
                If _BookInfo IsNot Nothing Then
                    Using _Control As WinForms.eBook.xEBC110014 = New WinForms.eBook.xEBC110014
                        With _Control
                            .BookId = _BookInfo.Id
                            .TemplateId = _BookInfo.TemplateId
                            .DocumentNumber = _Id
                            .OnlyOneDocument = True
                            ' Keys are uppercased, so "OperacionId" is stored as "OPERACIONID".
                            .ParameterValues.Add("OperacionId".Trim.ToUpper, OperationInfo.Id)
                            .ParameterValues.Add("OperacionBookId".Trim.ToUpper, OperationInfo.BookId)

                            _Result = .ShowDialog()
                        End With
                    End Using
                End If
            Else
                MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' After an error, the method still returns _Result, which may be DialogResult.None.
            MessageBox.Show($"PerformComplementoVentaVehiculosEditForm: {ex.Message}")
        End Try

        Return _Result
    End Function
#End Region

End Class
