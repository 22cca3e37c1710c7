' Backs the search, export, print and payment actions of a ribbon form that lists the invoices
' issued in a chosen month. The search handler loads the month's invoices with a query picked by
' CFDI version and project. It then strips out payment-series rows, loads the payments that
' reference the remaining UUIDs and binds both tables to the grid as master and detail. The export
' and print handlers pass the grid's check-mark selection to InvoiceFunctions. The payment handler
' turns that same selection into operations through GetOperations, checks each one against the
' accounting balances, generates the payment and then re-runs the search. All handlers share the
' bEnableEvents re-entrancy flag, the lazily loaded gGeneralConfig and the splash screen.
Imports DevExpress.XtraEditors.Repository
Imports System.ServiceModel

Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports FacturasK = LORVAVEX.MINETRA.Satelites.Facturak
Imports VB = Microsoft.VisualBasic

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "            Campos              "

#End Region

#Region "            SearchBarItems              "

    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        ' bEnableEvents is a re-entrancy guard. While it is False any click is ignored, and the
        ' Finally block always sets it back to True, including after the validation Exit Sub
        ' statements below.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
                Dim ComboBillBalance As New FacturasK.BusinessLayer.CLS_ComprobanteBAL
                ' Only the lower bound is enforced. A year of 2008 or earlier is rejected, and no
                ' upper limit is checked.
                Dim iYear As Integer = CInt(YearSpinEdit.Value)
                ' GetMesNumber maps the month name shown in the combo to its number. Any result of
                ' zero or less is rejected at the next check.
                Dim iMonth As Double = GetMesNumber(Me.MonthComboBoxEdit.Text)
                Dim BindingList As DataTable
                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), Me.MonthComboBoxEdit.Text)
                If Not iYear > 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                If Not iMonth > 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' The general configuration has to be loaded before FindProjectSinfZalrevik, which
                ' reads gGeneralConfig; without it that call fails inside its own Try and returns
                ' Nothing.
                If gGeneralConfig Is Nothing Then
                    Dim _GeneralBAL As New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                    gGeneralConfig = _GeneralBAL.LoadGeneralConfiguracion
                End If

                ' _Project is replaced only when the Sinf lookup comes back blank. It is later
                ' used to pick the project's EbookDatabase when its Id is positive.
                Dim _Project As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                ' For "Sinf" the lookup returns the project's EbookDatabase value, not a full
                ' connection string, and that value is passed straight to the *33 queries below.
                Dim _SinfProject As String = FindProjectSinfZalrevik("Sinf")
                If String.IsNullOrWhiteSpace(_SinfProject) Then
                    ' A zero IdSINFProject falls back to the global project code. The value is
                    ' written into the shared gGeneralConfig, so later lookups and the payment
                    ' path see the same project id.
                    If gGeneralConfig.IdSINFProject = 0 Then
                        gGeneralConfig.IdSINFProject = CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                    End If

                    Dim _LicenseService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    ' The license proxy is activated before it is used as the fallback source at
                    ' the GetProject call.
                    _LicenseService.LicenseServiceActive()
                    Dim _projectService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    ' The project is read from the local system first and requested from the
                    ' license service only when that returns Nothing.
                    _Project = _projectService.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If _Project Is Nothing Then
                        _Project = _LicenseService.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                ' A blank Campos loads the plain invoice tables. A non-blank Campos loads the
                ' operation-joined tables, which also receive CamposSimples in the CFDI 3.3
                ' variants.
                If String.IsNullOrEmpty(Campos.Trim) Then
                    ' Under CFDI 3.3 the database is chosen in order: the resolved project's
                    ' EbookDatabase, then the Sinf lookup result, then the version-neutral query.
                    ' Any other CFDI version always uses the version-neutral query.
                    If gGeneralConfig.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If _Project IsNot Nothing AndAlso _Project.Id > 0 Then
                            BindingList = ComboBillBalance.GetComprobantesEmitidosTable33(iYear, iMonth, _Project.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(_SinfProject) Then
                                BindingList = ComboBillBalance.GetComprobantesEmitidosTable33(iYear, iMonth, _SinfProject)
                            Else
                                BindingList = ComboBillBalance.GetComprobantesEmitidosTable(iYear, iMonth)
                            End If
                        End If
                    Else
                        BindingList = ComboBillBalance.GetComprobantesEmitidosTable(iYear, iMonth)
                    End If
                Else

                    ' The same three-way choice as the blank-Campos branch, applied to the
                    ' operation-joined queries.
                    If gGeneralConfig.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If _Project IsNot Nothing AndAlso _Project.Id > 0 Then
                            BindingList = ComboBillBalance.GetComprobantesEmitidosWithOperationTable33(iYear, iMonth, Campos, CamposSimples, _Project.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(_SinfProject) Then
                                BindingList = ComboBillBalance.GetComprobantesEmitidosWithOperationTable33(iYear, iMonth, Campos, CamposSimples, _SinfProject)
                            Else
                                BindingList = ComboBillBalance.GetComprobantesEmitidosWithOperationTable(iYear, iMonth, Campos)
                            End If
                        End If
                    Else
                        BindingList = ComboBillBalance.GetComprobantesEmitidosWithOperationTable(iYear, iMonth, Campos)
                    End If

                End If

                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
                ' fuePago is overwritten by every comparison in the inner loop. After the loop it
                ' is True only if the row matched a payment series and the loop exited early.
                Dim fuePago As Boolean = False
                If BindingList IsNot Nothing Then
                    Dim FacturalK_BAl As New FacturasK.BusinessLayer.CLS_SerieBAL
                    ' GetSeriesPAG returns the series used for payment receipts. Rows in these
                    ' series are removed from the invoice list and their UUIDs are not queried for
                    ' payments.
                    Dim FacturasKSeries As DataTable = FacturalK_BAl.GetSeriesPAG
                    Dim ListFacturasKSeries As New List(Of DataRow)
                    Dim UUIDsList As String = String.Empty
                    'Quitar prefacturas de pagos externos
                    For Each dr As DataRow In BindingList.Rows
                        If Not IsDBNull(dr("FolioSeries")) Then
                            ' Credit-note rows in series NCA have their amounts negated so that
                            ' grid totals subtract them. For example, a Total of 1160 becomes
                            ' -1160, and Subtotal and IVA flip in the same way.
                            If dr("FolioSeries").ToString = "NCA" Then
                                dr("Total") = CDbl(dr("Total").ToString) * -1
                                dr("Subtotal") = CDbl(dr("Subtotal").ToString) * -1
                                dr("IVA") = CDbl(dr("IVA").ToString) * -1
                            End If
                        End If

                        ' Linear scan of every payment series per invoice row, so the cost grows
                        ' as rows × series. The first match adds the row to the removal list and
                        ' stops the scan.
                        For Each row As DataRow In FacturasKSeries.Rows
                            If dr("FolioSeries").ToString = row("Series").ToString Then
                                ListFacturasKSeries.Add(dr)
                                fuePago = True
                                Exit For
                            Else
                                fuePago = False
                            End If
                        Next
                        ' Payment rows are skipped here. Every other row appends its quoted UUID,
                        ' building a list such as 'A1','B2' for the query that follows.
                        If fuePago Then
                        Else
                            If String.IsNullOrEmpty(UUIDsList) Then
                                UUIDsList = String.Format("'{0}'", dr("UUID").ToString)
                            Else
                                UUIDsList += String.Format(",'{0}'", dr("UUID").ToString)
                            End If
                        End If

                    Next

                    Dim _ComprobantesService As New FacturasK.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    ' Fetches the issued payments linked to the collected UUIDs. Each payment row
                    ' carries a UUID column that is used below to relate it to its invoice.
                    Dim BindingPagos As DataTable = _ComprobantesService.GetComprobantesByUUIDs(UUIDsList, CLS_ComprobanteInfo.eCFDDirection.Emitido)

                    ' Rows are removed only after the For Each over BindingList.Rows has finished,
                    ' because changing a DataRowCollection while it is being enumerated throws.
                    For Each dr As DataRow In ListFacturasKSeries
                        BindingList.Rows.Remove(dr)
                    Next

                    ' A result with no columns still needs a UUID column, or the DataRelation
                    ' built below could not find its child column.
                    If BindingPagos.Columns.Count = 0 Then
                        BindingPagos.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' Converts the numeric EstatusCancelacion into text in eCancelacion. The
                    ' column is added only when missing, and DBNull statuses leave it empty.
                    If BindingList.Columns.Contains("EstatusCancelacion") Then
                        If Not BindingList.Columns.Contains("eCancelacion") Then
                            BindingList.Columns.Add("eCancelacion", GetType(System.String))
                        End If

                        For Each dr As DataRow In BindingList.Rows
                            If Not IsDBNull(dr("EstatusCancelacion")) Then
                                dr("eCancelacion") = FacturasK.BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(CInt(dr("EstatusCancelacion")))
                            End If
                        Next

                    End If

                    BindingList.TableName = "Compr"
                    BindingPagos.TableName = "Pag"

                    ' The invoice table and the payment table go into one DataSet so the relation
                    ' "Pagos" can expose the payments as a detail level under each invoice row in
                    ' the grid.
                    Dim MultiDataSet As New DataSet("Comp")
                    MultiDataSet.Tables.Add(BindingList)
                    MultiDataSet.Tables.Add(BindingPagos)
                    ' createConstraints is False, so payment UUIDs with no matching invoice row,
                    ' and duplicate invoice UUIDs, do not raise constraint errors.
                    Dim relation = New DataRelation("Pagos", BindingList.Columns("UUID"), BindingPagos.Columns("UUID"), False)
                    MultiDataSet.Relations.Add(relation)
                    ' The grid is rebound only when the invoice query returned a table. Otherwise
                    ' the previous rows stay visible.
                    InvoicesGridControl.DataSource = MultiDataSet.Tables("Compr")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                ' The check-mark selection is cleared after every search attempt, because the
                ' selected indexes refer to rows of the grid's earlier contents.
                Me.TempGridCheckMarksSelection.ClearSelection()
                Me.SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            ' Toggles the grid's find panel open or closed on each click.
            If Not InvoicesGridView.IsFindPanelVisible Then
                InvoicesGridView.ShowFindPanel()
            Else
                InvoicesGridView.HideFindPanel()
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

#End Region

#Region "            ExportBarItems              "
    ''' <summary>
    ''' The export and print handlers share one pattern. They take the re-entrancy guard, show a
    ''' status message and hand the current check-mark selection to InvoiceFunctions, and the
    ''' Finally block restores the guard and cursor.
    ''' </summary>
    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")
                ' The whole check-mark selection is passed through, and InvoiceFunctions works out
                ' the rows to export from it.
                Me.InvoiceFunctions.ExportXML(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
                ' Same pattern as the XML export. Unlike printing, the selection is kept
                ' afterwards, so another export can reuse it.
                Me.InvoiceFunctions.ExportPDF(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Sub PrintBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")
                Me.InvoiceFunctions.PrintPDF(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default

                ' After printing, the check marks are cleared so the same invoices are not printed
                ' again by accident.
                Me.TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ExportWordBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando a Word las facturas seleccionadas...")
                ' Sends the selected invoices to Word through InvoiceFunctions, leaving the
                ' selection in place.
                Me.InvoiceFunctions.ExportWord(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "            DropDownBarItems              "
    Private Sub PagoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If Me.bEnableEvents Then


            ' When ProcesoPagosGSMfrm returns True the alternative payment flow handles the click
            ' instead. It runs before the guard is taken, so this handler changes no state on that
            ' path.
            If ProcesoPagosGSMfrm() Then
                ProcesoPagosGSMfrm_ItemClick()
                Return
            End If

            Me.bEnableEvents = False
            Try

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' Loads the general configuration on demand and caches it in gGeneralConfig. If it
                ' is still Nothing the handler throws, and the Catch shows that message.
                If gGeneralConfig Is Nothing Then
                    Dim _GeneralBAL As New FacturasK.BusinessLayer.CLS_GeneralConfigBAL
                    gGeneralConfig = _GeneralBAL.LoadGeneralConfiguracion
                End If

                If gGeneralConfig IsNot Nothing Then
                    ' The Sinf connection string is resolved only once and kept in
                    ' gSinfConnectionString for the PolizaBAL instances built below.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If


                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                Dim GeneradorPagos As New FacturasK.BusinessLayer.Complementos.CLS_RecepcionPagos
                ' The generator gets the form's splash screen and status bar item so it can report
                ' its own progress on them.
                GeneradorPagos.SplashScreenManager1 = SplashScreenManager1
                GeneradorPagos.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
                ' GetOperations returns one operation per checked row, in selection order. That is
                ' why index also addresses GetSelectedRow(index) when the email is copied further
                ' down.
                Dim OperacionesList As List(Of CLS_OperacionInfo) = GetOperations()

                Dim OperationsService As CLS_OperacionInfo = Nothing
                Dim ClientDefault As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                ' Validates every operation before any payment is generated. The first failure
                ' throws and aborts the whole batch, so a payment is never generated for only part
                ' of the selection.
                For index = 0 To OperacionesList.Count - 1
                    Dim dClient As New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                    ' An IDCliente of 0 means the client is looked up by RFC alone. Otherwise the
                    ' RFC and id together select the client.
                    If OperacionesList(index).IDCliente = 0 Then
                        dClient = ClientDefault.GetClient(OperacionesList(index).Receptor.Rfc)
                    Else
                        dClient = ClientDefault.GetClient(OperacionesList(index).Receptor.Rfc, OperacionesList(index).IDCliente)
                    End If

                    If dClient Is Nothing OrElse String.IsNullOrEmpty(dClient.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionesList(index).Receptor.Rfc))
                    End If
                    Dim _Polizas As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {
                        .ConnectionString = gSinfConnectionString
                    }
                    ' The invoice's outstanding balance is read from the client's receivable
                    ' account in the accounting system, identified by the invoice folio number.
                    Dim SaldoActual As Double = CDbl(_Polizas.GetSaldoFactura(dClient.CveCtaContable, OperacionesList(index).FolioNumber))
                    ' An invoice without a receivable voucher, where cxcFolioPoliza is empty or
                    ' "0", counts as not yet posted. A posted invoice with a balance of zero or
                    ' less, for example 0.00, counts as fully paid.
                    If String.IsNullOrEmpty(OperacionesList(index).cxcFolioPoliza) OrElse OperacionesList(index).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionesList(index).FolioNumber))
                    ElseIf SaldoActual <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                    ' A non-blank Email in the grid row overrides the receiver's email on the
                    ' operation.
                    If TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("Email").ToString <> "" Then
                        OperacionesList(index).Receptor.Email = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("Email").ToString
                    End If
                Next

                If OperacionesList IsNot Nothing AndAlso OperacionesList.Count > 0 Then
                    Dim EstaGenerado As Boolean = False
                    ' The generation routine depends on the configured client payment type. Sinf
                    ' and any unrecognised type both use GenerarPago, which also gets the
                    ' SeEnviaAlGenerar setting.
                    Select Case gGeneralConfig.TipoPagoClientes
                        Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Sinf
                            EstaGenerado = GeneradorPagos.GenerarPago(OperacionesList, OperationsService, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                        Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.OASIS
                            EstaGenerado = GeneradorPagos.GenerarPagoOASIS(OperacionesList, OperationsService, False, 0)
                        Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.HotelGenerico
                            EstaGenerado = GeneradorPagos.GenerarPagoHotelGenerico(OperacionesList, OperationsService, False, 0, False)
                        Case Else
                            EstaGenerado = GeneradorPagos.GenerarPago(OperacionesList, OperationsService, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                    End Select


                    If EstaGenerado Then
                        ' The guard is released before PerformClick, because the search handler
                        ' does nothing while bEnableEvents is False and the grid would not
                        ' refresh.
                        Me.bEnableEvents = True
                        Me.SearchSimpleButton.PerformClick()
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If

                        Dim PolizaFacturaStr As String = ""
                        ' The confirmation message appears only if OperationsService is not
                        ' Nothing after generation. It shows the voucher folio and the folio of
                        ' the generated document.
                        If OperationsService IsNot Nothing Then
                            PolizaFacturaStr = String.Format(" y el comprobante [{0}-{1}]", OperationsService.FolioSerie, OperationsService.FolioNumber)
                            MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperationsService.cxcFolioPoliza, PolizaFacturaStr), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Validation failures thrown above arrive here, and their text is shown to the
                ' user as-is.
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                ' The guard is restored whatever the outcome. The search refresh's own Finally has
                ' already closed the splash on the success path.
                Me.bEnableEvents = True
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds the payment operations from the checked grid rows. Each row's num_doc and BookId load
    ''' the invoice, and the invoice's OperationBookId and OperationId, together with the series
    ''' record for FolioSeries, load its operation.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim _SeriesBAL As New FacturasK.BusinessLayer.CLS_SerieBAL
        Dim _ComprobanteBAL As New FacturasK.BusinessLayer.CLS_ComprobanteBAL
        Dim _OperacionesBAL As New CLS_OperacionBAL
        Dim OperationList As New List(Of CLS_OperacionInfo)
        ' The wait form opened here is left open, and the caller's Finally closes it.
        If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
        End If
        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For index As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
            Dim idComprobante As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("num_doc"))
            Dim BookId As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("BookId"))
            Dim FolioSeries As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("FolioSeries").ToString
            Dim SerieInfo As New CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo

            SerieInfo = _SeriesBAL.GetSeriesBySerie(FolioSeries)
            ComprobanteInfo.Id = idComprobante
            ComprobanteInfo.ComprobanteBookId = BookId
            ' GetComprobante receives a record holding only the id and book id, and the record it
            ' returns replaces the local one.
            ComprobanteInfo = _ComprobanteBAL.GetComprobante(ComprobanteInfo)

            ' One entry is added for every selected row, so the list length and order match the
            ' selection.
            OperationList.Add(_OperacionesBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))

        Next
        Return OperationList
    End Function
    ''' <summary> 
    ''' Busca la configuracion del proyecto sinf (contpaq) establecido
    ''' </summary>
    ''' <param name="Proyecto">Sinf/Zalrevik</param>
    ''' <returns>Cadena de conexión al proyecto sinf</returns>
    ''' <remarks> Esta funcion se necesita para consultar los pagos ,y para los pagos externos y para facturar al publico en general</remarks>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        ' Returns Nothing when no project matches, when Proyecto is neither "Sinf" nor "Zalrevik",
        ' or when loading fails; if several projects match, the last one wins.
        Dim ConnectionString As String = Nothing
        Try
            Dim _service As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' The project list comes from DeserializeProjects. A missing or empty list leaves the
            ' result as Nothing.
            Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = _service.DeserializeProjects
            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                Select Case Proyecto
                    ' For Sinf only the project's EbookDatabase value is returned, while Zalrevik
                    ' builds a full SQL connection string.
                    Case "Sinf"
                        For Each pInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            ' An IdSINFProject of zero means no project is configured, so the
                            ' global project code decides which entry matches. Otherwise the
                            ' configured id must equal the project's Id.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If pInfo.Id = CDbl(PROCNASA.GLOBAL.CONFIG.ProjectCode) Then
                                    ConnectionString = pInfo.EbookDatabase
                                End If
                            Else
                                If pInfo.Id = gGeneralConfig.IdSINFProject Then
                                    ConnectionString = pInfo.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each pInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            ' The same id selection as the Sinf case, driven by IdZalrevikProject.
                            ' For the matching project, its server, user, password and database
                            ' are combined into a SQL connection string.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If pInfo.Id = CDbl(PROCNASA.GLOBAL.CONFIG.ProjectCode) Then
                                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(pInfo.EbookServer, pInfo.EbookUser, pInfo.EbookPassword, pInfo.EbookDatabase)
                                End If
                            Else
                                If pInfo.Id = gGeneralConfig.IdZalrevikProject Then
                                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(pInfo.EbookServer, pInfo.EbookUser, pInfo.EbookPassword, pInfo.EbookDatabase)
                                End If
                            End If
                        Next
                End Select

            End If
        Catch ex As Exception

        End Try

        Return ConnectionString
    End Function
    ''' <summary>
    ''' Opens the grid view's print preview directly, without the re-entrancy guard or a wait
    ''' cursor.
    ''' </summary>
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        InvoicesGridView.ShowPrintPreview()
    End Sub

#End Region


End Class
