' Windows form that lists the invoices issued to one client RFC and runs actions on the rows the
' user checks, from preview and export to cancellation and payment generation. The list is loaded
' on a worker thread started through a CLS_BackgroundCallBack. That thread reports progress and
' results as StepCustom strings, and EventCallBackGral applies them to the splash, the grid and
' the status text. The action handlers share the bEnableEvents flag as a re-entrancy guard: a
' handler returns at once when the flag is False, clears it while it works, and restores it in
' Finally or, for the search, when the worker fires ENABLEEVENTS. Most actions read their target
' rows from the check-mark selection created in Load, so Load has to complete first.
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.[GLOBAL]
Public Class xFEC570010
#Region "Propiedades"
    ''' <summary>
    ''' Holds the rows checked in InvoicesGridView and is built over that view in Load. Handlers
    ''' read the checked rows through SelectedCount and GetSelectedRow(index). Most of them call
    ''' ClearSelection when done, so the next action starts with nothing checked.
    ''' </summary>
    Private TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Filled by LoadUserPermissions and read by position to enable ribbon buttons. It stays
    ''' Nothing if the permission query returns nothing.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS

    ''' <summary>
    ''' Created in Load before the grid layout is restored. It carries out preview, resend, copy,
    ''' cancel, XML, addenda and PDF work on the current selection, and also saves and restores the
    ''' grid layout.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices
    Public WriteOnly Property RFCClient As String
        Set(value As String)
            ' The value is trimmed before it is stored, so setting Nothing raises a
            ' NullReferenceException. If it is set before the form loads, the automatic search at
            ' the end of Load uses this RFC.
            RFCClientTextEdit.Text = value.Trim()
        End Set
    End Property
    ''' <summary>
    ''' Its GralCallBack event is handled by EventCallBackGral. LoadCFDIs fires every UI step
    ''' through this instance, which is how the worker thread changes the splash, the grid and the
    ''' guard flag.
    ''' </summary>
    Private CallBack As CLS_BackgroundCallBack
    ''' <summary>
    ''' A second callback that Load also wires to EventCallBackGral.
    ''' </summary>
    Private CallBack2 As CLS_BackgroundCallBack
    ''' <summary>
    ''' Created in Load with this form as its argument. The SHOWSPLASH and HIDESPLASH steps show and
    ''' hide it during the background load, separately from SplashScreenManager1, which Load and the
    ''' payment handlers use.
    ''' </summary>
    Private LoadingSplash As CTRL_LoadingSplash
#End Region

#Region "Funciones y Métodos"
    ''' <summary>
    ''' Función/Procedimiento:   xFEC570010_FormClosing
    ''' Descripción:             Guarda el layout del gridview para conservar los ajustes.
    ''' Parámetros:              sender   (Object)
    '''                          e        (FormClosingEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>   
    Private Sub xFEC570010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Pairs with RestoreDevexpressLayout in Load, so column order, widths and similar grid
        ' settings chosen by the user are there the next time the form opens.
        Call InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   xFEC570010_Load
    ''' Descripción:             Función que se ejecuta al cargar el formulario.
    ''' Parámetros:              sender   (Object)
    '''                          e        (EventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                8/02/2016
    ''' Código:                  Facturak 005.1.3
    ''' </summary>
    Private Sub xFEC570010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart = False Then Exit Sub
        bStart = False '--> Evita que le evento Load se vuelva a ejecutar automaticamente.
        ' When events are disabled at this point, initialization is skipped. Because bStart was
        ' already set to False just above, Load will not try again, and the form stays without its
        ' selection object, helper and callbacks.
        If bEnableEvents = False Then Exit Sub

        ' Handlers stay off during setup so that events raised while controls are being prepared
        ' cannot start an action before the selection object and helper exist.
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Me.Name
        Try
            ' The form is shown before the wait form opens, so it is already on screen behind the
            ' wait form while permissions, configuration and layout load.
            Me.Show()
            If SplashScreenManager1.IsSplashFormVisible = False Then SplashScreenManager1.ShowWaitForm()
            ' Both helpers set the wait form's description text, so they run after ShowWaitForm.
            ' Permissions are applied before the grid is filled, so the ribbon buttons already
            ' carry the user's rights when the first results appear.
            Call LoadUserPermissions()
            Call SetCFDVersionColumns()
            ' The selection has to exist before the first search fills the grid, because every
            ' checked-row action and the cancel logic read it.
            TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(InvoicesGridView)
            InvoiceFunctions = New CLS_Invoices()
            Call InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)

            ' Both callbacks are created and wired before the search starts the worker. LoadCFDIs
            ' fires on CallBack straight away, and without a handler its splash and grid steps
            ' would do nothing.
            CallBack = New CLS_BackgroundCallBack
            AddHandler CallBack.GralCallBack, AddressOf EventCallBackGral
            CallBack2 = New CLS_BackgroundCallBack
            AddHandler CallBack2.GralCallBack, AddressOf EventCallBackGral
            LoadingSplash = New CTRL_LoadingSplash(Me)
            ' The guard must be True before PerformClick. Otherwise SearchSimpleButton_Click would
            ' return at its first line and the grid would stay empty.
            bEnableEvents = True
            ' Starts the first search with whatever RFC is in the text box. If the box is empty,
            ' the user gets the "must specify the client" message instead of a load.
            SearchSimpleButton.PerformClick()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC570010_Load: {0}", ex.Message))
        Finally
            ' Runs even if a setup step failed: it closes the wait form, clears the status text
            ' and restores the guard and cursor. The worker started by the search keeps running on
            ' its own thread and uses LoadingSplash, not this wait form.
            If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()
            Call SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Applies one UI step requested by the background load. LoadCFDIs fires these steps in a fixed
    ''' order: show splash, clear grid, load grid or show message, then elapsed time, hide splash
    ''' and re-enable events.
    ''' </summary>
    Private Sub EventCallBackGral(sender As Object, e As CLS_BackgroundResponse)
        Try
            ' Values not listed here are ignored. A LOADGRID step with TableValue Nothing empties
            ' the grid; LoadCFDIs sends one before querying and another after an error, so stale
            ' rows are never left next to an error message.
            Select Case e.Response.StepCustom
                Case "SHOWMSSG"
                    MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "SHOWSPLASH"
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "HIDESPLASH"
                    LoadingSplash.Hide()
                Case "ENABLEEVENTS"
                    ' This is how the search releases the guard it took. The worker sends True in
                    ' its Finally, so other actions become usable only after the load has finished
                    ' or failed.
                    bEnableEvents = e.Response.BoolValue
                Case "LOADGRID"
                    InvoicesGridControl.DataSource = e.Response.TableValue
                Case "PROGRAMMESSAGE"
                    SetProgramMessage(e.Response.MssgGral)
            End Select
        Catch ex As Exception
            ' Exceptions raised while a step is applied are shown here and do not travel back to
            ' the code that fired the step.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub EventCallBack2Gral(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "SHOWMSSG"
                    MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "SHOWSPLASH"
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "HIDESPLASH"
                    LoadingSplash.Hide()
                Case "ENABLEEVENTS"
                    bEnableEvents = e.Response.BoolValue
                Case "LOADGRID"
                    InvoicesGridControl.DataSource = e.Response.TableValue
                Case "PROGRAMMESSAGE"
                    SetProgramMessage(e.Response.MssgGral)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   SearchSimpleButton_Click
    ''' Descripción:             Muestra todas las facturas asociadas al Cliente
    ''' Parámetros:              sender   (Object)
    '''                          e        (EventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.2.0
    ''' </summary>
    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        ' While a load is running, the guard stays False until the worker fires ENABLEEVENTS, so
        ' further clicks on Search are ignored rather than starting a second thread.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try

            ' An RFC made only of spaces counts as empty. This method has no Finally, so the guard
            ' is restored by hand before this early exit; without that line every handler would
            ' stay disabled.
            If String.IsNullOrEmpty(RFCClientTextEdit.Text.Trim()) Then
                MessageBox.Show("Debe especificar el cliente del cual desea obtener las facturas.")
                bEnableEvents = True
                Exit Sub
            End If
            ' The configuration and the RFC are taken into locals on the UI thread. The worker
            ' lambda uses these values and never reads the text box from its own thread.
            Dim _GeneralConfig As CLS_GeneralConfigInfo = gGeneralConfig
            Dim _RFC As String = RFCClientTextEdit.Text.Trim()
            ' The thread is built unstarted and handed to RunMethod. The guard is not restored
            ' here because LoadCFDIs restores it through the ENABLEEVENTS step when it ends.
            CallBack.RunMethod(New System.Threading.Thread(Sub() LoadCFDIs(_GeneralConfig, _RFC)))

        Catch ex As Exception
            MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   ViewBarButtonItem_ItemClick
    ''' Descripción:             Muestra la Vista Previa de la Factura.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub ViewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando mostrar la vista previa...")
            ' The preview works on the checked rows. The selection is cleared only when the
            ' preview returns normally, so after an error the check marks stay in place for a
            ' retry.
            Call InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
            TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(String.Format("ViewBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   ResendBarButtonItem_ItemClick
    ''' Descripción:             Reenvia la Factura al correo ingresado.
    ''' Parámetros:              sender   (Objetc)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub ResendBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ResendBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando reenviar facturas...")
            ' Moves focus to the next control first, which ends any edit still open in the focused
            ' control before the helper reads the selection.
            Me.ProcessTabKey(True)
            ' Receives the form's progress control together with the selection.
            Call InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
        Catch ex As Exception
            MessageBox.Show(String.Format("ResendBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            ' Unlike the preview, the selection is cleared in Finally here, so it is reset whether
            ' or not resending succeeded.
            TempGridCheckMarksSelection.ClearSelection()
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   CopyOperationBarButtonItem_ItemClick
    ''' Descripción:             Copia la Prefactura asociada a la pre-Factura.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub CopyOperationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentado copiar prefacturas...")
            ' Gets the same progress control as resend. The check marks are cleared only when the
            ' copy completes without an exception.
            Call InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)
            TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(String.Format("CopyOperationBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   CancelBarButtonItem_ItemClick
    ''' Descripción:             Cancela la factura seleccionada.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        ' These locals are prepared before the Try block. _ExistePago records whether an unstamped
        ' payment was cancelled during the checks below and is passed to Cancel, so the
        ' cancellation knows a payment was removed first.
        Dim _CFDGeneralConfig As New CLS_GeneralConfigBAL()
        _CFDGeneralConfig.LoadGeneralConfiguracion()
        Dim _PolizaId As String = Nothing
        Dim _SerieInfo As New CLS_SerieInfo()
        Dim _SerieBal As New CLS_SerieBAL()
        Dim _ExistePago As Boolean = False
        Try
            ' Exactly one invoice must be checked. Both early exits still run the Finally block,
            ' which clears the selection, restores the guard and refreshes the grid through the
            ' search button.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            ' num_doc and BookId together identify the stored document. A DBNull or non-numeric
            ' value makes CInt throw, and the Catch below reports it with the handler name.
            Dim _IdComprobante As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"))
            Dim _BookId As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("BookId"))

            Dim _ComprobanteInfo As New CLS_ComprobanteInfo()
            Dim _ComprobanteBal As New CLS_ComprobanteBAL()
            _ComprobanteInfo.Id = _IdComprobante
            _ComprobanteInfo.ComprobanteBookId = _BookId
            ' The lookup returns a filled CLS_ComprobanteInfo whose Version string is compared
            ' with the configured CFDI version on the next line.
            _ComprobanteInfo = _ComprobanteBal.GetComprobante(_ComprobanteInfo)

            ' The payment check only runs when the document's version matches the configured one.
            ' For example, with the configuration on CFDI40, a document of version "4.0" is
            ' checked, while a "3.3" document skips the check and goes straight to cancellation.
            If (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And _ComprobanteInfo.Version = "3.3") OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 And _ComprobanteInfo.Version = "4.0") Then
                ' Total and Saldo differing means part of the invoice has been paid, so its
                ' payments are checked before cancelling. A null Saldo is taken as 0. Example:
                ' Total 1,160.00 with Saldo 1,160.00 goes straight to cancellation, while Saldo
                ' 400.00 leads to the payment check.
                If CDec(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("Total").ToString()) <> CDec(IIf(Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("Saldo")), CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("Saldo").ToString(), 0)) Then

                    ' Loads the payment documents that reference the checked invoice's UUID. Each
                    ' row is then examined in turn.
                    Dim dt = New Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("UUID").ToString())
                    For Each row As DataRow In dt.Rows
                        ' Payments already marked as cancelled are passed over and do not block
                        ' the invoice.
                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso Not row.Item("IsCancelled").ToString().Trim() = "True" Then
                            ' An empty PUUID marks a payment that has not been stamped yet.
                            ' Answering Yes cancels that payment and moves on to the next row;
                            ' answering No aborts the whole cancellation.
                            If String.IsNullOrEmpty(row.Item("PUUID").ToString()) Then
                                Dim dialogResult = MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If dialogResult = DialogResult.Yes Then
                                    Dim getRecepcion As New CLS_InvoicesPagos
                                    _ExistePago = True
                                    getRecepcion.CancelarPago(row.Item("idPago").ToString(), False)
                                    Continue For
                                Else
                                    Exit Sub
                                End If
                            Else
                                ' A stamped, active payment always blocks cancellation. The method
                                ' exits before Cancel is called, but Finally still clears the
                                ' selection and refreshes the grid.
                                MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If

            SetProgramMessage("Intentando cancelar una factura...")
            ' The follow-up accounting below runs only when Cancel returns True. A False result
            ' ends the handler with no message from this code.
            If InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, _ExistePago, False) Then
                Dim _Serie = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString()
                Dim OperacionBal As New CLS_OperacionBAL()
                ' The operation, and with it the accounting policy id, is found from the row's
                ' series and folio number. The series record found here also supplies the book id
                ' and the operation type used below.
                _SerieInfo = _SerieBal.GetSeriesBySerie(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString())
                _PolizaId = OperacionBal.GetOperacionByFolioNumber(_SerieInfo, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioNumber").ToString())
                Dim FolioNumber = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioNumber").ToString()
                If gGeneralConfig.CxCContabilizaAutomatica Then
                    ' A reversal is posted only when automatic accounts-receivable posting is
                    ' configured and the invoice already has a policy. An empty, blank or "0"
                    ' policy id means the invoice was never posted, so there is nothing to
                    ' reverse.
                    If Not String.IsNullOrWhiteSpace(_PolizaId) And Not _PolizaId = "0" Then
                        Dim respuestaS As String = ""
                        Dim ContabilizaBal = New Procesos.CLS_ContabilizaBAL()
                        Dim _Serie_bookId As String = _SerieInfo.BookId
                        Dim _Serie_folio As String = _SerieInfo.Serie
                        ' The folio text is converted implicitly to Integer. A non-numeric folio
                        ' throws an InvalidCastException here, which the handler's Catch reports
                        ' after the invoice has already been cancelled.
                        Dim _IdComprobante_folio As Integer = FolioNumber
                        Dim comprobanteDataSet As eBook.BusinessLayer.CLS_Book_Document = ContabilizaBal.ObtenInfoFACTURA(_Serie_folio, _IdComprobante_folio)
                        ' The document type of the series decides the posting: Ingreso goes
                        ' through ContabilizaFactura and Egreso through ContabilizaNotaDeCredito,
                        ' both with "C". Any other type posts nothing and shows no message.
                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(_SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                            respuestaS = ContabilizaBal.ContabilizaFactura("C", comprobanteDataSet)
                            MessageBox.Show("CxC Contabilización Cancelación Factura: " & respuestaS, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(_SerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                            respuestaS = ContabilizaBal.ContabilizaNotaDeCredito("C", comprobanteDataSet, Nothing, "")
                            MessageBox.Show("CxC Contabilización Cancelación Nota: " & respuestaS, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("CancelBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            ' Cleanup runs on every path, including the early exits. The guard is set back to True
            ' before PerformClick, because the search handler would return immediately while it is
            ' False, and the refreshed grid then shows the new cancellation state.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            SearchSimpleButton.PerformClick()
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   XMLViewerBarButtonItem_ItemClick
    ''' Descripción:             Muestra una vista rapida del xml.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Sub
            End If
            SetProgramMessage("Intentado mostrar el XML de la factura...")
            ' Requires at least one checked row; the early exit still passes through Finally. The
            ' form itself is passed as the second argument.
            Call InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   AddAddendaBarButtonItem_ItemClick
    ''' Descripción:             Agrega la Addenda al XML.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub AddAddendaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentado agregar la addenda a la factura...")
            ' This handler does no count check of its own, so an empty selection reaches
            ' AddAddenda as it is. The check marks are cleared in Finally on every path.
            Call InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show(String.Format("AddAddendaBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   ExportExcelBarButtonItem_ItemClick
    ''' Descripción:             Exporta la vista actual de todas las facturas a Excel
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentado exportar la vista a excel...")
            ' Works on the whole grid control rather than the check marks, and leaves the
            ' selection untouched.
            MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   ExportXMLBarButtonItem_ItemClick
    ''' Descripción:             Exporta el XML de la factura seleccionada.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub ExportXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Sub
            End If
            SetProgramMessage("Intentado exportar el xml de las facturas seleccionadas...")
            ' Requires at least one checked row. Unlike most actions, the selection is not cleared
            ' afterwards, so the same rows stay checked.
            Call InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportXMLBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   ExportPDFBarButtonItem_ItemClick
    ''' Descripción:             Exporata la factura seleccionada a formato PDF.
    ''' Parámetros:              sender   (Object)
    '''                          e        (ItemClickEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub ExportPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
            ' No count check is done here, and the check marks remain after the export.
            Call InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportPDFBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   GridView1_RowStyle
    ''' Descripción:             Función que se activa cuando se renderiza el GridView.
    ''' Parámetros:              sender   (Object)
    '''                          e        (RowStyleEventArgs)
    ''' Retorno:                 N/A
    ''' Creación:                8/02/2016
    ''' Código:                  Facturak 005.1.3
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        ' Handles with negative values, such as group rows and the new-item row, are not data rows
        ' and are skipped. The isCancelled cell has to hold a value convertible to Boolean,
        ' because CBool on DBNull throws.
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.RowHandle >= 0 Then
            ' Cancelled invoices take precedence: they get the salmon colours, and their
            ' cancellation status is not examined.
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            Else
                ' For invoices that are not cancelled, a null EstatusCancelacion leaves the
                ' default look. Only the status value 6 gets the orange-to-light-yellow colours.
                If Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) Then
                    If CInt(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) = 6 Then
                        e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                        e.Appearance.BackColor2 = Color.LightYellow
                    End If
                End If
            End If

        End If
    End Sub



    ''' <summary>
    ''' Styles rows of the payments view the same way, marking cancelled payments in salmon. It
    ''' expects a non-null IsCancelled value in each data row.
    ''' </summary>
    Private Sub PagosGridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.RowHandle >= 0 Then
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ''' <summary>
    ''' Obtencion de RFC Proyectos Siaf y Zalrevik 
    ''' </summary> 
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        ' The project list is read from DeserializeProjects on each call. A Nothing or empty list
        ' ends the search with Nothing.
        Dim ProjectsEnlace As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
        Dim RfcProyect As String = Nothing
        Try
            Dim _ProjectBAL As New CoreFoundation.CHK_NET.BusinessLayer.CLS_Project()
            ProjectsEnlace = _ProjectBAL.DeserializeProjects()

            If ProjectsEnlace IsNot Nothing AndAlso ProjectsEnlace.Count > 0 Then
                ' "Sinf" returns the project's database name and "Zalrevik" a full connection
                ' string. Any other value, no match, or any exception returns Nothing. When the
                ' project id in the general configuration is 0, CONFIG.ProjectCode is matched
                ' instead. The loop does not stop at a match, so the last matching project wins.
                Select Case Proyecto
                    Case "Sinf"
                        For Each _projectInfo In ProjectsEnlace
                            'Para la búsqueda de proyecto tomamos en cuenta la configuración general de Facturak y no la variable del archivo de configuración.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If _projectInfo.Id = CONFIG.ProjectCode Then
                                    RfcProyect = _projectInfo.EbookDatabase
                                End If
                            Else
                                If _projectInfo.Id = gGeneralConfig.IdSINFProject Then
                                    RfcProyect = _projectInfo.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each _projectInfo In ProjectsEnlace
                            'Para la búsqueda de proyecto tomamos en cuenta la configuración general de Facturak y no la variable del archivo de configuración.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If _projectInfo.Id = CONFIG.ProjectCode Then
                                    ' The connection string is built from the project's server,
                                    ' user, password and database fields, while the "Sinf" branch
                                    ' returns only the database name.
                                    RfcProyect = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(_projectInfo.EbookServer, _projectInfo.EbookUser, _projectInfo.EbookPassword, _projectInfo.EbookDatabase)
                                End If
                            Else
                                If _projectInfo.Id = gGeneralConfig.IdZalrevikProject Then
                                    RfcProyect = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(_projectInfo.EbookServer, _projectInfo.EbookUser, _projectInfo.EbookPassword, _projectInfo.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If

        Catch ex As Exception

        End Try
        Return RfcProyect
    End Function

    ''' <summary>
    '''Crear el Pago hacia el Sistema Contable Sinf
    ''' </summary>
    Private Sub PagoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagoBarButtonItem.ItemClick
        ' Builds one payment from the checked invoices. Every invoice is validated first, and any
        ' failure throws before a payment is generated, so nothing is produced for a partly valid
        ' selection.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            ' The general configuration is loaded on demand if it has not been loaded yet. The
            ' accounting connection string is resolved once and reused by later payments.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            If Not gGeneralConfig Is Nothing Then
                ' A project id of 0 or less means no accounting project is set up, so the handler
                ' stops before any lookup.
                If gGeneralConfig.IdSINFProject <= 0 Then
                    Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                End If
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    Call GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
            Dim _MdiPagos As New CLS_RecepcionPagos
            _MdiPagos.SplashScreenManager1 = SplashScreenManager1
            _MdiPagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            ' Builds one operation for each checked row, in selection order. With nothing checked
            ' the list is empty, the loops do nothing, and no payment is attempted.
            Dim _oOperacionList = GetOperations()

            Dim pPago As CLS_OperacionInfo = Nothing

            Dim _Client As New Client()
            For x = 0 To _oOperacionList.Count - 1

                Dim _ClientInfoSinf As New CLS_ClientInfo()
                ' An IDCliente of 0 looks the client up by RFC alone; otherwise the id narrows the
                ' lookup. A client without an accounting account stops the whole payment.
                If _oOperacionList(x).IDCliente = 0 Then
                    _ClientInfoSinf = _Client.GetClient(_oOperacionList(x).Receptor.Rfc)
                Else
                    _ClientInfoSinf = _Client.GetClient(_oOperacionList(x).Receptor.Rfc, _oOperacionList(x).IDCliente)
                End If
                If _ClientInfoSinf Is Nothing OrElse String.IsNullOrEmpty(_ClientInfoSinf.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.",
                                                      _oOperacionList(x).Receptor.Rfc))
                End If
                Dim cxcMovimientos = New CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}

                ' The outstanding balance is read from accounting using the client's account and
                ' the invoice folio. For example, with three invoices where the second has a
                ' balance of 0, the loop throws on the second and no payment is generated.
                Dim Saldo As Double = Convert.ToDouble(cxcMovimientos.GetSaldoFactura(_ClientInfoSinf.CveCtaContable, _oOperacionList(x).FolioNumber))

                ' An invoice without a posted policy, meaning an empty or "0" cxcFolioPoliza, is
                ' rejected before its balance is considered, with a message asking for it to be
                ' posted first.
                If String.IsNullOrEmpty(_oOperacionList(x).cxcFolioPoliza) OrElse _oOperacionList(x).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.",
                                                        _oOperacionList(x).FolioNumber))
                Else
                    If Saldo <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                End If
            Next

            If Not _oOperacionList Is Nothing AndAlso _oOperacionList.Count > 0 Then
                Dim _ResultGeneracionPago As Boolean = False

                ' The configured client payment type chooses the generator. An unlisted type falls
                ' back to the same call as Normal.
                Select Case gGeneralConfig.TipoPagoClientes
                    Case CLS_GeneralConfigInfo.eTipoClientePago.Normal
                        _ResultGeneracionPago = _MdiPagos.GenerarPago(_oOperacionList, pPago, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                    Case CLS_GeneralConfigInfo.eTipoClientePago.GrupoOASIS
                        _ResultGeneracionPago = _MdiPagos.GenerarPagoOASIS(_oOperacionList, pPago, False, 0)
                    Case CLS_GeneralConfigInfo.eTipoClientePago.Generico
                        _ResultGeneracionPago = _MdiPagos.GenerarPagoHotelGenerico(_oOperacionList, pPago, False, 0, False)
                    Case Else
                        _ResultGeneracionPago = _MdiPagos.GenerarPago(_oOperacionList, pPago, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                End Select

                ' On success the guard is released before PerformClick so that the grid refresh
                ' actually runs. The wait form is then closed so it does not cover the
                ' confirmation.
                If _ResultGeneracionPago Then
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()
                    If SplashScreenManager1.IsSplashFormVisible = True Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    Dim ComplementoXComprobante As String = ""
                    ' A confirmation is shown only if pPago is set after generation. It names the
                    ' policy and the payment's series and folio.
                    If Not pPago Is Nothing Then
                        ComplementoXComprobante = $" y el comprobante [{pPago.FolioSerie}-{pPago.FolioNumber}]"
                        MessageBox.Show($"Pago generado correctamente con la poliza [{pPago.cxcFolioPoliza}]{ComplementoXComprobante}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Genera un pago para varias facturas seleccionadas.
    ''' </summary>
    Private Sub PagoMultiBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagoMultiBarButtonItem.ItemClick
        ' Works like the single-payment handler but produces one payment for several invoices and
        ' then opens a payment form. Here each invoice's amount is replaced by its outstanding
        ' balance.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            If Not gGeneralConfig Is Nothing Then
                If gGeneralConfig.IdSINFProject <= 0 Then
                    Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                End If
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    Call GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
            Dim _MdiPagos As New CLS_RecepcionPagos
            _MdiPagos.SplashScreenManager1 = SplashScreenManager1
            _MdiPagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            Dim _oOperacionList = GetOperations()

            Dim _ClientDB As New Client()
            For x = 0 To _oOperacionList.Count - 1

                Dim _ClientInfoSinf As New CLS_ClientInfo()
                If _oOperacionList(x).IDCliente = 0 Then
                    _ClientInfoSinf = _ClientDB.GetClient(_oOperacionList(x).Receptor.Rfc)
                Else
                    _ClientInfoSinf = _ClientDB.GetClient(_oOperacionList(x).Receptor.Rfc, _oOperacionList(x).IDCliente)
                End If
                ' When the configuration is on CFDI40 but the invoice is version "3.3", the
                ' receiver's trade name, legal name, postal code and CFDI use are overwritten with
                ' the client record's current values. The generated payment then carries data for
                ' the newer version.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso _oOperacionList(x).Version = "3.3" AndAlso _ClientInfoSinf IsNot Nothing Then
                    _oOperacionList(x).Receptor.NombreComercial = _ClientInfoSinf.NombreComercial
                    _oOperacionList(x).Receptor.RazonSocial = _ClientInfoSinf.RazonSocial
                    _oOperacionList(x).Receptor.DomicilioFical.CodigoPostal = _ClientInfoSinf.CodigoPostal
                    _oOperacionList(x).Receptor.UsoCFDI = _ClientInfoSinf.UsoCFDI
                End If
                If _ClientInfoSinf Is Nothing OrElse String.IsNullOrEmpty(_ClientInfoSinf.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.",
                                                      _oOperacionList(x).Receptor.Rfc))
                End If
                Dim cxcMovimientos = New CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}

                Dim Saldo As Double = Convert.ToDouble(cxcMovimientos.GetSaldoFactura(_ClientInfoSinf.CveCtaContable, _oOperacionList(x).FolioNumber))

                If String.IsNullOrEmpty(_oOperacionList(x).cxcFolioPoliza) OrElse _oOperacionList(x).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.",
                                                        _oOperacionList(x).FolioNumber))
                Else
                    If Saldo <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                End If
                ' The amount to pay becomes the outstanding balance. For example, an invoice of
                ' 1,000.00 with 600.00 already paid has a balance of 400.00, so TotalImporte is
                ' set to 400.00.
                If Saldo > 0 Then
                    _oOperacionList(x).TotalImporte = CDec(Saldo)
                End If
            Next

            If Not _oOperacionList Is Nothing AndAlso _oOperacionList.Count > 0 Then
                ' The guard is released before generation here. The Finally block releases it
                ' again however the handler ends.
                bEnableEvents = True
                Dim _FolioFiscalPago As String = String.Empty
                Dim _PagoInfo As CLS_SurcursalInfo = Nothing
                Dim _FolioFiscalPagoList As New List(Of String)
                Dim _pPago As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()

                For Each _oOperacionInfo As CLS_OperacionInfo In _oOperacionList
                    ' A second pass rejects any operation whose amount is not positive. It shows a
                    ' warning with the document's UUID and leaves the handler, and Finally still
                    ' runs.
                    If Convert.ToDouble(_oOperacionInfo.TotalImporte) <= 0 Then
                        MessageBox.Show("El comprobante [" & _oOperacionInfo.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Next

                ' Besides the returned payment, the folio and branch locals are passed into the
                ' call. The folio value is added to the list whatever it holds afterwards, even if
                ' it is still empty.
                _pPago = _MdiPagos.GenerarPagoMulti(_oOperacionList, Nothing, Nothing, _FolioFiscalPago, "", True, _PagoInfo)

                _FolioFiscalPagoList.Add(_FolioFiscalPago)
                If Not _pPago Is Nothing Then
                    If SplashScreenManager1.IsSplashFormVisible = True Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    ' The payment form is opened modally with the generated payment, the branch
                    ' info and the operation list. The same list is passed both as OperacionList
                    ' and Auto_OperacionList.
                    Dim _PagoForm = New xFEC1130011 With {.PagoInfoExtra = _FolioFiscalPagoList, .PF_SucursalInfo = _PagoInfo, .InitialPag = _pPago, .OperacionList = _oOperacionList, .Auto_OperacionList = _oOperacionList}
                    _PagoForm.ShowDialog()
                End If

                ' The grid is refreshed whether or not a payment was returned, so the balances
                ' shown reflect whatever generation did.
                SearchSimpleButton.PerformClick()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()
            Cursor = Cursors.Default
            bEnableEvents = True
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   LoadUserPermissions
    ''' Descripción:             Carga los permisos del usuarios que indican si puede 
    '''                          usar o no un boton del ribbon.
    ''' Parámetros:              N/A
    ''' Retorno:                 N/A
    ''' Creación:                27/08/2015
    ''' Código:                  Facturak 006.1.3
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            ' This text appears on the wait form opened in Load, which is the only place this
            ' method is called from.
            SplashScreenManager1.SetWaitFormDescription("Cargando los permisivos del usuarios...")
            Dim _DatCLS_Permission As New CLS_PermissionBAL()
            FacturakPermissions = _DatCLS_Permission.GetUserPermissionsOverFacturak()
            ' Each listed ribbon button takes its Enabled state from the permission at its
            ' position. Buttons not listed here, such as the Excel, PDF and payment buttons, keep
            ' their designer state. If no permissions come back, every button keeps its designer
            ' state.
            If Not FacturakPermissions Is Nothing Then
                ViewBarButtonItem.Enabled = FacturakPermissions(10)
                ResendBarButtonItem.Enabled = FacturakPermissions(11)
                CopyOperationBarButtonItem.Enabled = FacturakPermissions(15)
                CancelBarButtonItem.Enabled = FacturakPermissions(16)
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                AddAddendaBarButtonItem.Enabled = FacturakPermissions(14)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Función/Procedimiento:   SetCFDVersionColumns
    ''' Descripción:             Visualiza las columnas de la versión del CFDi
    ''' Parámetros:              N/A
    ''' Retorno:                 N/A
    ''' Creación:                19/02/2016
    ''' Código:                  Facturak 005.2.3
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            SplashScreenManager1.SetWaitFormDescription("Cargando la configuración general...")
            ' The configuration is read again here rather than taken from gGeneralConfig. Only a
            ' record with Id above 0 is applied; otherwise the columns keep their designer
            ' visibility.
            Dim _ConfigCFD As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            If Not _ConfigCFD Is Nothing Then
                If _ConfigCFD.Id > 0 Then
                    ' For CFDI22 the UUID and stamping-date columns are hidden; for any other
                    ' version they are left as designed.
                    If _ConfigCFD.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                        UUIDGridColumn.Visible = False
                        FechaTimbradoGridColumn.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Turns the checked grid rows into operations for the payment handlers. Each row's series,
    ''' document and operation are looked up in turn. The list follows selection order and is empty
    ''' when nothing is checked. A failed lookup is not caught here and reaches the caller's Catch.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBal As New CLS_SerieBAL()
        Dim _ComprobanteBal As New CLS_ComprobanteBAL()
        Dim _OperacionBal As New CLS_OperacionBAL()
        Dim _oOperacionList As New List(Of CLS_OperacionInfo)

        ' The wait form is opened if it is not already showing, so this can be called both from
        ' inside the payment handlers and on its own.
        If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
        End If
        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For x = 0 To TempGridCheckMarksSelection.SelectedCount - 1

            Dim _IdComprobante As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView).Item("num_doc"))
            Dim _BookId As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView).Item("BookId"))
            Dim _serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView).Item("FolioSeries").ToString()

            Dim _SerieInfo As New CLS_SerieInfo()
            Dim _ComprobanteInfo As New CLS_ComprobanteInfo()
            _SerieInfo = SerieBal.GetSeriesBySerie(_serie)

            _ComprobanteInfo.Id = _IdComprobante
            _ComprobanteInfo.ComprobanteBookId = _BookId
            _ComprobanteInfo = _ComprobanteBal.GetComprobante(_ComprobanteInfo)

            ' The operation is found through the book and operation ids stored on the document,
            ' not through the grid row, so the row has to map to an existing document first.
            _oOperacionList.Add(_OperacionBal.GetOperacionByComprobante(_SerieInfo, _ComprobanteInfo.OperationBookId, _ComprobanteInfo.OperationId))
        Next
        Return _oOperacionList
    End Function
    ''' <summary>
    '''     Prueba para Facturajes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BarButtonItemPagosXFactoraje_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemPagosXFactoraje.ItemClick
        ' A payment variant that checks for an empty selection before any work and skips the
        ' receiver update done for CFDI40. Its result opens xFEC1130012 instead of xFEC1130011.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para generar Pago.")
                Exit Sub
            End If

            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If

            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            If Not gGeneralConfig Is Nothing Then
                If gGeneralConfig.IdSINFProject <= 0 Then
                    Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                End If
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    Call GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
            Dim _MdiPagos As New CLS_RecepcionPagos
            _MdiPagos.SplashScreenManager1 = SplashScreenManager1
            _MdiPagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            Dim _oOperacionList = GetOperations()

            Dim _ClientDB As New Client()
            For x = 0 To _oOperacionList.Count - 1

                Dim _ClientInfoSinf As New CLS_ClientInfo()
                If _oOperacionList(x).IDCliente = 0 Then
                    _ClientInfoSinf = _ClientDB.GetClient(_oOperacionList(x).Receptor.Rfc)
                Else
                    _ClientInfoSinf = _ClientDB.GetClient(_oOperacionList(x).Receptor.Rfc, _oOperacionList(x).IDCliente)
                End If
                If _ClientInfoSinf Is Nothing OrElse String.IsNullOrEmpty(_ClientInfoSinf.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.",
                                                      _oOperacionList(x).Receptor.Rfc))
                End If
                Dim cxcMovimientos = New CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}

                Dim Saldo As Double = Convert.ToDouble(cxcMovimientos.GetSaldoFactura(_ClientInfoSinf.CveCtaContable, _oOperacionList(x).FolioNumber))

                If String.IsNullOrEmpty(_oOperacionList(x).cxcFolioPoliza) OrElse _oOperacionList(x).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.",
                                                        _oOperacionList(x).FolioNumber))
                Else
                    If Saldo <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                End If
                ' As in the multi-payment handler, the amount becomes the outstanding balance read
                ' just above.
                If Saldo > 0 Then
                    _oOperacionList(x).TotalImporte = CDec(Saldo)
                End If
            Next

            If Not _oOperacionList Is Nothing AndAlso _oOperacionList.Count > 0 Then
                bEnableEvents = True
                Dim _FolioFiscalPago As String = String.Empty
                Dim _PagoInfo As CLS_SurcursalInfo = Nothing
                Dim _FolioFiscalPagoList As New List(Of String)
                Dim _pPago As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()

                For Each _oOperacionInfo As CLS_OperacionInfo In _oOperacionList
                    If Convert.ToDouble(_oOperacionInfo.TotalImporte) <= 0 Then
                        MessageBox.Show("El comprobante [" & _oOperacionInfo.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Next

                ' The same multi-payment generator is used here, with the same arguments as the
                ' multi-payment handler.
                _pPago = _MdiPagos.GenerarPagoMulti(_oOperacionList, Nothing, Nothing, _FolioFiscalPago, "", True, _PagoInfo)

                _FolioFiscalPagoList.Add(_FolioFiscalPago)
                If Not _pPago Is Nothing Then
                    If SplashScreenManager1.IsSplashFormVisible = True Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    Dim _PagoForm = New xFEC1130012 With {.PagoInfoExtra = _FolioFiscalPagoList, .PF_SucursalInfo = _PagoInfo, .InitialPag = _pPago, .OperacionList = _oOperacionList, .Auto_OperacionList = _oOperacionList}
                    _PagoForm.ShowDialog()
                End If

                SearchSimpleButton.PerformClick()
            End If

            ' The check marks are cleared here on success and again in Finally, so they are reset
            ' on every exit.
            TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()
            Cursor = Cursors.Default
            bEnableEvents = True
            TempGridCheckMarksSelection.ClearSelection()
        End Try


    End Sub


    ''' <summary>
    ''' Runs on the worker thread started by the search. It never touches controls directly: every
    ''' UI change is a CallBack.FireEvent step, and its Finally always hides the splash and releases
    ''' the guard.
    ''' </summary>
    Private Sub LoadCFDIs(_gGeneralConfig As CLS_GeneralConfigInfo, _RFC As String)

        Dim watch As New Stopwatch()
        watch.Start()

        Try
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
            ' The grid is emptied first so that rows from a previous client are not shown while
            ' this client's invoices load.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOADGRID", .TableValue = Nothing})

            Dim _ComprobanteBal As New CLS_ComprobanteBAL()
            Dim _DatosComprobante As New DataTable
            ' For CFDI33 and CFDI40 the query also needs the accounting database name, which
            ' GetNameDBSinf resolves. Other versions query by RFC alone.
            If _gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse _gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo proyecto de contabilidad"})
                Dim _DBName As String = GetNameDBSinf(_gGeneralConfig)

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
                _DatosComprobante = _ComprobanteBal.GetComprobantesEmitidosCliente(_RFC, _DBName)

            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
                _DatosComprobante = _ComprobanteBal.GetComprobantesEmitidosTable(_RFC)
            End If

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Cargando la información de los pagos..."})
            Dim hasStatusAplicado As Boolean = False
            If Not _DatosComprobante Is Nothing Then


                Dim SeriePagoBal As New CLS_SerieBAL()
                ' Series used for payment documents. Rows in these series are taken out of the
                ' invoice list and are shown only through the payments relation.
                Dim _DTPagosSeries As DataTable = SeriePagoBal.GetSeriesPAG()

                Dim SerieNotasCreditoBal As New CLS_SerieBAL()
                Dim querySeriesNC = SerieNotasCreditoBal.GetSeriesNotasCreditoQueryPart()

                Dim listSeriesNC As New List(Of String)
                ' Pulls each quoted word from the credit-note query fragment. For example, a
                ' fragment containing 'NC','NCR' gives the list NC, NCR.
                Dim querySeriesNCList = System.Text.RegularExpressions.Regex.Matches(querySeriesNC, "'(\w+)'")

                For index1 = 0 To querySeriesNCList.Count - 1
                    listSeriesNC.Add(querySeriesNCList(index1).Value.Replace("'", ""))
                Next

                Dim _ListaRowPagos As New List(Of DataRow)
                Dim _UUIDListNC = String.Empty
                For Each row As DataRow In _DatosComprobante.Rows
                    'Para mantener el Total, Subtotal e IVA negativo
                    If Not IsDBNull(row("FolioSeries")) AndAlso Not String.IsNullOrEmpty(row("FolioSeries")) AndAlso listSeriesNC.Count > 0 AndAlso listSeriesNC.Contains(row("FolioSeries").ToString()) Then
                        ' Credit-note rows are flipped in place. For example, a Total of 500
                        ' becomes -500, and Subtotal and IVA change the same way.
                        row("Total") = (Convert.ToDouble(row("Total").ToString()) * -1)
                        row("Subtotal") = (Convert.ToDouble(row("Subtotal").ToString()) * -1)
                        row("IVA") = (Convert.ToDouble(row("IVA").ToString()) * -1)
                    End If
                    'Pagos
                    For Each serie As DataRow In _DTPagosSeries.Rows
                        ' The first matching payment series marks the row as a payment and stops
                        ' the search. The row is kept for later removal instead of being removed
                        ' now.
                        If row("FolioSeries").ToString() = serie("Series").ToString() Then
                            _ListaRowPagos.Add(row)
                            hasStatusAplicado = True
                            Exit For
                        Else
                            hasStatusAplicado = False
                        End If
                    Next
                    ' Rows that are not payments add their UUID to a quoted, comma-separated list.
                    ' Two invoices give 'A','B', and that text is passed to the payments query.
                    If hasStatusAplicado = False Then
                        If String.IsNullOrEmpty(_UUIDListNC) Then
                            _UUIDListNC = String.Format("'{0}'", row("UUID").ToString())
                        Else
                            _UUIDListNC += String.Format(",'{0}'", row("UUID").ToString())
                        End If
                    End If
                Next
                Dim _DatosPagos As DataTable = New Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(_UUIDListNC, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)

                'Remove Pagos Datatable
                For Each row As DataRow In _ListaRowPagos
                    ' Payment rows are removed only after the loop over Rows has ended, because
                    ' removing rows while enumerating the same collection raises an
                    ' InvalidOperationException.
                    _DatosComprobante.Rows.Remove(row)
                Next

                ' An empty result may come back without columns. The UUID column is added so the
                ' relation below can be built; otherwise Columns("UUID") would be Nothing.
                If _DatosPagos.Columns.Count = 0 Then
                    _DatosPagos.Columns.Add("UUID", Type.GetType("System.String"))
                End If


                'Indicar en el DTComprobantes las columnas que se van a agrupar
                Dim _dsComprob As DataSet = Nothing

                ' When the status column exists, a readable text column is added and filled from
                ' the numeric status. Rows with a null status keep DBNull in eCancelacion.
                If _DatosComprobante.Columns.Contains("EstatusCancelacion") Then

                    If Not _DatosComprobante.Columns.Contains("eCancelacion") Then
                        _DatosComprobante.Columns.Add("eCancelacion", GetType(String))
                    End If

                    For Each row As DataRow In _DatosComprobante.Rows
                        If Not IsDBNull(row("EstatusCancelacion")) Then
                            row("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(CInt(row("EstatusCancelacion")))
                        End If
                    Next

                End If

                _DatosComprobante.TableName = "Compr"
                _DatosPagos.TableName = "Pag"

                ' Both tables have to belong to one DataSet before a relation can join them. The
                ' "Compr" name is used again below to pick the master table.
                _dsComprob = New DataSet("Comp")
                _dsComprob.Tables.Add(_DatosComprobante)
                _dsComprob.Tables.Add(_DatosPagos)

                Dim relation As Object
                ' Links each invoice's UUID to the payments with the same UUID under the name
                ' "Pagos". Passing False creates no constraints, so duplicate invoice UUIDs or
                ' payments without a matching invoice do not throw.
                relation = New DataRelation(
                    "Pagos",
                    _DatosComprobante.Columns("UUID"),
                    _DatosPagos.Columns("UUID"),
                    False)
                _dsComprob.Relations.Add(relation)

                ' Only the master table is sent. Its payments can be reached from each invoice row
                ' through the Pagos relation.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOADGRID", .TableValue = _dsComprob.Tables("Compr")})
            End If

        Catch ex As Exception
            ' On failure the message is shown and the grid is cleared again, so a partial result
            ' is never displayed.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWMSSG", .MssgGral = ex.Message})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOADGRID", .TableValue = Nothing})
        Finally
            watch.Stop()
            ' Elapsed time is shown in the TimeSpan format; for example, 2.5 seconds appears as
            ' 00:00:02.5000000.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRAMMESSAGE", .MssgGral = watch.Elapsed.ToString()})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDESPLASH"})
            ' This step releases the guard taken by SearchSimpleButton_Click. It runs on success
            ' and failure alike, so the form never stays locked after a load.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ENABLEEVENTS", .BoolValue = True})
        End Try
    End Sub


    ''' <summary>
    ''' Resolves the accounting database name. The local project list is tried first; if it gives
    ''' nothing, the system project and then the license service are asked for the project id from
    ''' the configuration.
    ''' </summary>
    Private Function GetNameDBSinf(_gGeneralConfig As CLS_GeneralConfigInfo) As String
        Dim _Proyect As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Dim hasSinf As String = FindProjectSinfZalrevik("Sinf")
        If String.IsNullOrWhiteSpace(hasSinf) Then
            ' A project id of 0 is replaced with CONFIG.ProjectCode. The change is written into
            ' the configuration object that was passed in.
            If _gGeneralConfig.IdSINFProject = 0 Then
                _gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
            End If
            Dim licenseSvcProxy As New CoreFoundation.CHK_NET.BusinessLayer.CLS_LicenseServiceProxy()
            licenseSvcProxy.LicenseServiceActive()
            _Proyect = (New CoreFoundation.CHK_NET.BusinessLayer.CLS_Project()).GetProjectFromSys(_gGeneralConfig.IdSINFProject)
            If _Proyect Is Nothing Then
                _Proyect = licenseSvcProxy.GetProject(_gGeneralConfig.IdSINFProject)
            End If
        End If

        ' The result is the database of a project with a positive Id if one was found. Otherwise
        ' it is the name from the local list, and an empty string if neither exists.
        If _Proyect Is Nothing OrElse _Proyect.Id <= 0 Then
            If String.IsNullOrWhiteSpace(hasSinf) Then
                Return String.Empty
            End If
            Return hasSinf
        End If

        Return _Proyect.EbookDatabase
    End Function

#End Region

    ''' <summary>
    ''' Opens the related-documents window for exactly one checked invoice. Zero or several checked
    ''' rows show a notice, and several also clear the selection.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar una factura.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura, {0} solo se puede Consultar de una por una. {0}", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            Dim _gGeneralConfig As CLS_GeneralConfigInfo = gGeneralConfig
            Dim _RFC As String = RFCClientTextEdit.Text.Trim()
            ' The RFC from the text box goes with the first checked row's UUID. The check marks
            ' are cleared once the window is closed.
            LoadDocumentRelation(_gGeneralConfig, _RFC)

            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub LoadDocumentRelation(_gGeneralConfig As CLS_GeneralConfigInfo, _RFC As String)

        Try
            ' The window opens modally with this form as its owner, for the first checked row's
            ' UUID and the given RFC. Any failure in creating or showing it is reported with the
            ' exception message.
            Dim RelationForm = New xFER150010 With {.UUID = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("UUID"), .RFC = _RFC}
            RelationForm.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show($"No se pudo Cargar la ventan - {ex.Message}")
        End Try
    End Sub

End Class
