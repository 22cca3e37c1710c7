' Runs a ribbon form that lists issued invoices or receipts in a grid with check-mark selection,
' and lets the user preview, view the XML or PDF, re-send by email and cancel a selected document.
' Load runs once: it sets up the grid, permissions, columns and the month and year filter, and
' creates the InvoiceFunctions helper that each action handler calls with the shared
' TempGridCheckMarksSelection. Load and the action handlers use the bEnableEvents flag as a
' re-entrance guard, clearing it with a wait cursor and restoring both in Finally. Cancellation
' checks the single selected row, its payments and its remote cancellable status, and then
' cancels. It may then send the cancellation to Zalrevik, post CxC accounting and re-send the
' acknowledgment, and it always refreshes the search at the end. The grid layout is restored on
' load and saved on close.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.System.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.System.Entities.Organizations
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.eBOOK

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The bStart flag makes this body run only on the first Load. The bEnableEvents flag keeps
    ''' other handlers from acting while the grid and filters are being set up.
    ''' </summary>
    Private Sub xFEC540011_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                FormNameBarStaticItem.Caption = MyBase.Name
                Try
                    InvoicesGridView.ShowFindPanel()
                    ' The selection helper has to exist before any button handler runs, because
                    ' every action reads the checked rows from it and not from the focused row.
                    TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(InvoicesGridView)
                    ' gGeneralConfig is loaded only if no earlier code has filled it. The PDF
                    ' button visibility and most cancellation branches read it later, so they
                    ' depend on this step having succeeded.
                    If gGeneralConfig Is Nothing Then gGeneralConfig = (New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL).LoadGeneralConfiguracion()

                    ' Permissions and the extra column and module configuration run before the
                    ' saved layout is restored further down. This way the restored layout applies
                    ' to the final set of columns.
                    LoadUserPermissions()
                    VerifyExtraColumnsAndModulesConfiguration()
                    VerifyExtraColumnsOfOperation()
                    SetCxcColumns()
                    ConfigurationLookUpEdit()


                    ' The filter defaults to the current year and month. The month is set by its
                    ' Spanish name from the helper, so the combo items must use the same names.
                    YearSpinEdit.Value = Now.Year
                    MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)
                    ' Every column's auto-filter row is switched to substring matching, so typing
                    ' part of a folio or name matches anywhere in the cell.
                    For iCont As Integer = 0 To InvoicesGridView.Columns.Count - 1
                        InvoicesGridView.Columns.Item(iCont).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next
                    ' InvoiceFunctions is created only here. Every action handler calls it, so they
                    ' depend on Load having reached this point; FormClosing skips the layout without it.
                    InvoiceFunctions = New CLS_Invoices
                    ' The layout is restored only after columns and filters are configured, so a
                    ' saved layout overrides those defaults. FormClosing saves it again through
                    ' the same helper.
                    InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)

                    ' m_IsReciboNet only chooses the window title here. The grid and actions are
                    ' the same in both modes.
                    Me.Text = IIf(m_IsReciboNet, "Recibos Emitidos", "Facturas Emitidas")

                    ' The folio search button is turned visible only when the named subset
                    ' configuration exists. Otherwise its designer visibility is kept.
                    Dim SubsSetConfiguration = New CLS_SubSet().GetSubSetConfiguration("SubSet-HiltonFoliosEmitidos")
                    If Not IsNothing(SubsSetConfiguration) Then BuscarXFolioBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always


                    ' The PDF viewer button is shown only when the configuration stores PDFs in
                    ' the database. This assumes gGeneralConfig was loaded above.
                    VerPDFFileBarButtonItem.Visibility = IIf(gGeneralConfig.SavePDFInDB = True, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)


                Catch ex As Exception

                    ' Any setup failure is shown with the handler name as a prefix, and the form
                    ' still opens. Steps after the failing one, including the InvoiceFunctions
                    ' creation, are skipped.
                    MessageBox.Show(String.Format("xFEC540011_Load: {0}", ex.Message))

                Finally
                    ' Finally runs after success or failure, so events are re-enabled and the
                    ' cursor is reset in both cases.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                End Try

            End If

        End If

    End Sub
    Private Sub xFEC540010_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' InvoiceFunctions stays Nothing when Load failed before creating it, so the layout save
        ' is skipped rather than throwing while the form closes.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)

    End Sub
    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle

        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        ' Negative row handles belong to group or special rows. Only real data rows are colored.
        If e.RowHandle >= 0 Then
            ' A cancelled row gets a salmon-to-seashell gradient. This check comes first, so a
            ' cancelled row never shows the pending color.
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))) Then
                e.Appearance.BackColor = System.Drawing.Color.Salmon
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell
            Else
                ' Si el valor de EstatusCancelacion contiene un "6" , se marca la factura como pendiente de cancelar 
                If (IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) = False) Then
                    If (CInt(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) = 6) Then
                        ' Pending rows get an orange-to-light-yellow gradient. Any other status
                        ' keeps the default appearance.
                        e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                        e.Appearance.BackColor2 = Color.LightYellow
                    End If
                End If

            End If
        End If

    End Sub
    Private Sub PagosGridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle

        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If e.RowHandle >= 0 Then
            ' The payments grid reads a column spelled "IsCancelled", unlike "isCancelled" in the
            ' invoices grid. Only cancelled payments are colored.
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled"))) Then
                e.Appearance.BackColor = System.Drawing.Color.Salmon
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell

            End If
        End If

    End Sub
    Private Sub ViewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick

        ' Clearing bEnableEvents makes a second click ignored while this action is still running.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando visualizar la factura...")
                ' The whole selection object is passed in, so PrintPreview decides which checked
                ' rows it previews.
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ViewBarButtonItem_ItemClick: {0}", ex.Message))

            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If

    End Sub
    Private Sub XMLViewerBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando visualizar el XML de la factura...")
                ' The form is passed as the owner, so the XML viewer opens over this window.
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub
    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick

        If bEnableEvents Then


            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando visualizar el PDF de la factura...")
                ' This button is only visible when PDFs are stored in the database, as set in
                ' Load.
                InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me)

            Catch ex As Exception
                MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If

    End Sub
    Private Sub ReSendBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReSendBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando reenviar las facturas seleccionadas...")
                ' Moving focus to the next control takes focus away from an editor that may still
                ' be active before the send reads the selected rows.
                Me.ProcessTabKey(True)
                ' The progress control on this form shows progress while each checked invoice is
                ' re-sent.
                InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)

            Catch ex As Exception
                MessageBox.Show(String.Format("ReSendBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Cancels exactly one checked document. It then runs optional follow-up steps in order:
    ''' Zalrevik notification, CxC accounting and re-sending the acknowledgment. The flags
    ''' pagoCancelado and bSeCancelo carry each step's outcome to the next.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Dim bSeCancelo As Boolean = False
            Dim SerieCFD As String = Nothing
            Dim SerieInfo As New CLS_SerieInfo
            Dim serieBAL As New BusinessLayer.CLS_SerieBAL
            Dim pagoCancelado As Boolean = False
            Dim idPagoPendiente As String = Nothing
            Try

                ' Exit Sub inside Try still runs Finally, so the guard flag, cursor and search
                ' refresh are restored on these early exits too.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If


                ' num_doc and BookId from the grid row identify the document. GetComprobante
                ' reloads the full record, which supplies the version, RFCs, total and UUID used
                ' below.
                Dim docid As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim bookid As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                ComprobanteInfo.Id = docid
                ComprobanteInfo.ComprobanteBookId = bookid
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                ' The payment check runs only when both the configured CFD version and the
                ' document itself are 3.3.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And ComprobanteInfo.Version = "3.3" Then
                    Dim CFDAmount = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString(), Decimal)
                    ' A DBNull or empty Saldo counts as 0. Example: Total 1000 and Saldo 1000
                    ' means nothing was paid, so the check is skipped. Saldo 400, or an empty
                    ' Saldo, differs from 1000, so payments are looked up by UUID.
                    Dim SaldoPendiente = CType(IIf(Not IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = Nothing, TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0), Decimal)
                    If CFDAmount <> SaldoPendiente Then
                        Dim tableComprobantePago = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                        ' Only the first payment row returned is inspected, and a payment already
                        ' marked cancelled does not block the invoice.
                        If tableComprobantePago Is Nothing = False AndAlso tableComprobantePago.Rows.Count > 0 AndAlso tableComprobantePago.Rows(0)("IsCancelled").ToString().Trim() <> "True" Then
                            ' An empty PUUID means the payment was never stamped. The user may
                            ' cancel it together with the invoice. A stamped payment blocks the
                            ' cancellation entirely.
                            If String.IsNullOrEmpty(tableComprobantePago.Rows(0)("PUUID").ToString()) Then
                                If MessageBox.Show(String.Format("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?"), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                                    pagoCancelado = True
                                    idPagoPendiente = tableComprobantePago.Rows(0)("idPago").ToString()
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


                ' The remote status query receives the issuer RFC, receiver RFC, total and UUID
                ' taken from the reloaded record, not from the grid.
                Dim cancelable As EntityObjects.CLS_CfdiStatusInfo = BusinessLayer.CLS_ComprobanteBAL.GetCfdiStatus(CType(ComprobanteInfo.EmisorRFC, String), ComprobanteInfo.ReceptorRfc, Convert.ToDouble(ComprobanteInfo.Total), ComprobanteInfo.UUID)

                ' A Nothing status or a NO_CANCELABLE result goes to the "No Cancelable" message,
                ' and no cancellation is attempted.
                If cancelable IsNot Nothing AndAlso BusinessLayer.CLS_CancelacionCFDI.GetEnumEsCancelable(cancelable.EsCancelable) <> CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE Then
                    SetProgramMessage("Intentando cancelar la factura seleccionada...")
                    ' The pending unstamped payment is cancelled before the invoice, and
                    ' pagoCancelado is also passed to Cancel.
                    If pagoCancelado Then
                        Dim recipe = New CLS_InvoicesPagos()
                        recipe.CancelarPago(idPagoPendiente, False)
                    End If
                    ' bSeCancelo drives the accounting step below. The Zalrevik step checks
                    ' GetSeCancelo on the helper instead.
                    bSeCancelo = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, pagoCancelado, False)


                    If InvoiceFunctions.GetSeCancelo() = True Then
                        If gGeneralConfig IsNot Nothing Then
                            ' Sending to Zalrevik needs a positive project id and automatic
                            ' sending both enabled in the configuration.
                            If gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim Zalrevikproject As New CLS_ProjectInfo
                                Dim gdConnectionString As String = Nothing
                                ' A locally found connection string is used as is. Only when it is
                                ' blank is the project read from the system, then from the license
                                ' service, and a SQL connection string built from its server,
                                ' user, password and database.
                                gdConnectionString = FindProjectSinfZalrevik("Zalrevik")
                                If String.IsNullOrWhiteSpace(gdConnectionString) Then
                                    Dim chkNetBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                    '1. Consultar si esta suscrito.
                                    chkNetBAL.LicenseServiceActive()
                                    '2 consultar la cadena para conctarse a zalrevik
                                    Zalrevikproject = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                                    If Zalrevikproject Is Nothing Then Zalrevikproject = chkNetBAL.GetProject(gGeneralConfig.IdZalrevikProject)
                                    gdConnectionString = SqlHelper.BuildSQLConnectionString(Zalrevikproject.EbookServer, Zalrevikproject.EbookUser, Zalrevikproject.EbookPassword, Zalrevikproject.EbookDatabase)

                                End If
                                Dim zalrevikFunctions As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                Dim Interface2Zalrevik As New CLS_Interface2Zalrevik
                                Dim NumeroDeDocumentosFallidos As Integer = 0
                                Dim documentosFallidos As Object = 0
                                ' The loop covers every checked row, although the checks above
                                ' allow exactly one.
                                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                    ' Rows without a UUID are not sent and only increase the
                                    ' failed-document counter.
                                    If Not String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString.Trim) Then
                                        Dim resultadoDocumentosFalla As Hashtable
                                        Try
                                            'aqui mandamos "SplashScreenManager1" por que es el spashscreen donde se mostrará el progreso del envio
                                            resultadoDocumentosFalla = Interface2Zalrevik.StartCancelacion(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID"), gdConnectionString, SplashScreenManager1, "Clientes", NumeroDeDocumentosFallidos)
                                            ' Any entry in the returned table is thrown as an
                                            ' exception from the first key. The catch shows it,
                                            ' and the loop moves on to the next row.
                                            If (Not resultadoDocumentosFalla Is Nothing) AndAlso (resultadoDocumentosFalla.Keys.Count > 0) Then
                                                For Each item As String In resultadoDocumentosFalla.Keys
                                                    Throw New Exception(resultadoDocumentosFalla(item))
                                                Next
                                            Else
                                                ' On success the grid row is marked IsInZalrevik,
                                                ' and DoEvents lets the UI repaint between
                                                ' documents.
                                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsInZalrevik") = 1
                                                Application.DoEvents()
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End Try

                                    Else
                                        'Aumentamos un documento mas a los documentos fallidos
                                        documentosFallidos += 1
                                    End If
                                Next
                            End If
                        End If
                    End If


                    ' Accounting runs only when Cancel reported success.
                    If bSeCancelo = True Then
                        '037 Obtenemos el folio y la serie del documento cancelado
                        Dim CFDSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                        Dim OpeBAL As New BusinessLayer.CLS_OperacionBAL

                        '037 -Buscamos por la Serie y BookId ya que se repiten los números de folios
                        SerieInfo = serieBAL.GetSeriesBySerie(CFDSerie)
                        'END 037

                        '037 obtengo el número de folio 
                        Dim numfolio As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()


                        ' The operation is looked up by series info and folio number. A blank or
                        ' "0" result skips accounting.
                        SerieCFD = OpeBAL.GetOperacionByFolioNumber(SerieInfo, TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString())

                        If gGeneralConfig.CxCContabilizaAutomatica = True Then
                            'Agregaremos la parte de la contabilizacion
                            If Not String.IsNullOrWhiteSpace(SerieCFD) And SerieCFD <> "0" Then

                                ' 0 selects the default posting process. 2 selects the DorlaTix
                                ' process, which posts only invoices (TipoCfd 1). 1, 3 and any
                                ' other value post nothing.
                                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                    Dim UltimoNumPol As String = ""
                                    Dim Contabiliza As New [BusinessLayer].Procesos.CLS_ContabilizaBAL
                                    Dim serieBookId As Integer = SerieInfo.BookId
                                    ' CInt throws on a non-numeric folio. The outer Catch reports
                                    ' it, and the acknowledgment step is skipped.
                                    Dim NumDoc As Integer = CInt(numfolio)

                                    Dim InfoDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = Contabiliza.ObtenInfoFACTURA(SerieInfo.Serie, NumDoc)
                                    ' The comprobante type of the series chooses the posting:
                                    ' Ingreso posts a cancelled invoice and Egreso posts a
                                    ' cancelled credit note, both with the "C" argument. Each
                                    ' posting shows the resulting policy number.
                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                        UltimoNumPol = Contabiliza.ContabilizaFactura("C", InfoDoc)
                                        MessageBox.Show("CxC Contabilización Cancelación Factura: " & UltimoNumPol, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                        UltimoNumPol = Contabiliza.ContabilizaNotaDeCredito("C", InfoDoc, Nothing, "")
                                        MessageBox.Show("CxC Contabilización Cancelación Nota: " & UltimoNumPol, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                Else

                                    Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                        Case 1

                                        Case 2
                                            Dim UltimoNumPol As String = ""
                                            ' This branch uses the DorlaTix accounting class,
                                            ' which has the same call shape as the default process
                                            ' but handles Ingreso only.
                                            Dim Contabiliza As New [BusinessLayer].Procesos.DorlaTix.CLS_ContabilizaBAL
                                            Dim serieBookId As Integer = SerieInfo.BookId
                                            Dim NumDoc As Integer = CInt(numfolio)

                                            Dim InfoDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = Contabiliza.ObtenInfoFACTURA(SerieInfo.Serie, NumDoc)
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                UltimoNumPol = Contabiliza.ContabilizaFactura("C", InfoDoc)
                                                MessageBox.Show("CxC Contabilización Cancelación Factura: " & UltimoNumPol, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        Case 3
                                        Case Else

                                    End Select

                                End If

                            End If
                        End If

                    End If
                    ' The acknowledgment step depends on the grid row's IsCancelledSAT column, not
                    ' on bSeCancelo. A DBNull value skips it.
                    If IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) = False Then
                        Dim IsCancelled As Boolean = CBool(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT"))


                        ' Both conditions are needed: the row is marked cancelled and the
                        ' configuration enables automatic sending of the acknowledgment.
                        If IsCancelled AndAlso gGeneralConfig.IsAutoSendAcuse Then
                            Dim docid1 As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Dim bookid1 As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                            Dim cfdiSerie1 As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                            Dim ComprobanteInfo1 As New CLS_ComprobanteInfo
                            Dim ComprobanteBAL1 As New BusinessLayer.CLS_ComprobanteBAL
                            ComprobanteInfo1.Id = docid1
                            ComprobanteInfo1.ComprobanteBookId = bookid1
                            'Se obtiene el objeto
                            ComprobanteInfo1 = ComprobanteBAL1.GetComprobante(ComprobanteInfo1)

                            'si el documento cancelado existe en la búsqueda
                            If ComprobanteInfo1 IsNot Nothing AndAlso ComprobanteInfo1.Id > 0 Then
                                ' The re-send happens only when an acknowledgment text is stored.
                                ' Otherwise only a status message is shown.
                                If (Not IsDBNull(ComprobanteInfo1.AcuseCancelado)) AndAlso ComprobanteInfo1.AcuseCancelado <> "" Then
                                    SetProgramMessage("Intentando reenviar las facturas seleccionadas junto con el acuse...")
                                    Me.ProcessTabKey(True)
                                    InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
                                    SetProgramMessage("")
                                Else
                                    SetProgramMessage("No se encontró el acuse de cancelación...")
                                End If
                            End If
                        End If
                    End If

                Else
                    MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque tiene un estatus de No Cancelable.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Any exception in the flow above ends here, so steps after the failing one do not
                ' run.
                MessageBox.Show(String.Format("CancelBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' The search is re-run after every outcome, including early exits and errors, so
                ' the grid shows the current cancellation state.
                SearchSimpleButton.PerformClick()
            End Try
        End If
    End Sub

End Class
