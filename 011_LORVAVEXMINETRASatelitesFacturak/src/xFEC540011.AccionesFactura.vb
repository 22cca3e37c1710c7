' Sets the row colours of the invoice and payment grids and handles the ribbon actions that view,
' resend and cancel the invoices chosen in TempGridCheckMarksSelection. Every action handler
' shares the same pattern: the bEnableEvents flag blocks re-entry while it runs, a wait cursor and
' a status message are shown, and the Finally block restores all three even after an Exit Sub or
' an error. Cancellation is the longest path. It checks that exactly one invoice is selected and
' checks its payments. It asks for the fiscal status, cancels the invoice through
' InvoiceFunctions, and may then notify Zalrevik, post the reversing accounting entry and resend
' the cancellation receipt. It ends by re-running the search.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports DevExpress.LookAndFeel

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Functions and Methods "

#Region "Form Propierties"

#End Region
#Region "Preparando la Vista"


#End Region
#Region "Barra de Control"
#Region "Grid"
#Region "Colores"

    ''' <summary>
    ''' Paints invoice rows: cancelled rows get a salmon-to-seashell colouring, and rows with a
    ''' pending cancellation request get orange-to-light-yellow. BackColor2 only shows when the
    ''' appearance uses a gradient.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        ' Negative handles belong to DevExpress group and special rows, which have no data cells
        ' to read, so they keep the default look.
        If e.RowHandle < 0 Then Return
        Dim Cancelada As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))
        If Cancelada = True Then
            e.Appearance.BackColor = Color.Salmon
            e.Appearance.BackColor2 = Color.SeaShell
            ' A cancelled row keeps its salmon colour even if it also has a pending cancellation
            ' status, because the method leaves here.
            Exit Sub
        End If
        ' A null cancellation status means no request was ever made, and casting DBNull to the
        ' enum would throw, so the cast only runs when a value exists.
        If Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) Then
            Dim EstatusCancelacion = CType(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion")), CLS_ComprobanteInfo.eEstatusCancelacion)
            If EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudPendiente Then
                e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                e.Appearance.BackColor2 = Color.LightYellow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same salmon colouring for cancelled payments. The payment grid's column is spelled
    ''' "IsCancelled", while the invoice grid's is spelled "isCancelled".
    ''' </summary>
    Private Sub PagosGridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If e.RowHandle < 0 Then Return
        Dim Cancelada As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled"))
        If Cancelada = True Then
            e.Appearance.BackColor = Color.Salmon
            e.Appearance.BackColor2 = Color.SeaShell
        End If
    End Sub

#End Region


#End Region
#Region "Acciones"
#Region "Factura"
    ''' <summary>
    ''' bEnableEvents serves as a re-entry guard: a second click during the preview is ignored, and
    ''' Finally sets the flag back to True whether the preview succeeds or fails.
    ''' </summary>
    Private Sub ViewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar la factura...")
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show($"ViewBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Works like the preview handler, but passes the form to ShowXML as well as the selection.
    ''' </summary>
    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el XML de la factura...")
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show($"XMLViewerBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Works like the XML handler, but shows the PDF of the selected invoices.
    ''' </summary>
    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el PDF de la factura...")
                InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show($"VerPDFFileBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Resends every selected invoice by email and reports progress in XtraProgressControl1.
    ''' </summary>
    Private Sub ReSendBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReSendBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando reenviar las facturas seleccionadas...")
                ' Moves the keyboard focus to the next control before the send starts. The receipt
                ' resend near the end of the cancel path does the same.
                Me.ProcessTabKey(True)
                InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
            Catch ex As Exception
                MessageBox.Show($"ReSendBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Cancels exactly one selected invoice. Every Exit Sub inside the Try still runs the Finally
    ''' block, so the guard flag, the cursor and the status bar are reset and the search is re-run
    ''' even when nothing is cancelled.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Dim IsCancelado As Boolean = False
            Dim CfdiHere As CLS_SerieInfo = New CLS_SerieInfo()
            Dim CfdiBAL = New CLS_SerieBAL()
            Dim cancelopago As Boolean
            Dim idPagoPendiente As String = Nothing
            Dim Msg As String = Nothing
            Try
                ' Zero selected rows stops here. More than one also stops, and it clears the check
                ' marks so no stale selection is left behind.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show($"Se ha seleccionado más de una Factura a Cancelar,{vbCrLf}solo se puede Cancelar de una por una.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' num_doc and BookId together identify the voucher. GetComprobante loads it, and
                ' the reloaded Info supplies the version and the values sent in the status query.
                Dim Id As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim Id_book As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim Info As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                Dim Bal As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                Info.Id = Id
                Info.ComprobanteBookId = Id_book
                Info = Bal.GetComprobante(Info)
                ' The payment check applies only when the system is set to CFDI 3.3 and the
                ' invoice itself is version 3.3.
                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And Info.Version = "3.3" Then
                    ' A null Saldo counts as 0. When Total differs from Saldo, some payment may
                    ' exist. For example, Total 1000 and Saldo 400 leads to a payment lookup,
                    ' while Total 1000 and Saldo 1000 skips it.
                    If CDec(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString()) <> CDec(IIf(Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = VariantType.Empty, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString, 0)) Then
                        Dim rp As New Complementos.CLS_RecepcionPagosBAL
                        Dim rpAcuse As DataTable = rp.GetComprobantesByUUID(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                        ' Only the first payment row found by the invoice UUID is checked, and
                        ' only when it is not cancelled. If there are no rows, or the first one is
                        ' cancelled, cancellation goes ahead.
                        If (Not (rpAcuse Is Nothing) AndAlso rpAcuse.Rows.Count > 0 AndAlso rpAcuse.Rows(0)("IsCancelled").ToString.Trim <> "True") Then
                            ' An empty PUUID marks a payment that is not yet stamped; the user may
                            ' cancel it together with the invoice. A stamped payment blocks the
                            ' cancellation completely.
                            If (String.IsNullOrEmpty(rpAcuse.Rows(0)("PUUID").ToString())) Then
                                If MessageBox.Show($"La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                    ' The payment is cancelled below, just before Cancel, and this
                                    ' flag tells Cancel about it.
                                    cancelopago = True
                                    idPagoPendiente = rpAcuse.Rows(0)("idPago").ToString()
                                Else
                                    ' Choosing No leaves without cancelling anything.
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show($"La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If

                    End If
                End If
                ' The status is queried by issuer, receiver, total and UUID. A null result is
                ' treated like No and shows the not-cancellable message. The payment chosen above is
                ' cancelled only when the invoice can be cancelled.
                Dim dtEstado = CLS_ComprobanteBAL.GetCfdiStatus(Info.EmisorRFC, Info.ReceptorRfc, CDbl(Info.Total), Info.UUID)
                If Not dtEstado Is Nothing AndAlso dtEstado.EsCancelable <> SAT.CLS_CfdiStatusBAL.eEsCancelable.No Then
                    Me.SetProgramMessage("Intentando cancelar la factura seleccionada...")
                    If cancelopago Then
                        Dim pagos As New CLS_InvoicesPagos()
                        pagos.CancelarPago(idPagoPendiente, False)
                    End If
                    IsCancelado = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, cancelopago, False)
                    ' This flag is read from InvoiceFunctions after Cancel has run, and it alone
                    ' decides whether the Zalrevik cancellation below is attempted.
                    Dim SeCanceloPeroNoEnTimbra As Boolean = InvoiceFunctions.GetSeCancelo()

                    If SeCanceloPeroNoEnTimbra Then
                        ' The Zalrevik step needs a loaded configuration, a positive project id
                        ' and automatic sending turned on.
                        If (Not MOD_General.gGeneralConfig Is Nothing AndAlso MOD_General.gGeneralConfig.IdZalrevikProject > 0 AndAlso MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik = True) Then
                            Dim Project As CLS_ProjectInfo = New CLS_ProjectInfo
                            Dim ProjectConnectionString As String = Nothing
                            ProjectConnectionString = FindProjectSinfZalrevik("Zalrevik")
                            ' If no connection string is found under the "Zalrevik" name, one is
                            ' built from the project's eBook server settings. The project comes
                            ' from the system table first and from the license service if that
                            ' returns Nothing.
                            If String.IsNullOrWhiteSpace(ProjectConnectionString) Then
                                Dim LicenseSystem As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                LicenseSystem.LicenseServiceActive()
                                Dim PROJECT_MANAGER As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                                Project = PROJECT_MANAGER.GetProjectFromSys(MOD_General.gGeneralConfig.IdZalrevikProject)

                                If Project Is Nothing Then
                                    Project = LicenseSystem.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                                End If
                                ProjectConnectionString = EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                            End If
                            Dim [InterFace] As CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                            Dim iF2GCore As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik()
                            Dim StatusReturnInterfaz As Integer = 0
                            Dim IO_X_CURRDBASE = CObj(0)
                            Dim Query As String = ""
                            ' Goes over every selected row; at this point that is the single
                            ' checked invoice. Rows with a blank UUID are skipped and only
                            ' counted.
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                If Not String.IsNullOrEmpty(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString().Trim) Then
                                    Try
                                        Dim originalErrors = iF2GCore.StartCancelacion(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID"), ProjectConnectionString, SplashScreenManager1, "Clientes", StatusReturnInterfaz)
                                        ' The first error in the returned dictionary is thrown at
                                        ' once. The inner Catch shows it and the loop moves on, so
                                        ' only that first message appears for a row.
                                        If Not originalErrors Is Nothing AndAlso originalErrors.Keys.Count > 0 Then
                                            For Each key As String In originalErrors.Keys
                                                Throw New Exception(originalErrors(key))
                                            Next
                                        Else
                                            ' On success the grid row is marked IsInZalrevik = 1,
                                            ' and DoEvents lets the form repaint between rows.
                                            CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsInZalrevik") = 1
                                            Application.DoEvents()
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                Else
                                    IO_X_CURRDBASE += 1
                                End If
                            Next
                        End If
                    End If
                    ' Accounting is reversed only when InvoiceFunctions.Cancel reports success.
                    ' The series and folio number of the selected row are used to find the
                    ' operation message.
                    If IsCancelado Then
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                        Dim returnOpe = New CLS_OperacionBAL()
                        CfdiHere = CfdiBAL.GetSeriesBySerie(Serie)
                        Dim FolioNumber As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()
                        Msg = returnOpe.GetOperacionByFolioNumber(CfdiHere, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString())
                        If MOD_General.gGeneralConfig.CxCContabilizaAutomatica Then
                            ' Automatic posting needs an operation message that is not blank and
                            ' is not "0". `And` evaluates both sides, which is harmless here
                            ' because both are simple string tests.
                            If Not String.IsNullOrWhiteSpace(Msg) And Msg <> "0" Then
                                ' Process 0 uses the default accounting class and can reverse both
                                ' invoices and credit notes with mode "C". Only the voucher type
                                ' of the series decides which one runs.
                                If MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                    Dim result As String = ""
                                    Dim ContaBal As New Procesos.CLS_ContabilizaBAL

                                    Dim IdSerie As Integer = CfdiHere.BookId
                                    ' FolioNumber must be numeric: "123" becomes 123, while a
                                    ' non-numeric folio throws and ends up in the outer Catch
                                    ' message.
                                    Dim IdFactura As Integer = CInt(FolioNumber)

                                    Dim _Documento As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ContaBal.ObtenInfoFACTURA(CfdiHere.Serie, IdFactura)

                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CfdiHere.OperationType).TipoCfd = TypeCFD.Factura Then
                                        result = ContaBal.ContabilizaFactura("C", _Documento)

                                        MessageBox.Show("CxC Contabilización Cancelación Factura: " + result, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If

                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CfdiHere.OperationType).TipoCfd = TypeCFD.NotadeCredito Then
                                        result = ContaBal.ContabilizaNotaDeCredito("C", _Documento)
                                        MessageBox.Show("CxC Contabilización Cancelación Nota: " + result, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                Else
                                    ' Process 1 does nothing. Process 2 uses the DorlaTix
                                    ' accounting class and reverses only invoices, not credit
                                    ' notes. Any other id posts nothing.
                                    Select Case MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion
                                        Case 1
                                        Case 2
                                            Dim result As String = ""
                                            Dim ContaBal As New Procesos.DorlaTix.CLS_ContabilizaBAL

                                            Dim IdSerie As Integer = CfdiHere.BookId
                                            Dim IdFactura As Integer = CInt(FolioNumber)

                                            Dim _Documento As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ContaBal.ObtenInfoFACTURA(CfdiHere.Serie, IdFactura)

                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(CfdiHere.OperationType).TipoCfd = TypeCFD.Factura Then
                                                result = ContaBal.ContabilizaFactura("C", _Documento)

                                                MessageBox.Show("CxC Contabilización Cancelación Factura: " + result, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    End If
                    ' IsCancelledSAT is read from the grid row as it is held now, not from the
                    ' database. A null value skips the receipt resend.
                    If Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) Then
                        If CBool(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) AndAlso MOD_General.gGeneralConfig.IsAutoSendAcuse = True Then
                            Dim Id_Comprobante As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Dim Id_book_Comprobante As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                            Dim FolioSeries = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                            Dim Info_Comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                            Dim Bal_Comprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                            Info_Comprobante.Id = Id_Comprobante
                            Info_Comprobante.ComprobanteBookId = Id_book_Comprobante
                            ' The voucher is loaded again so that the cancellation receipt
                            ' (AcuseCancelado) is read after the cancellation. An empty or null
                            ' receipt only shows a status message.
                            Info_Comprobante = Bal_Comprobante.GetComprobante(Info_Comprobante)
                            If Not Info_Comprobante Is Nothing Then
                                If (Info_Comprobante.Id > 0) Then
                                    ' A DBNull receipt is mapped to "" so the comparison treats it
                                    ' as missing.
                                    If (If(IsDBNull(Info_Comprobante.AcuseCancelado), "", Info_Comprobante.AcuseCancelado)) <> "" Then
                                        Me.SetProgramMessage("Intentando reenviar las facturas seleccionadas junto con el acuse...")
                                        Me.ProcessTabKey(True)
                                        InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
                                        Me.SetProgramMessage("")
                                    Else
                                        Me.SetProgramMessage("No se encontró el acuse de cancelación...")
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' This message covers both a status of No and a status query that returned
                    ' Nothing.
                    MessageBox.Show($"La Factura no se Puede Cancelar, porque tiene un estatus de No Cancelable.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Any error on this path, including those from the cast, lookup and accounting
                ' calls, ends here. Steps that already finished, such as a cancelled payment, are
                ' not undone.
                MessageBox.Show($"CancelBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

                ' Re-running the search reloads the grids so the new cancellation state and
                ' colours show. This also happens after the early exits and after errors.
                SearchSimpleButton.PerformClick()

            End Try
        End If
    End Sub


#End Region

#End Region
#End Region
#End Region

#Region " Windows Form Designer generated code "

#End Region

End Class
