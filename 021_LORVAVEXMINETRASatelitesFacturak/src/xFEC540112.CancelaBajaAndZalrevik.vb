' Cancels one invoice chosen in the invoice grid, and sets up the form's columns, permissions, SAT
' status checks and Zalrevik updates. The cancel handler reloads the selected voucher and refuses
' some cases that already have payments. It then calls InvoiceFunctions.Cancel and runs follow-up
' steps that gGeneralConfig switches on: cancelling in Zalrevik, marking the operation as BAJA,
' posting accounting, emailing the acknowledgement, and notifying the receiver when acceptance is
' pending. bEnableEvents is cleared while the handler runs and restored in its Finally block, so a
' click that arrives meanwhile does nothing. The grid is refreshed through SearchSimpleButton only
' after a confirmed cancellation.
Option Explicit On

Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.Classes

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


#Region " Métodos Programados "

    ''' <summary>
    ''' Runs the cancel flow for exactly one checked row. Every Exit Sub inside the Try still passes
    ''' through Finally, so every exit path disposes the splash screen, restores the cursor and sets
    ''' bEnableEvents back to True.
    ''' </summary>
    Private Sub CancelaBajaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelaBajaBarButtonItem.ItemClick
        ' When this is False another run is in progress, and the click is ignored.
        If bEnableEvents Then
            ' canDoAction becomes True only when GetSeCancelo confirms the cancellation and
            ' gGeneralConfig is loaded. It decides whether Finally clears the status message and
            ' reruns the search.
            Dim canDoAction As Boolean = False
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Dim bolError As Boolean = False
            ' Records that the user agreed to cancel an unstamped payment along with the invoice;
            ' it is passed to InvoiceFunctions.Cancel.
            Dim bolPagado As Boolean = False

            ' Created before the Try so that Finally can always dispose it; the wait form is shown
            ' only around the slow follow-up calls.
            Dim splash = New SplashScreenManager(Me, GetType(WaitForm1), False, False)
            Try
                ' The check-mark selection must hold exactly one row. With two or more, the marks
                ' are cleared so that a later click does not act on the same set.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Factura a Cancelar," & vbCrLf & "solo se puede Cancelar de una por una." & vbCrLf & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' Both keys come from the grid row. The voucher is then reloaded through the
                ' business layer, so its status, UUID and folio come from the stored record rather
                ' than the grid.
                Dim id_doc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim BookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim comprobanteInfo As New CLS_ComprobanteInfo
                Dim bal As New BusinessLayer.CLS_ComprobanteBAL
                comprobanteInfo.Id = id_doc
                comprobanteInfo.ComprobanteBookId = BookId
                comprobanteInfo = bal.GetComprobante(comprobanteInfo)
                ' A cancellation that is already waiting on the receiver's answer is not submitted
                ' again.
                If comprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    MessageBox.Show($"La factura Serie: {comprobanteInfo.FolioSeries} Folio: {comprobanteInfo.FolioNumber} ya se encuentra en proceso de cancelación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The payment check applies only when the system is set to CFDI 3.3 and the
                ' voucher itself is version 3.3; other vouchers go straight to cancellation.
                If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And comprobanteInfo.Version = "3.3" Then
                    ' A Total that differs from Saldo means part of the invoice was paid. A null
                    ' or empty Saldo counts as 0, so a row with Total 1000 and no Saldo has its
                    ' payments looked up, while Total 1000 with Saldo 1000 skips the lookup.
                    If CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString()) <> CDec(IIf(Not IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = VariantType.Empty), TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0)) Then
                        Dim hasPayment = New CLS_RecepcionPagosBAL().GetComprobantesByUUID(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                        ' Only the first returned payment row is examined, and a payment marked as
                        ' cancelled blocks nothing.
                        If hasPayment IsNot Nothing AndAlso hasPayment.Rows.Count > 0 AndAlso hasPayment.Rows(0).Item("IsCancelled").ToString.Trim <> "True" Then
                            ' An empty PUUID means the payment has no stamp yet, so it may be
                            ' cancelled together with the invoice. A stamped payment stops the
                            ' cancellation entirely.
                            If String.IsNullOrEmpty(hasPayment.Rows(0).Item("PUUID").ToString()) Then
                                If MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                    Dim cancelPago = New CLS_InvoicesPagos
                                    bolPagado = True
                                    ' The payment is cancelled here, before the invoice, and
                                    ' bolPagado tells Cancel that this happened.
                                    cancelPago.CancelarPago(hasPayment.Rows(0).Item("idPago").ToString(), False)
                                Else
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                SetProgramMessage("Intentando cancelar la factura seleccionada...")
                ' Only the selection collection is passed, so only the checked row is processed. A
                ' True result is what enables the BAJA marking, accounting and acknowledgement
                ' steps below.
                bolError = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, bolPagado, False)
                '' Lo detuve porque cancela las facturas canceladas, 
                '' solo se le manda la seleccion que se tiene y no todas las demás que tienen checkMark
                comprobanteInfo = bal.GetComprobante(comprobanteInfo)

                ' Read from InvoiceFunctions after Cancel; it decides whether the Zalrevik step
                ' runs and whether the grid is refreshed.
                Dim bolSeCancelo As Boolean = InvoiceFunctions.GetSeCancelo
                Dim cancelacionCFDIBal As New CLS_CancelacionCFDI
                If bolSeCancelo Then
                    If gGeneralConfig IsNot Nothing Then
                        ' Zalrevik is contacted only when automatic sending is configured. Without
                        ' it, the cancellation still counts toward the refresh.
                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                            splash.ShowWaitForm()
                            splash.SetWaitFormCaption("Espere un momento...")
                            splash.SetWaitFormDescription("Cancelando en Zalrevik.")
                            Dim strResult As String = String.Empty
                            Dim seEnvioAzalrevik As Boolean
                            Dim seCancelaEnZalrevik As Boolean
                            Try
                                cancelacionCFDIBal.Interface2Zalrevik = New CLS_Interface2Zalrevik
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                    ' The two ByRef flags report whether the voucher was found in
                                    ' Zalrevik and whether it was cancelled there. They are
                                    ' written back to the grid row so its columns show the new
                                    ' state before the refresh.
                                    cancelacionCFDIBal.CancelarEnZalrevik(comprobanteInfo.UUID, gGeneralConfig.IdZalrevikProject, seEnvioAzalrevik, seCancelaEnZalrevik)
                                End If

                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsInZalrevik") = seEnvioAzalrevik
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledInZalrevik") = seCancelaEnZalrevik
                            Catch ex As Exception
                                ' A failure here is shown as an information message and does not
                                ' stop the remaining steps.
                                strResult = ex.Message
                            End Try
                            If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                            If Not String.IsNullOrWhiteSpace(strResult) Then
                                MessageBox.Show(strResult, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        canDoAction = True
                    End If
                End If
                ' The post-cancellation steps run only when Cancel returned True and a
                ' configuration is loaded.
                If bolError Then
                    If gGeneralConfig IsNot Nothing Then
                        Dim operacionBAL = New CLS_OperacionBAL
                        Dim operacionInfo As CLS_OperacionInfo
                        Dim serieBal As New CLS_SerieBAL
                        ' The series record is looked up by the voucher's folio series and
                        ' combined with OperationId to find the operation. That operation is then
                        ' marked "BAJA" in Observaciones25 and saved.
                        Dim serieInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(comprobanteInfo.FolioSeries)
                        operacionInfo = operacionBAL.GetOperacion(serieInfo, comprobanteInfo.OperationId)
                        operacionInfo.Serie = serieInfo
                        operacionInfo.Observaciones25 = "BAJA"
                        operacionBAL.Save(operacionInfo)

                        ' Posting the cancellation to accounts receivable is optional. The
                        ' returned text, or an exception message, is shown only when it is not
                        ' blank.
                        If gGeneralConfig.CxCContabilizaAutomatica Then
                            splash.ShowWaitForm()
                            splash.SetWaitFormCaption("Espere un momento...")
                            splash.SetWaitFormDescription("Contabilizando cancelación.")
                            Dim strResult As String = String.Empty
                            Try
                                strResult = cancelacionCFDIBal.ContabilizarCancelacion(comprobanteInfo.FolioSeries, comprobanteInfo.FolioNumber)
                            Catch ex As Exception
                                strResult = ex.Message
                            End Try
                            If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                            If Not String.IsNullOrWhiteSpace(strResult) Then
                                MessageBox.Show(strResult, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        ' The acknowledgement goes to the grid row's Email, which is copied onto
                        ' the voucher first. The form's InvoiceFunctions instance is handed to the
                        ' cancellation object before sending.
                        If gGeneralConfig.IsAutoSendAcuse Then
                            splash.ShowWaitForm()
                            splash.SetWaitFormCaption("Espere un momento...")
                            splash.SetWaitFormDescription("Enviando acuse de cancelación.")
                            Dim strResult As String = String.Empty
                            Try
                                cancelacionCFDIBal.InvoiceFunctions = InvoiceFunctions
                                comprobanteInfo.Email = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Email").ToString
                                strResult = cancelacionCFDIBal.EnviarAcuse(comprobanteInfo)
                            Catch ex As Exception
                                strResult = ex.Message
                            End Try
                            If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                            If Not String.IsNullOrWhiteSpace(strResult) Then
                                MessageBox.Show(strResult, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
                ' If the status read after Cancel is still EnProceso, the receiver must accept the
                ' cancellation. The request is emailed and the user is told, whatever bolError
                ' was.
                If comprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    splash.ShowWaitForm()
                    splash.SetWaitFormCaption("Espere un momento...")
                    splash.SetWaitFormDescription("Notificando solicitud cancelación.")

                    Dim requestInvoiceFunctions = New CLS_Invoices
                    requestInvoiceFunctions.SendByMailSelectorRequestForCancellation(comprobanteInfo)

                    If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                    MessageBox.Show($"La cancelación de la factura Serie: {comprobanteInfo.FolioSeries} Folio: {comprobanteInfo.FolioNumber} requiere la aceptación del receptor.", "Cancelación en Proceso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                ' The message carries a fixed handler name as a prefix so that the source of the
                ' error can be found.
                MessageBox.Show(String.Format("NewCancelBarButtonItem_ItemClick: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                ' Closing the wait form again here covers any path that left it open.
                If splash.IsSplashFormVisible Then splash.CloseWaitForm()
                If canDoAction Then
                    SetProgramMessage(String.Empty)
                    ' Reruns the search so that the grid shows the new state of the cancelled
                    ' invoice.
                    SearchSimpleButton.PerformClick()
                End If
                splash.Dispose()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Maps a month name to its number, ignoring case; for example "Marzo" gives 3. Besides the
    ''' Spanish names, "february" also gives 2, and any other text gives 0. MesName must not be
    ''' Nothing, because ToLower is called on it.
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
    ''' Loads the current user's Facturak permissions into FacturakPermissions and enables three
    ''' ribbon buttons from them. If no permissions come back, the buttons keep their current state.
    ''' Errors are shown, not thrown.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim permissionBAL As New CLS_PermissionBAL
            FacturakPermissions = permissionBAL.GetUserPermissionsOverFacturak()
            If FacturakPermissions IsNot Nothing Then
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.eAction.ConsultarXML)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.eAction.DescargarXML)
                PagarFacturaBarButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.eAction.PagarFactura)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            ' Hides grid columns only once a configuration with a positive Id is loaded; errors
            ' are shown, not thrown.
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                ' Under CFDI 2.2 the UUID and stamp-date columns are hidden.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If
                ' Without a Zalrevik project configured, the IsInZalrevik column is hidden.
                If gGeneralConfig.IdZalrevikProject <= 0 Then
                    IsInZalrevikGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Builds extra grid columns and field-list fragments from gGeneralConfig.FieldsOperation. The
    ''' setting is a "|"-separated list of entries, each either "field" or "field&amp;alias".
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            ''Parse 
            FieldOperation = gGeneralConfig.FieldsOperation
            ' In Visual Basic a Nothing string compares equal to "", so a missing setting also
            ' adds nothing.
            If FieldOperation <> "" Then
                Dim arrSplit() = FieldOperation.Split("|"c)
                Dim i As Integer
                Dim gc As DevExpress.XtraGrid.Columns.GridColumn

                For i = 0 To arrSplit.Count - 1
                    gc = New DevExpress.XtraGrid.Columns.GridColumn
                    Dim ArrSplitGC() = arrSplit(i).Split("&"c)
                    If Not ArrSplitGC Is Nothing AndAlso ArrSplitGC.Length > 0 Then
                        Dim MyselCampo = ""
                        Dim MyselCampoAlias = ""
                        MyselCampo = ArrSplitGC(0).Trim
                        If ArrSplitGC.Length > 1 Then
                            MyselCampoAlias = ArrSplitGC(1).Trim
                        End If
                        If Not String.IsNullOrEmpty(MyselCampo) Then
                            If ArrSplitGC.Length > 1 Then
                                ' Traced from empty Campos and CamposSimples with
                                ' "Importe&Monto|Iva": Campos becomes "Importe as Monto,Iva" and
                                ' CamposSimples becomes ",FE_Operation.Monto,FE_Operation.Iva".
                                ' The comma test for CamposSimples reads Campos after Campos has
                                ' already been extended.
                                Campos &= $"{IIf(Campos = "", "", ",")}{MyselCampo} as {MyselCampoAlias}"
                                CamposSimples &= $"{IIf(Campos = "", "", ",")}FE_Operation.{MyselCampoAlias}"
                            Else
                                Campos &= $"{IIf(Campos = "", "", ",")}{MyselCampo}"
                                CamposSimples &= $"{IIf(Campos = "", "", ",")}FE_Operation.{MyselCampo}"
                            End If
                            ' The column binds to the alias when one is given, otherwise to the
                            ' field name. Its Caption is the alias, which is empty for an entry
                            ' without one. Every extra column is formatted as currency with two
                            ' decimals.
                            gc.FieldName = If(String.IsNullOrEmpty(MyselCampoAlias), MyselCampo, MyselCampoAlias)
                            gc.Caption = MyselCampoAlias
                            gc.SummaryItem.DisplayFormat = "{0:c2}"
                            gc.DisplayFormat.FormatString = "{0:c2}"
                            gc.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                            ''Aqui Crear
                            InvoicesGridView.Columns.Add(gc)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the two CxC policy folio columns when the "eConfigGral" book cannot be found; errors
    ''' are shown, not thrown.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim bookBal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bookInfo = bookBal.GetBook("eConfigGral")
            If bookInfo Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Creates or updates the voucher's record in the Zalrevik database depending on whether the
    ''' SAT reports it as cancelled. Both result flags are reset first. seActualizoEnZalrevik
    ''' becomes True only if the whole step finishes without an exception, and CanceladoEnZalrevik
    ''' follows isCancelledSAT.
    ''' </summary>
    Public Function ActualizaEnZalrevik(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False
        'Valida que la configuración y aplicacion permitan Importar
        Dim generalConfigInfo As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
        Dim generalConfigBal As New BusinessLayer.CLS_GeneralConfigBAL
        ' The configuration is loaded fresh here rather than taken from gGeneralConfig. Nothing
        ' happens unless a Zalrevik project is set and automatic sending is on.
        generalConfigInfo = generalConfigBal.LoadGeneralConfiguracion()
        If generalConfigInfo IsNot Nothing AndAlso generalConfigInfo.IdZalrevikProject > 0 AndAlso generalConfigInfo.IsAutomaticSending2Zalrevik Then

            Dim projectInfo As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim provider As String = Nothing
            ' The connection string comes first from FindProjectSinfZalrevik. If that is blank,
            ' the project is looked up locally and then through the license service, and a
            ' connection string is built from its server, user, password and database.
            provider = FindProjectSinfZalrevik("Zalrevik")
            If String.IsNullOrWhiteSpace(provider) Then
                Dim licenceServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                licenceServiceProxy.LicenseServiceActive()
                Dim tempProjectInfo As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                projectInfo = tempProjectInfo.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                If projectInfo Is Nothing Then
                    projectInfo = licenceServiceProxy.GetProject(gGeneralConfig.IdZalrevikProject)
                End If
                If projectInfo Is Nothing Then
                    MessageBox.Show("No fue posible obtener el proyecto de Zalrevik.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Without a project the function leaves before touching Zalrevik, so both
                    ' flags stay False.
                    Exit Function
                End If
                provider = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
            End If

            Dim Interface2Zalrevik As New CLS_Interface2Zalrevik


            ' Procesa la Factura en la base de datos Zalrevik

            Dim i As Integer = 0
            Try
                Dim gMaestraBAL As New CLS_gMaestraBAL
                Dim gMaestraInfo As New CLS_gMaestraInfo
                ' An existing record with a positive ID is updated in place and logged to the
                ' bitácora. A missing record, or one with an ID of 0 or less, is created through
                ' StartCancelacion or StartImportation under "Proveedores".
                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID, provider)
                If gMaestraInfo IsNot Nothing Then
                    If gMaestraInfo.ID > 0 Then
                        If ComprobanteInfo.isCancelledSAT Then
                            gMaestraInfo.Cancelado = True
                            gMaestraInfo.Informacion = "Cancelado"
                            gMaestraBAL.Save(gMaestraInfo, Nothing, Nothing, provider)
                            CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Válido", gMaestraInfo.Origen, "")
                            CanceladoEnZalrevik = True
                        Else
                            gMaestraInfo.Cancelado = False
                            gMaestraInfo.Informacion = "Documento Valido."
                            gMaestraBAL.Save(gMaestraInfo, Nothing, Nothing, provider)
                            CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Válido", gMaestraInfo.Origen, "")
                            CanceladoEnZalrevik = False
                        End If
                    Else
                        If ComprobanteInfo.isCancelledSAT Then
                            Interface2Zalrevik.StartCancelacion(ComprobanteInfo.UUID, provider, SplashScreenManager1, "Proveedores", i)
                            CanceladoEnZalrevik = True
                        Else
                            Interface2Zalrevik.StartImportation(ComprobanteInfo.UUID, provider, SplashScreenManager1, "Proveedores", i)
                            CanceladoEnZalrevik = False
                        End If
                    End If
                Else
                    If ComprobanteInfo.isCancelledSAT Then
                        Interface2Zalrevik.StartCancelacion(ComprobanteInfo.UUID, provider, SplashScreenManager1, "Proveedores", i)
                        CanceladoEnZalrevik = True
                    Else
                        Interface2Zalrevik.StartImportation(ComprobanteInfo.UUID, provider, SplashScreenManager1, "Proveedores", i)
                        CanceladoEnZalrevik = False
                    End If
                End If

                seActualizoEnZalrevik = True

            Catch ex As Exception
                ' An error is shown and leaves seActualizoEnZalrevik False.
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Asks the SAT query service whether the voucher is still current, identified by issuer RFC,
    ''' receiver RFC, total and UUID.
    ''' </summary>
    Public Function EsVigenteAnteSAT(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim esVigente As Boolean = False

        Try

            Using servicio = New ConsultaCFDI.ConsultaCFDIServiceClient
                ' Total is written with six decimals, so 1234.5 becomes "1234.500000", and any "&"
                ' in the issuer RFC is escaped as "&amp;".
                Dim expresiones As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), ComprobanteInfo.ReceptorRfc, Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"), ComprobanteInfo.UUID.ToString.Trim())
                Dim resultado As ConsultaCFDI.Acuse = servicio.Consulta(expresiones)
                If resultado IsNot Nothing Then
                    ' Only an Estado of "CANCELADO", in any case and with surrounding spaces
                    ' trimmed, counts as not current. A null answer or any exception leaves the
                    ' result False.
                    If resultado.Estado.Trim.ToUpper = "CANCELADO" Then
                        esVigente = False
                    Else
                        esVigente = True
                    End If
                End If
            End Using
        Catch ex As Exception
        End Try
        Return esVigente
    End Function

    ''' <summary>
    ''' Returns True only when the license serial or the project code equals one fixed value. On an
    ''' exception the message is shown and the function returns False, the default for Boolean.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim sn = EVRERA.GLOBAL.CONFIG.LicenseCode
            If (EVRERA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-0000-0001" Or EVRERA.GLOBAL.CONFIG.ProjectCode = 94646) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

#End Region

End Class
