Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eBook

''' <summary>
''' Clase que implementa todas las funciones relacionadas con la manipulación de addendas.
''' </summary>
''' <remarks></remarks>
Public Class CLS_Addenda
    ''' <summary>
    ''' Selecciona la información de addenda para un certificado.
    ''' </summary>
    ''' <param name="RFC"></param>
    ''' <param name="OperationType"></param>
    ''' <param name="OrderNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectAddenda(ByVal RFC As String, _
                                         ByVal OperationType As String, _
                                         ByVal OrderNumber As String) As CLS_AddendaInfo
        ' Returns Nothing when no RFC is given, when neither the customer nor the company has a
        ' matching addenda, or when the user cancels the chooser or confirms it without a
        ' selection.
        Try
            Dim AddendaResult As CLS_AddendaInfo = Nothing

            'Si el parámetro RFC contiene un valor, se supone que el comprobante es a un cliente en particular, y
            'dicho cliente puede tener o no addenda configurada, y de tener, podría tener más de una.
            If Not String.IsNullOrEmpty(RFC) Then
                Dim AddendaToFind As New CLS_AddendaInfo
                AddendaToFind.Rfc = RFC
                AddendaToFind.TipoComprobante = OperationType

                Dim AddendaBAL As New CLS_AddendaBAL
                Dim AddendaList As List(Of CLS_AddendaInfo) = AddendaBAL.FindBy(AddendaToFind)

                ' A Nothing list and an empty list are treated the same. The general addenda is
                ' looked up only when the customer has none for this operation type, so customer
                ' and general addendas are never offered together.
                If AddendaList IsNot Nothing AndAlso _
                   AddendaList.Count > 0 Then
                    'Si tiene más una addenda configurada, muestro la ventana que permite seleccionar
                    'cuál de las addendas configuradas se utilizará para generar este certificado.
                    'En esta ventana además se puede especificar si la addenda a usar se aplica a todos los 
                    'certificados que se generen Con este número de orden, ya que se establece un vículo 
                    'entre la addenda y el número de orden, por medio de la pantalla xFEC620010
                    If AddendaList.Count > 1 Then
                        Using FormSelectAddenda As New xFEC620010
                            With FormSelectAddenda
                                .AddendaList = AddendaList
                                .OrderNumber = OrderNumber

                                ' If the dialog is cancelled, AddendaResult stays Nothing and no
                                ' message is shown.
                                If .ShowDialog() = DialogResult.OK Then
                                    If .SelectedAddenda IsNot Nothing Then
                                        AddendaResult = .SelectedAddenda
                                    Else
                                        MessageBox.Show("Debe especificar el tipo de Addenda a utilizar para generar este certificado.")
                                    End If
                                End If
                            End With
                        End Using
                    Else
                        'Si el cliente tiene sólo una addenda configurada esa es la que se utiliza.
                        'en esta versión.
                        AddendaResult = AddendaList(0)
                    End If
                Else
                    'Si el cliente no tiene addenda configurada está por defecto la addenda genérica, 
                    'identificada por el RFC de la compañía contra la que estamos trabajando, y si ese 
                    'RFC tiene alguna configuración de addenda para el tipo de operación indicado, se utilizará 
                    'esa addenda.

                    Dim CompaniaBAL As New CLS_CompaniaBAL
                    Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()

                    ' The same search criteria object is reused, so both the RFC and the operation
                    ' type are set again for the company lookup.
                    AddendaToFind.Rfc = CompaniaInfo.Rfc
                    AddendaToFind.TipoComprobante = OperationType
                    ' This flag limits the second search to the company's general addendas and
                    ' excludes any other addendas under the company RFC.
                    AddendaToFind.IsAddendaGeneral = True

                    AddendaList = AddendaBAL.FindBy(AddendaToFind)

                    If AddendaList IsNot Nothing AndAlso _
                       AddendaList.Count > 0 Then
                        'Si tiene más una addenda configurada, muestro la ventana que permite seleccionar
                        'cuál de las addendas configuradas se utilizará para generar este certificado.
                        'En esta ventana además se puede especificar si la addenda a usar se aplica a todos los 
                        'certificados que se generen Con este número de orden, ya que se establece un vículo 
                        'entre la addenda y el número de orden, por medio de la pantalla xFEC620010
                        If AddendaList.Count > 1 Then
                            Using FormSelectAddenda As New xFEC620010
                                With FormSelectAddenda
                                    .AddendaList = AddendaList
                                    .OrderNumber = OrderNumber

                                    If .ShowDialog() = DialogResult.OK Then
                                        If .SelectedAddenda IsNot Nothing Then
                                            AddendaResult = .SelectedAddenda
                                        Else
                                            MessageBox.Show("Debe especificar el tipo de Addenda a utilizar para generar este certificado.")
                                        End If
                                    End If
                                End With
                            End Using
                        Else
                            'Si el cliente tiene sólo una addenda configurada esa es la que se utiliza.
                            'en esta versión.
                            AddendaResult = AddendaList(0)
                        End If
                    End If
                End If
            Else
                MessageBox.Show("No ha especificado el RFC de la addenda a seleccionar.")
                ' Exit Try skips the Return below, so the function ends with its default value of
                ' Nothing.
                Exit Try
            End If

            Return AddendaResult
        Catch ex As Exception
            ' Every failure is reported in a message box and swallowed, so callers never see the
            ' exception and only get Nothing.
            MessageBox.Show(String.Format("CLS_Addenda.SelectAddenda: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Función que se encarga de verificar y aplicar la información de una addenda a un comprobante que está
    ''' siendo editado.
    ''' </summary>
    ''' <param name="ComprobanteInfo">Información del comprobante que se encuentra en edición.</param>
    ''' <returns>Retorna un valor que indica si se efectuará o no la aplicación de la addenda.</returns>
    ''' <remarks></remarks>
    Public Shared Function VerifyAddenda(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            '1. Se obtiene toda la información de configuración de addendas que tiene el receptor del comprobante,
            '   el sistema puede manipular más de una addenda por cliente.
            '2. Se validan una por una las addendas del cliente contra la información del registro generador del
            '   comprobante recibido.

            Dim ReceptorRfc As String = ComprobanteInfo.ReceptorRfc

            ' An empty receptor RFC makes SelectAddenda show its own message and return Nothing,
            ' so the user then also sees the no-configuration notice.
            Dim ClienteAddenda As CLS_AddendaInfo = SelectAddenda(ReceptorRfc, ComprobanteInfo.OperationType, 0)
            If ClienteAddenda IsNot Nothing Then
                VerifyAddendaInfo(ComprobanteInfo, ClienteAddenda)
                Return True
            Else
                'Si el cliente NO tiene configuraciones de addendas, muestro un mensaje y no hago nada.
                MessageBox.Show("Este cliente no tiene ninguna configuración de Addenda.", _
                                "Información", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyAddenda: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Función que permite abrir la ventana que se utiliza para editar la información de la addenda que se está
    ''' manipulando para modificar o generar un certificado.
    ''' </summary>
    ''' <param name="OperationInfo">Información del certificado con el cual se está trabajando.</param>
    ''' <param name="AddendaInfo">Si se está trabajand con un certificado que ya tiene addenda
    ''' configurada, esta función simplemente abre la ventana para que se edite la información. Si esta
    ''' información se manda vacía, esta función se encarga de encontrar la información de la addenda a
    ''' manipular.</param>
    ''' <remarks></remarks>
    Public Shared Function PerformAddendaEditForm(ByVal OperationInfo As CLS_OperacionInfo, _
                                                  ByVal AddendaInfo As CLS_AddendaInfo) As DialogResult
        Try
            ' Every path that shows a message falls through and returns the default
            ' DialogResult.None, which callers comparing against OK treat as not accepted.
            If OperationInfo IsNot Nothing AndAlso _
               OperationInfo.Id > 0 Then
                If AddendaInfo Is Nothing Then
                    ' AddendaInfo is passed ByVal, so the addenda selected here is not visible to
                    ' the caller.
                    AddendaInfo = SelectAddenda(OperationInfo.Receptor.Rfc, OperationInfo.TipoComprobante.TipoOperacion, OperationInfo.NumeroOrden)
                End If

                If AddendaInfo IsNot Nothing Then
                    ' A book id of zero or less means there is no data book to capture the extra
                    ' fields, so no form can be opened.
                    If AddendaInfo.AddendaBookId > 0 Then
                        'Si no existe el comprobante, esta instrucción deja la información vacía para ser capturada.
                        Dim AddendaBookId As Integer = AddendaInfo.AddendaBookId
                        Dim AddendaBal As New CLS_AddendaBAL
                        Dim DocumentId As Integer = AddendaBal.GetAddendaDocumentId(AddendaBookId, OperationInfo.Id, OperationInfo.BookId)

                        Using xEBC110014 As New xEBC110014
                            With xEBC110014
                                .BookId = AddendaBookId
                                .TemplateId = AddendaInfo.AdddendaViewId
                                .DocumentNumber = DocumentId
                                ' The form is limited to the single document resolved above for
                                ' this operation.
                                .OnlyOneDocument = True
                                ' Keys are stored trimmed and uppercased, for example
                                ' "OPERACIONID" and "OPERACIONBOOKID".
                                .ParameterValues.Add("OperacionId".Trim.ToUpper, OperationInfo.Id)
                                .ParameterValues.Add("OperacionBookId".Trim.ToUpper, OperationInfo.BookId)
                                ' Returning inside Using still disposes the form once ShowDialog
                                ' completes.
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
    ''' Lets the user edit the chosen addenda's extra data, then replaces the addenda in the invoice
    ''' XML and saves the invoice. An existing addenda is overwritten only after the user confirms.
    ''' </summary>
    Private Shared Sub VerifyAddendaInfo(ByVal ComprobanteInfo As CLS_ComprobanteInfo, _
                                         ByVal AddendaInfo As CLS_AddendaInfo)

        Try
            If ComprobanteInfo IsNot Nothing AndAlso _
               AddendaInfo IsNot Nothing Then

                Dim AddendaBAL As New CLS_AddendaBAL

                'Si el comprobante ya tiene configurada una addenda, pregunto al usuario al respecto.
                'Si el usuario seleccionó la opción de modificar la addenda anterior, mando a eliminarla
                'del CFD.
                If Not AddendaBAL.CFDXMLAlreadyHasAddenda(ComprobanteInfo.CFDXML) OrElse _
                   MessageBox.Show("El comprobante ya tiene configurada una addenda, ¿Desea modificarla?", _
                                   "Pregunta", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = DialogResult.Yes Then
                    'Antes que nada, muestro la forma de captura de la addenda para que el usuario pueda editar la información.
                    If AddendaInfo.AddendaBookId > 0 Then
                        Dim AddendaBookId As Integer = AddendaInfo.AddendaBookId

                        'Si no existe el comprobante, esta instrucción deja la información vacía para ser capturada.
                        Dim DocumentId As Integer = AddendaBAL.GetAddendaDocumentId(AddendaBookId, ComprobanteInfo.OperationId, ComprobanteInfo.OperationBookId)

                        'Obtengo la información de la operación a partir de la información del comprobante.
                        Dim SerieBAL As New CLS_SerieBAL
                        Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                        Dim OperacionBAL As New CLS_OperacionBAL
                        ' PerformAddendaEditForm rejects an operation that is Nothing or has an Id
                        ' of zero or less, so a failed lookup ends with a message and the XML is
                        ' left unchanged.
                        Dim OperationInfo As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

                        'Muestro la ventana de edición de la addenda.

                        If PerformAddendaEditForm(OperationInfo, AddendaInfo) = DialogResult.OK Then
                            'Esta línea se encarga de eliminar la addenda del XML sin importar el proveedor de la configuración.
                            AddendaBAL.RemoveAddendaNode(ComprobanteInfo)
                            ' The XML changes only when the edit form returns OK. The old node is
                            ' removed before the new addenda is added, and the invoice is saved
                            ' only after both steps.
                            OperacionBAL.GetAddendaToCfd(ComprobanteInfo, OperationInfo, AddendaInfo)

                            'Hago el re-calculo del Sello Digital.
                            Dim ComprobanteBAL As New CLS_ComprobanteBAL
                            ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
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
