Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class CLS_VentaVehiculos

    ''' <summary>
    ''' Returns DialogResult.None without showing the dialog when the operation is missing, has Id 0
    ''' or less, has no book, or throws.
    ''' </summary>
    Public Shared Function PerformComplementoVentaVehiculosEditForm(OperationInfo As CLS_OperacionInfo, AutoUsadoInfo As CLS_VehiculoUsadoInfo) As DialogResult
        Try
            '---> Si se recibió un objeto válido
            If OperationInfo IsNot Nothing AndAlso OperationInfo.Id > 0 Then
                '---> Buscar si en la Tabla de Complementos de Vehiculos Usados ya hay una operación
                '     para esta Factura (consulta por OperationId)
                Dim _verAutoUsadoBAL As New CLS_VentaVehiculosBAL
                Dim _verAutoUsadoInfo As CLS_VentaVehiculosInfo = _verAutoUsadoBAL.GetComplementoByOperationId(OperationInfo.BookId, OperationInfo.Id)
                ' Stays 0 when no complement exists yet for this operation.
                Dim _autoUsadoId As Integer = 0
                If _verAutoUsadoInfo IsNot Nothing Then
                    _autoUsadoId = _verAutoUsadoInfo.Id
                End If
                '---> Buscar los valores para los Libros Contables que determinan las activaciones
                '     para las vistas de Complementos
                Dim _book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(_verAutoUsadoBAL._BookName)

                ' If the book is not found, nothing is shown and no warning is given.
                If _book IsNot Nothing Then
                    '---> Crear las variables de entorno para el Documento de Complemento en el EditForm
                    Using _newDetailForm As New WinForms.eBook.xEBC110014
                        With _newDetailForm
                            .BookId = _book.Id
                            .TemplateId = _book.TemplateId
                            .DocumentNumber = _autoUsadoId
                            .OnlyOneDocument = True
                            With .ParameterValues
                                ' Keys go in upper-cased, e.g. "OPERACIONID" and
                                ' "OPERACIONBOOKID".
                                .Add("OperacionId".Trim.ToUpper, OperationInfo.Id)
                                .Add("OperacionBookId".Trim.ToUpper, OperationInfo.BookId)
                            End With
                            ' Returning inside Using still disposes the form once the dialog
                            ' closes.
                            Return _newDetailForm.ShowDialog()
                        End With
                    End Using
                End If
            Else
                MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformComplementoVentaVehiculosEditForm: {0}", ex.Message))
        End Try
    End Function

End Class
