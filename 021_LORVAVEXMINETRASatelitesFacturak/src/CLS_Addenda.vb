' Chooses an addenda configuration for a customer RFC and document type. It lets the user fill in
' that configuration's extra-data book in an edit form, then rebuilds the addenda inside a
' voucher's CFD XML. VerifyAddenda drives the flow: SelectAddenda finds a configuration, then
' VerifyAddendaInfo asks before overwriting an existing addenda, reloads the operation and opens
' PerformAddendaEditForm. Only when that form returns OK is the old node removed, a new addenda
' generated and the voucher saved. Failures are reported through message boxes instead of being
' thrown, so callers receive Nothing, False or a default dialog result.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Addenda

Public Class CLS_Addenda

    ''' <summary>
    ''' Returns Nothing when the RFC is empty, nothing matches, the picker is cancelled or left
    ''' without a selection, or an exception occurs. For example, two configurations for an RFC and
    ''' document type open the picker, while exactly one is returned without showing any form.
    ''' </summary>
    Public Shared Function SelectAddenda(ByVal RFC As String, ByVal OperationType As String, ByVal OrderNumber As String) As CLS_AddendaInfo
        Dim Result As CLS_AddendaInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(RFC) Then

                ' This criteria object is reused by the fallback query below, which overwrites its
                ' RFC and type.
                Dim addenda As New CLS_AddendaInfo
                addenda.Rfc = RFC
                addenda.TipoComprobante = OperationType
                Dim addendabal As New CLS_AddendaBAL
                Dim listaddenda As List(Of CLS_AddendaInfo) = addendabal.FindBy(addenda)
                If listaddenda IsNot Nothing AndAlso listaddenda.Count > 0 Then
                    ' With several matching configurations the user must choose one; OrderNumber
                    ' is passed to the picker form for that choice.
                    If listaddenda.Count > 1 Then
                        Using AddendaSelectForm As New xFEC620010
                            With AddendaSelectForm
                                .AddendaList = listaddenda
                                .OrderNumber = OrderNumber
                                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                    If .SelectedAddenda IsNot Nothing Then
                                        Result = .SelectedAddenda
                                    Else
                                        MessageBox.Show("Debe especificar el tipo de Addenda a utilizar para generar este certificado.")
                                    End If
                                End If
                            End With
                        End Using
                    Else
                        Result = listaddenda(0)
                    End If
                Else
                    'Si no existe addenda para este comprobante ni para ese RFC,
                    'verificar si el cliente tiene configurada una addenda general
                    Dim company As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                    ' The fallback runs only when the customer-specific query returns nothing or
                    ' an empty list. It searches the issuing company's own RFC with
                    ' IsAddendaGeneral set, so a company-wide addenda can cover customers that
                    ' have none configured.
                    addenda.Rfc = company.Rfc
                    addenda.TipoComprobante = OperationType
                    addenda.IsAddendaGeneral = True
                    listaddenda = addendabal.FindBy(addenda)
                    If listaddenda IsNot Nothing AndAlso listaddenda.Count > 0 Then
                        If listaddenda.Count > 1 Then
                            Using AddendaSelectForm As New xFEC620010
                                With AddendaSelectForm
                                    .AddendaList = listaddenda
                                    .OrderNumber = OrderNumber
                                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                        If .SelectedAddenda IsNot Nothing Then
                                            Result = .SelectedAddenda
                                        Else
                                            MessageBox.Show("Debe especificar el tipo de Addenda a utilizar para generar este certificado.")
                                        End If
                                    End If
                                End With
                            End Using
                        Else
                            Result = listaddenda(0)
                        End If
                    End If
                End If
            Else
                MessageBox.Show("No ha especificado el RFC de la addenda a seleccionar.")
            End If
        Catch ex As Exception
            ' The exception is swallowed, so the caller gets whatever Result held at that point.
            MessageBox.Show(String.Format("CLS_Addenda.SelectAddenda: {0}", ex.Message))
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns True as soon as a configuration is found, even if the user later declines the
    ''' overwrite or cancels the edit form. The order number argument is 0, implicitly converted to
    ''' the String parameter. If an exception is caught, the function ends without a Return and
    ''' yields False.
    ''' </summary>
    Public Shared Function VerifyAddenda(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            Dim adendas As CLS_AddendaInfo = SelectAddenda(ComprobanteInfo.ReceptorRfc, ComprobanteInfo.OperationType, 0)
            If adendas IsNot Nothing Then
                VerifyAddendaInfo(ComprobanteInfo, adendas)
                Return True
            Else
                MessageBox.Show("Este cliente no tiene ninguna configuración de Addenda.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyAddenda: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Needs an operation with a positive Id. If no addenda is supplied, one is selected from the
    ''' operation's receptor RFC, document type and order number. The form's dialog result is
    ''' returned; every message-box or exception path falls through and returns the default
    ''' DialogResult.None.
    ''' </summary>
    Public Shared Function PerformAddendaEditForm(ByVal OperationInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As DialogResult
        Try
            If OperationInfo IsNot Nothing AndAlso OperationInfo.Id > 0 Then
                If AddendaInfo Is Nothing Then
                    AddendaInfo = SelectAddenda(OperationInfo.Receptor.Rfc, OperationInfo.TipoComprobante.TipoOperacion, OperationInfo.NumeroOrden)
                End If
                If AddendaInfo IsNot Nothing Then
                    If AddendaInfo.AddendaBookId > 0 Then
                        Dim AddendaBookId As Integer = AddendaInfo.AddendaBookId
                        'Obtener el documento de la addenda para obtener el numero de pagina.
                        Dim AddendaDocumentNumber As Integer = New CLS_AddendaBAL().GetAddendaDocumentId(AddendaBookId, OperationInfo.Id, OperationInfo.BookId)
                        ' The document number found above opens the addenda book on the document
                        ' already linked to this operation, with OnlyOneDocument limiting the form
                        ' to it.
                        Using AddendaEditForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                            With AddendaEditForm
                                .BookId = AddendaBookId
                                .TemplateId = AddendaInfo.AdddendaViewId
                                .DocumentNumber = AddendaDocumentNumber
                                .OnlyOneDocument = True
                                ' Parameter keys are stored upper-cased, "OPERACIONID" and
                                ' "OPERACIONBOOKID", tying what the user edits to this operation
                                ' and its book.
                                .ParameterValues.Add("OperacionId".Trim.ToUpper, OperationInfo.Id)
                                .ParameterValues.Add("OperacionBookId".Trim.ToUpper, OperationInfo.BookId)
                                ' Returning inside the Using block still disposes the form once
                                ' ShowDialog finishes.
                                Return .ShowDialog()
                            End With
                        End Using
                    Else
                        MessageBox.Show("No tiene configurado el book de datos adicionales para la addenda.")
                    End If
                Else
                    MessageBox.Show("No ha seleccionado una configuración de addenda o no tiene configurada ninguna para este cliente.")
                End If
            Else
                MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformAddendaEditForm: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Any failure or user refusal leaves the voucher unchanged, because saving happens only after
    ''' a confirmed edit.
    ''' </summary>
    Private Shared Sub VerifyAddendaInfo(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal AddendaInfo As CLS_AddendaInfo)
        Try
            If ComprobanteInfo IsNot Nothing AndAlso AddendaInfo IsNot Nothing Then
                Dim addendabal As New CLS_AddendaBAL
                ' OrElse short-circuits, so the question appears only when the XML already
                ' contains an addenda. Answering No skips the edit silently.
                If Not addendabal.CFDXMLAlreadyHasAddenda(ComprobanteInfo.CFDXML) OrElse MessageBox.Show("El comprobante ya tiene configurada una addenda, ¿Desea modificarla?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    If AddendaInfo.AddendaBookId > 0 Then
                        Dim AddendaBookId As Integer = AddendaInfo.AddendaBookId
                        Dim AddendaDocumentNumber As Integer = addendabal.GetAddendaDocumentId(AddendaBookId, ComprobanteInfo.OperationId, ComprobanteInfo.OperationBookId)
                        ' The operation is reloaded through the voucher's folio series.
                        ' PerformAddendaEditForm therefore gets a full operation with Id and
                        ' BookId, and because AddendaInfo is not Nothing it does not prompt for a
                        ' selection again.
                        Dim serie As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                        Dim OperacionBAL As New CLS_OperacionBAL()
                        Dim operacion As CLS_OperacionInfo = OperacionBAL.GetOperacion(serie, ComprobanteInfo.OperationId)
                        If PerformAddendaEditForm(operacion, AddendaInfo) = Windows.Forms.DialogResult.OK Then
                            ' The existing addenda node is removed before GetAddendaToCfd
                            ' regenerates it from the operation, so the edited data replaces the
                            ' previous content instead of being added beside it.
                            addendabal.RemoveAddendaNode(ComprobanteInfo)
                            OperacionBAL.GetAddendaToCfd(ComprobanteInfo, operacion, AddendaInfo)
                            ' The voucher is saved only after both XML steps succeed; an exception
                            ' in either step skips the save.
                            Call New CLS_ComprobanteBAL().Save(ComprobanteInfo, DateTime.MinValue)
                        End If
                    Else
                        MessageBox.Show("No tiene configurado el book de información adicional para la addenda.")
                    End If
                End If
            Else
                MessageBox.Show("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyAddendaInfo: {0}", ex.Message))
        End Try
    End Sub

End Class
