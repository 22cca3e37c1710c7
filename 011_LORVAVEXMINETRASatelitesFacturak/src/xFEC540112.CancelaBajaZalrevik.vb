' Cancels one invoice chosen by check mark in the form's grid, then runs the follow-up steps that
' depend on the result: updating the Zalrevik archive, marking the linked operation as "BAJA",
' automatic accounting, sending the cancellation acknowledgement, and notifying the receiver when
' the cancellation needs their acceptance. The click handler reads the selected row from
' TempGridCheckMarksSelection, loads the voucher through CLS_ComprobanteBAL, calls
' InvoiceFunctions.Cancel, and then reloads the voucher so that later steps see its new state. It
' shares the bEnableEvents guard, MOD_General.gGeneralConfig and the InvoiceFunctions object with
' the rest of the form. InvoiceFunctions.GetSeCancelo is read only after Cancel has run. The
' helper methods hide or add grid columns based on configuration, books and user permissions,
' update or import a voucher in the Zalrevik database, ask the SAT query service whether a voucher
' is still valid, and map month names to numbers.
Imports System.Data.SqlClient
Imports CFDLib.v4
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Attributes"

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Cancellation works on exactly one marked row. A voucher already in the cancellation process
    ''' is refused. For a 3.3 voucher under a CFDI 4.0 configuration, payment complements are
    ''' checked first. Zalrevik, accounting and acknowledgement each catch their own exceptions and
    ''' show the message, so a failure in one does not stop the next. Any other exception goes to
    ''' the outer Catch.
    ''' </summary>
    Private Sub CancelaBajaBarButtonItem_ItemClick(sender As Object,
                                                   e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles CancelaBajaBarButtonItem.ItemClick
        ' Protección contra ejecución concurrente
        If bEnableEvents = False Then Return
        ' Only when this is True does Finally clear the status message and reload the grid. The
        ' splash manager is disposed on every path. It is set only after a successful cancel with
        ' a loaded configuration.
        Dim bDispose As Boolean = False
        ' The flag is cleared before the first Return. Because every Return is inside the Try, the
        ' Finally block always restores the flag and the cursor, even on the early exits.
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        ' blnCancelarComplementoEnProceso becomes True only when the user agrees to cancel an
        ' unstamped payment together with the invoice, and it is then passed to Cancel.
        Dim blnCancelSatisfactory As Boolean = False
        Dim blnCancelarComplementoEnProceso As Boolean = False
        ' This local manager hides the form field of the same name, so every splash call in this
        ' method uses the local one. ActualizaEnZalrevik still uses the field.
        Dim SplashScreenManager1 As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), False,
                                                                                        False)
        ' Both start as False. They are passed to CancelarEnZalrevik and then written to the row's
        ' IsInZalrevik and IsCancelledInZalrevik columns, so the row receives False whenever that
        ' call is skipped.
        Dim blnCancelZalreviksatisfactory As Boolean
        Dim blnCanceladoEnZalrevik As Boolean
        Try
            ' An early Return here leaves bDispose False, so the Finally block neither clears the
            ' status message nor reloads the grid.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End If

            ' With two or more marks, nothing is cancelled. The marks are cleared so the user has
            ' to pick a single row again.
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar " _
                                + "de una por una.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                ' Borrar las marcas
                TempGridCheckMarksSelection.ClearSelection()
                Return
            End If

            ' num_doc and BookId from the marked row are converted implicitly to Integer. If the
            ' row is not a DataRowView, TryCast yields Nothing and the Item call throws into the
            ' outer Catch.
            Dim idComprobante As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc")
            Dim bookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("BookId")

            Dim comprobanteToCancel As New CLS_ComprobanteInfo
            Dim cfdibal As New CLS_ComprobanteBAL

            comprobanteToCancel.Id = idComprobante
            comprobanteToCancel.ComprobanteBookId = bookId
            ' GetComprobante returns a complete voucher that replaces the partial request object
            ' holding only Id and BookId. The same object is passed again after the cancel.
            comprobanteToCancel = cfdibal.GetComprobante(comprobanteToCancel)

            ' Stopping here avoids sending a second cancellation request for a voucher that is
            ' already waiting on the receiver.
            If comprobanteToCancel.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.ProcesoCancelacion Then
                MessageBox.Show(
                    $"La factura Serie: {comprobanteToCancel.FolioSeries} Folio: {comprobanteToCancel.FolioNumber} ya se encuentra en proceso de cancelación.",
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            'Validamos que la factura pueda cancelarse partiendo de si tiene o no un complemento de pago ya timbrado.
            If (MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) And
               comprobanteToCancel.Version = "3.3" Then
                ' A null Saldo counts as 0. For example, Total 1160.50 with a null Saldo gives
                ' 1160.50 <> 0, so payments are looked up by UUID. Total 1160.50 with Saldo
                ' 1160.50 means nothing was paid, and the check is skipped.
                If (CDec(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0),
                                      DataRowView)("Total").ToString()) <> CDec(
                        IIf(Not IsDBNull(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = VariantType.Empty,
                        TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0))) Then
                    'Si la factura tiene un saldo diferente al total podria tener complementos de pagos adjuntos.

                    Dim dataComplementosPagos As DataTable = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())

                    ' Only the first complement row returned for the UUID is inspected.
                    If Not dataComplementosPagos Is Nothing AndAlso dataComplementosPagos.Rows.Count() > 0 Then
                        ' IsCancelled is compared as trimmed text with "True". When that payment
                        ' is already cancelled, the invoice proceeds as if it had no payment.
                        If dataComplementosPagos.Rows(0)("IsCancelled").ToString().Trim() <> "True" Then
                            ' An empty PUUID marks a payment that has not been stamped. Only that
                            ' case may be cancelled together with the invoice; a stamped payment
                            ' blocks the cancellation.
                            If String.IsNullOrEmpty(dataComplementosPagos.Rows(0)("PUUID").ToString()) Then
                                If MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                    Dim CLS_Pago As New CLS_InvoicesPagos
                                    blnCancelarComplementoEnProceso = True

                                    ' The payment is cancelled before the invoice, and the flag
                                    ' set above tells Cancel that a complement cancellation is
                                    ' under way.
                                    Call CLS_Pago.CancelarPago(dataComplementosPagos.Rows(0)("idPago").ToString(), False)
                                Else
                                    ' Declining stops the whole action, and the invoice stays as
                                    ' it was.
                                    Return
                                End If
                            Else
                                MessageBox.Show(
                                String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbCrLf),
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)


                                Return
                            End If
                        End If
                    End If
                End If

            End If

            ' This status text is cleared only in the Finally block when bDispose is True.
            SetProgramMessage("Intentando cancelar la factura seleccionada...")
            ' Cancel acts on the grid selection itself rather than on comprobanteToCancel, and
            ' reports progress on XtraProgressControl1. Its return value gates the operation,
            ' accounting and acknowledgement steps below, while GetSeCancelo gates the Zalrevik
            ' step, so the two steps use separate success signals.
            blnCancelSatisfactory = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1,
                                                            blnCancelarComplementoEnProceso, False)

            ' Re-reading after Cancel gives the later steps the updated voucher, including the
            ' EstatusCancelacion tested at the end.
            comprobanteToCancel = cfdibal.GetComprobante(comprobanteToCancel)
            'Si el Comprobante se Cancelo exitosamente en la Factura y se cuenta con Zalrevik
            Dim SeCancelo As Boolean = InvoiceFunctions.GetSeCancelo
            ' A single CLS_CancelacionCFDI serves the Zalrevik, accounting and acknowledgement
            ' steps. Interface2Zalrevik and InvoiceFunctions are assigned on it just before the
            ' calls that need them.
            Dim CLS_CancelacionCFDI As New CLS_CancelacionCFDI
            If SeCancelo Then
                ' Without a loaded global configuration, the Zalrevik step is skipped and bDispose
                ' stays False, so the grid is not reloaded.
                If MOD_General.gGeneralConfig IsNot Nothing Then
                    Dim sMensajeEnviarZalrevik As String = String.Empty
                    If MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                        ' The wait form belongs to the local manager declared at the top of the
                        ' method.
                        SplashScreenManager1.ShowWaitForm()
                        SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                        SplashScreenManager1.SetWaitFormDescription("Cancelando en Zalrevik.")

                        sMensajeEnviarZalrevik = String.Empty
                        Try
                            CLS_CancelacionCFDI.Interface2Zalrevik = New CLS_Interface2Zalrevik

                            ' This repeats the outer configuration test, so CancelarEnZalrevik
                            ' runs under the same conditions that opened the wait form.
                            If (Not gGeneralConfig Is Nothing AndAlso MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik) Then
                                CLS_CancelacionCFDI.CancelarEnZalrevik(comprobanteToCancel.UUID, MOD_General.gGeneralConfig.IdZalrevikProject, blnCancelZalreviksatisfactory, blnCanceladoEnZalrevik)
                            End If
                            ' The row is updated directly so the grid shows the archive status at
                            ' once, before the reload in the Finally block.
                            TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("IsInZalrevik") = blnCancelZalreviksatisfactory
                            TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("IsCancelledInZalrevik") = blnCanceladoEnZalrevik

                        Catch exc As Exception
                            ' The error text is kept and shown only after the wait form closes, so
                            ' the message box is not hidden behind it.
                            sMensajeEnviarZalrevik = exc.Message
                        End Try
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If

                        If Not String.IsNullOrWhiteSpace(sMensajeEnviarZalrevik) Then
                            MessageBox.Show(sMensajeEnviarZalrevik, "Información", MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                    End If
                    ' The reload in Finally happens even when automatic sending to Zalrevik is
                    ' off.
                    bDispose = True
                End If
            End If

            'Si el Comprobante se Cancelo exitosamente en la Factura y se cuenta con Contabilidad
            If blnCancelSatisfactory AndAlso MOD_General.gGeneralConfig IsNot Nothing Then
                'Siempre marcar la Factura como Baja
                Dim CLS_Operation As New CLS_OperacionBAL
                ' The series is looked up by FolioSeries, and the operation by that series plus
                ' OperationId. The operation is saved with Observaciones25 = "BAJA" before
                ' accounting runs. If GetOperacion returns Nothing, the next line throws into the
                ' outer Catch, which skips accounting and the acknowledgement.
                Dim CLS_Serie As New CLS_SerieBAL
                Dim serie As CLS_SerieInfo = CLS_Serie.GetSeriesBySerie(comprobanteToCancel.FolioSeries)
                Dim operation As CLS_OperacionInfo = CLS_Operation.GetOperacion(serie,
                                                                                comprobanteToCancel.OperationId)
                operation.Serie = serie
                operation.Observaciones25 = "BAJA"
                CLS_Operation.Save(operation)

                'Ahora checar que se halla ejecutado el proceso de contabilización automático
                If MOD_General.gGeneralConfig.CxCContabilizaAutomatica Then
                    ' Accounting runs only when the configuration asks for automatic
                    ' accounts-receivable posting.
                    SplashScreenManager1.ShowWaitForm()

                    SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                    SplashScreenManager1.SetWaitFormDescription("Contabilizando cancelación.")

                    Dim sMensajeContabilizaCan As String = String.Empty
                    Try
                        ' ContabilizarCancelacion returns text to show the user. An empty or blank
                        ' result means nothing is displayed.
                        sMensajeContabilizaCan = CLS_CancelacionCFDI.ContabilizarCancelacion(comprobanteToCancel.FolioSeries, comprobanteToCancel.FolioNumber)
                    Catch ex As Exception
                        sMensajeContabilizaCan = ex.Message
                    End Try

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    If Not String.IsNullOrWhiteSpace(sMensajeContabilizaCan) Then
                        MessageBox.Show(sMensajeContabilizaCan, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                ' The acknowledgement is sent only when automatic sending is enabled in the
                ' configuration.
                If MOD_General.gGeneralConfig.IsAutoSendAcuse Then
                    SplashScreenManager1.ShowWaitForm()

                    SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                    SplashScreenManager1.SetWaitFormDescription("Enviando acuse de cancelación.")

                    Dim sMensajeEnviarAcuse As String = String.Empty
                    Try
                        ' InvoiceFunctions is handed over before EnviarAcuse. The recipient
                        ' address comes from the grid row's Email column and replaces whatever the
                        ' loaded voucher held.
                        CLS_CancelacionCFDI.InvoiceFunctions = Me.InvoiceFunctions
                        comprobanteToCancel.Email = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Email").ToString()
                        sMensajeEnviarAcuse = CLS_CancelacionCFDI.EnviarAcuse(comprobanteToCancel)
                    Catch exc As Exception
                        sMensajeEnviarAcuse = exc.Message
                    End Try

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    If Not String.IsNullOrWhiteSpace(sMensajeEnviarAcuse) Then
                        MessageBox.Show(sMensajeEnviarAcuse, "Información", MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    End If

                End If
            End If

            ' After the cancel, a status of ProcesoCancelacion means the receiver must accept.
            ' This step has no inner Try, so a mail failure goes to the outer Catch after bDispose
            ' may already be set.
            If comprobanteToCancel.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.ProcesoCancelacion Then

                SplashScreenManager1.ShowWaitForm()

                SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                SplashScreenManager1.SetWaitFormDescription("Notificando solicitud cancelación.")

                ' A separate CLS_Invoices instance sends the request notice, so the form's
                ' InvoiceFunctions is left untouched.
                Dim InvoiceFunctionsAux As New CLS_Invoices
                InvoiceFunctionsAux.SendByMailSelectorRequestForCancellation(comprobanteToCancel)

                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                MessageBox.Show(
                    $"La cancelación de la factura Serie: {comprobanteToCancel.FolioSeries} Folio: {comprobanteToCancel.FolioNumber} requiere la aceptación del receptor.",
                    "Cancelación en Proceso", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch exc As Exception
            ' The wait form is closed before the error box so the message is not hidden behind it.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            MessageBox.Show($"NewCancelBarButtonItem_ItemClick: {exc.Message}", "", MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        Finally
            ' This closes any wait form still open on every path, including early Returns and
            ' exceptions thrown while a step's wait form was showing.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            If bDispose Then
                SetProgramMessage(String.Empty)
                ' PerformClick reruns the form's search so the grid reloads with the voucher's new
                ' state.
                SearchSimpleButton.PerformClick()
            End If
            ' The local manager is created on each click, so it is disposed here on every exit.
            SplashScreenManager1.Dispose()

            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' The comparison ignores case because of ToLower. For example, "Marzo" gives 3, "february"
    ''' also gives 2, and any other text gives 0. A Nothing argument throws when ToLower is called.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function


    ''' <summary>
    '''     Carga los permisos del usuario acerca de las acciones sobre el facturador para habilitar
    '''     y deshabilitar los botones correspondientes.
    ''' </summary>
    Private Sub LoadUserPermissions()
        ' Errors are shown with the method name, and the buttons keep whatever state they had
        ' before.
        Try
            ' Creamos el objeto de acceso a negocios
            Dim permissionBal As New CLS_PermissionBAL
            ' Obtenemos los permisos asignados al usuario sobre el facturador
            FacturakPermissions = permissionBal.GetUserPermissionsOverFacturak

            ' Permissions are read by position: entries 13, 17 and 21 enable three buttons. When
            ' no permissions come back, the buttons are left unchanged. An array too short for
            ' these positions throws into the Catch.
            If Not FacturakPermissions Is Nothing Then
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
                PagarFacturaBarButtonItem.Enabled = FacturakPermissions(21)
            End If
        Catch exc As Exception
            MessageBox.Show($"LoadUserPermissions: {exc.Message}")
        End Try
    End Sub

    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            ' An Id greater than 0 means a configuration record was loaded. A CFDI22 configuration
            ' hides the UUID and stamping date columns.
            If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.Id > 0 Then
                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If

                ' Without a Zalrevik project, the archive status column is hidden.
                If gGeneralConfig.IdZalrevikProject > 0 Then
                Else
                    IsInZalrevikGridColumn.Visible = False
                End If
            End If


        Catch ex As Exception
            MessageBox.Show($"VerifyExtraColumnsAndModulesConfiguration: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Verifica si existen campos en la tabla de FE_Operation que se desean 
    ''' agregar en la parte del Grid de la ventana principal.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        ' FieldsOperation holds entries split by "|", each "alias&source". Starting from an empty
        ' Campos, "A&B|C" makes Campos "A as B,C". Errors are shown, and columns added before
        ' the error remain.
        Try
            ' Campos and CamposSimples are only appended to, never reset here, so each call adds
            ' to whatever they already hold.
            FieldOperation = gGeneralConfig.FieldsOperation

            If FieldOperation <> "" Then
                Dim columnsMatrix() = FieldOperation.Split("|")
                ' The loop bound is inclusive, so every entry is visited. An empty entry, such as
                ' the middle one in "A&B||C", gives an empty alias and is skipped.
                Dim numColumns As Integer = columnsMatrix.Count - 1

                For i As Integer = 0 To numColumns
                    Dim gridColumn As New DevExpress.XtraGrid.Columns.GridColumn

                    ' ambosCamposMatrix -> [0] campo aliaz, [1] campo origen
                    Dim ambosCamposMatrix = columnsMatrix(i).Split(CChar("&"))

                    If ambosCamposMatrix IsNot Nothing AndAlso ambosCamposMatrix.Length > 0 Then
                        Dim campoAliaz As String = ""
                        Dim campoOrigen As String = ""

                        campoAliaz = ambosCamposMatrix(0).Trim

                        ' Without an "&", the source equals the alias. For example, "C" gives
                        ' alias C and source C.
                        If ambosCamposMatrix.Length > 1 Then
                            campoOrigen = ambosCamposMatrix(1).Trim
                        Else
                            campoOrigen = campoAliaz
                        End If

                        If Not String.IsNullOrEmpty(campoAliaz) Then

                            If ambosCamposMatrix.Length > 1 Then
                                Campos += String.Format("{0}{1} as {2}",
                                                     IIf(Campos = "", "", ","),
                                                        campoAliaz,
                                                        campoOrigen)

                                CamposSimples += String.Format("{0}FE_Operation.{1}",
                                                               IIf(Campos = "", "", ","),
                                                                   campoOrigen)
                            Else
                                Campos += String.Format("{0}{1}",
                                                     IIf(Campos = "", "", ","),
                                                        campoAliaz)

                                CamposSimples += String.Format("{0}FE_Operation.{1}",
                                                               IIf(Campos = "", "", ","),
                                                                   campoAliaz)
                            End If

                            ' The column is bound to the source name and captioned with it. Every
                            ' added column gets a currency format with two decimals, whatever the
                            ' field holds.
                            gridColumn.FieldName = campoOrigen
                            gridColumn.Caption = campoOrigen

                            gridColumn.SummaryItem.DisplayFormat = "{0:c2}"
                            gridColumn.DisplayFormat.FormatString = "{0:c2}"
                            gridColumn.DisplayFormat.FormatType = FormatType.Custom

                            InvoicesGridView.Columns.Add(gridColumn)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Verifica los libros del sistema, 
    ''' si no tenemos el libro de eFacturas y CXC, ocultar las columnas correspondientes
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim CLS_Book As New CLS_Book
            ' When the "eConfigGral" book is not found, both CxC policy-folio columns are hidden.
            ' Otherwise they keep their designer visibility.
            Dim BookCxCInfo As CLS_BookInfo = CLS_Book.GetBook("eConfigGral")
            If BookCxCInfo Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show("SetCxcColumns: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The outcome is reported through CanceladoEnZalrevik and seActualizoEnZalrevik rather than
    ''' the return value.
    ''' </summary>
    Function ActualizaEnZalrevik(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Both flags are reset first so a failed or skipped run does not report values left over
        ' from an earlier call.
        CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False

        Dim Result As Integer

        Dim sConfigGen As New CLS_GeneralConfigBAL
        ' The freshly loaded configuration gates this work, while the project lookup below reads
        ' MOD_General's gGeneralConfig.
        Dim ConfigGen As CLS_GeneralConfigInfo = sConfigGen.LoadGeneralConfiguracion()

        If Not ConfigGen Is Nothing AndAlso ConfigGen.IdZalrevikProject > 0 Then
            If ConfigGen.IsAutomaticSending2Zalrevik Then

                Dim Proyecto As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                Dim connexionString As String

                ' A configured Zalrevik connection is preferred. Otherwise it is built from the
                ' project record, taken from the local system first and from the license service
                ' second.
                connexionString = FindProjectSinfZalrevik("Zalrevik")
                If String.IsNullOrWhiteSpace(connexionString) Then
                    Dim BAL_License As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    ' The license service is activated before the project lookups. BAL_License is
                    ' used only if the local system has no project record.
                    BAL_License.LicenseServiceActive()
                    Dim Bal_Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    Proyecto = Bal_Project.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                    If Proyecto Is Nothing Then
                        Proyecto = BAL_License.GetProject(gGeneralConfig.IdZalrevikProject)
                    End If
                    If Proyecto Is Nothing Then
                        MessageBox.Show("No fue posible obtener el proyecto de Zalrevik.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaving here returns 0 with both flags False, and no Zalrevik record is
                        ' touched.
                        Exit Function
                    End If

                    ' The connection string is built from the project's Ebook server, user,
                    ' password and database fields.
                    connexionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Proyecto.EbookServer, Proyecto.EbookUser, Proyecto.EbookPassword, Proyecto.EbookDatabase)
                End If

                Dim CLS_IoXMLBAL As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                Dim CLS_Interface2Zalrevik As New CLS_Interface2Zalrevik

                Dim NumeroDocumento As Integer = 0
                Dim Msgerr As String = ""

                Try
                    Dim CLS_gMaestraBAL As New Business.CLS_gMaestraBAL
                    Dim mygMaestraInfo As New Entity.CLS_gMaestraInfo

                    ' The archive record is looked up by UUID in the Zalrevik database. An ID
                    ' greater than 0 means it exists and only its status is rewritten.
                    mygMaestraInfo = CLS_gMaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID, connexionString)
                    If Not mygMaestraInfo Is Nothing AndAlso mygMaestraInfo.ID > 0 Then
                        'Si el documento es cancelado guardar el estatus de cancelado.
                        If ComprobanteInfo.isCancelledSAT Then
                            mygMaestraInfo.Cancelado = True
                            mygMaestraInfo.Informacion = "Cancelado"
                            CLS_gMaestraBAL.Save(mygMaestraInfo, Nothing, Nothing, connexionString)
                            Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", mygMaestraInfo.Serie, mygMaestraInfo.Folio), "", 0, "Válido", mygMaestraInfo.Origen, "")
                            CanceladoEnZalrevik = True
                        Else
                            mygMaestraInfo.Cancelado = False
                            mygMaestraInfo.Informacion = "Documento Valido."
                            CLS_gMaestraBAL.Save(mygMaestraInfo, Nothing, Nothing, connexionString)
                            Business.CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", mygMaestraInfo.Serie, mygMaestraInfo.Folio), "", 0, "Válido", mygMaestraInfo.Origen, "")
                            CanceladoEnZalrevik = False
                        End If

                    Else

                        ' When no record exists, the voucher is brought in through
                        ' StartCancelacion or StartImportation under the "Proveedores" category,
                        ' using the form-level SplashScreenManager1.
                        If ComprobanteInfo.isCancelledSAT Then
                            Dim ht As Hashtable = CLS_Interface2Zalrevik.StartCancelacion(ComprobanteInfo.UUID, connexionString, SplashScreenManager1, "Proveedores", NumeroDocumento)
                            CanceladoEnZalrevik = True
                        Else
                            Dim ht As Hashtable = CLS_Interface2Zalrevik.StartImportation(ComprobanteInfo.UUID, connexionString, SplashScreenManager1, "Proveedores", NumeroDocumento)
                            CanceladoEnZalrevik = False
                        End If
                    End If
                    ' This flag is set only when every step above finishes without an exception.
                    seActualizoEnZalrevik = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End Try
            End If

        End If

        Return Result

    End Function

    Function EsVigenteAnteSAT(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        ' res starts False, so a Nothing reply or any exception, which is swallowed below, also
        ' yields False. A False result therefore means either cancelled or not confirmed.
        Dim res As Boolean = False

        Try
            Using consultacfdi As New ConsultaCFDI.ConsultaCFDIServiceClient
                ' "&" inside the issuer RFC is escaped as "&amp;". The total is sent with six
                ' decimals, e.g. 1160.5 becomes "1160.500000".
                Dim Expresion As String = $"?re={ComprobanteInfo.EmisorRFC.Replace("&", "&amp;")}&rr={ComprobanteInfo.ReceptorRfc}&tt={Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6")}&id={ComprobanteInfo.UUID.ToString.Trim}"
                ' Any Estado other than "CANCELADO" (trimmed, compared in upper case) counts as
                ' valid, including an empty Estado.
                Dim Resultado As ConsultaCFDI.Acuse = consultacfdi.Consulta(Expresion)
                If Not Resultado Is Nothing Then
                    If Resultado.Estado.Trim.ToUpper = "CANCELADO" Then
                        res = False
                    Else
                        res = True
                    End If
                End If
            End Using

        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Determina si se deben procesar los pagos de la empresa
    ''' </summary>
    ''' <returns>True cuando la licencia o el proyecto corresponden a la empresa; de lo contrario, False</returns>
    Private Function ProcesoPagosAldevia() As Boolean
        ' Or evaluates both sides, so ProjectCode is converted even when the serial matches. A
        ' non-numeric ProjectCode throws, the message is shown, and the function ends without a
        ' Return, giving VB's default False.
        Try
            Dim licenseCode As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim licenseSerial As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial

            ' True when either the license serial equals the fixed value or the numeric project
            ' code equals the fixed number. Otherwise False.
            If licenseSerial = "COPA-RMEX-0000-0001" Or CDbl(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode) = 94646 Then Return True

            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

#End Region

End Class
