''' <summary>
''' Opens a modal edit form for the used-vehicle complement of an operation, passing it the
''' operation's ids, the existing complement's id (if any) and the book looked up by the name the
''' business object exposes, and returns the dialog's result.
''' </summary>
Public Class CLS_VehiculosUsados

    Public Shared Function PerformComplementoVehiculoUsadoEditForm(OperationInfo As CLS_OperacionInfo, AutoUsadoInfo As EntityObjects.Complementos.CLS_VehiculoUsadoInfo) As DialogResult
        ' Stays at its default, DialogResult.None, when parameters are missing, no book is found
        ' or an exception is caught.
        Dim myResult As DialogResult
        Dim myBalObject As BusinessLayer.Complementos.CLS_VehiculosUsadosBAL
        Dim myAutoUsadoInfo As EntityObjects.Complementos.CLS_VehiculoUsadoInfo
        ' Stays 0 when the operation has no complement yet, so the form gets DocumentNumber 0.
        Dim myId As Integer = 0

        Try

            ' An operation Id of 0 or less counts as missing: a message is shown and no form
            ' opens.
            If OperationInfo IsNot Nothing AndAlso OperationInfo.Id > 0 Then

                    myBalObject = New BusinessLayer.Complementos.CLS_VehiculosUsadosBAL
                    myAutoUsadoInfo = myBalObject.GetComplementoByOperationId(OperationInfo.BookId, OperationInfo.Id)

                    If myAutoUsadoInfo IsNot Nothing Then
                        myId = myAutoUsadoInfo.Id
                    End If

                    Dim BookAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    ' If GetBook returns Nothing, no form opens and no message is shown.
                    Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookAL.GetBook(myBalObject._BookName)

                    If BookInfo IsNot Nothing Then
                        Using myForm As New WinForms.eBook.xEBC110014
                            With myForm
                                .BookId = BookInfo.Id
                                .TemplateId = BookInfo.TemplateId
                                .DocumentNumber = myId
                                .OnlyOneDocument = True
                                ' Keys are stored upper-cased, so "OperacionId" is added as
                                ' "OPERACIONID".
                                .ParameterValues.Add("OperacionId".Trim.ToUpper, OperationInfo.Id)
                                .ParameterValues.Add("OperacionBookId".Trim.ToUpper, OperationInfo.BookId)
                                myResult = .ShowDialog
                            End With
                        End Using
                    End If

                Else
                    MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

        Catch ex As Exception
            ' The error is reported with the method name and not rethrown.
            MessageBox.Show($"PerformComplementoVehiculoUsadoEditForm: {ex.Message}")
        End Try

        Return myResult
    End Function

End Class
