' Drives a form for browsing a month's issued vouchers and their payments, and for acting on the
' rows the user checks. The search handler picks a data source from the CFD version, the optional
' Campos filter and the project located through FindProjectSinfZalrevik. It then drops rows whose
' series appears in the payment series table and binds a two-table DataSet, Compr to Pag linked on
' UUID, to the grid. The export, print and payment handlers all work on
' TempGridCheckMarksSelection. All handlers except filter and preview share the bEnableEvents
' flag, which they clear while working and restore in Finally so a second click is ignored
' meanwhile.
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Campos"

#End Region

#Region "Componentes"

#End Region

#Region "Eventos"

#Region "Otros"

    ''' <summary>
    ''' Rebuilds the grid for the chosen year and month. A successful payment also calls this
    ''' handler through PerformClick, so it must keep working when started from code.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click

        ' Acts as a reentrancy guard: while another handler has the flag cleared, the click does
        ' nothing.
        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")

                'INSTANCIACION DE LAS CAPAS DE ACCESO A DATOS
                Dim cComprobanteBAL As New CLS_ComprobanteBAL

                ' The month name from the combo is turned into its number by GetMesNumber. A value
                ' of zero or less is treated below as an invalid month.
                Dim _YearNumber As Integer = Convert.ToInt32(YearSpinEdit.Value)
                Dim _MonthNumber As String = GetMesNumber(MonthComboBoxEdit.Text)

                ' The caption is updated before validation, so it already shows the new month even
                ' if the year or month is then rejected.
                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), MonthComboBoxEdit.Text)

                ' Only years up to 2008 are rejected here, so 2008 fails and 2009 passes. The
                ' Return still runs the Finally block, which restores the cursor, the flag and the
                ' splash form.
                If _YearNumber <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                If _MonthNumber <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                ' gGeneralConfig is loaded lazily and must be set before FindProjectSinfZalrevik
                ' runs on the next lines, because that function reads IdSINFProject from it.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                Dim projectInfo As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                'SE BUSCA EL PROYECTO PRIORITARIO
                'Si la empresa es parte del proyecto Sinf, se obtiene los datos necesarios para acceder a la informacion del proyecto Sinf
                Dim SinfProjectBase As String = FindProjectSinfZalrevik("Sinf")
                ' The license and project lookup runs only when no local Sinf project database was
                ' found. Otherwise projectInfo stays the freshly created instance.
                If String.IsNullOrWhiteSpace(SinfProjectBase) Then
                    ' Writes the fallback project code back into the shared configuration, so
                    ' later lookups in this session use the same id.
                    If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                    Dim licenseObj As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    licenseObj.LicenseServiceActive()
                    ' A project from the local system is preferred. The license service is asked
                    ' only when the local lookup returns Nothing.
                    projectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If projectInfo Is Nothing Then projectInfo = licenseObj.GetProject(gGeneralConfig.IdSINFProject)
                End If

                ' The table source is chosen in this order: a project database when projectInfo
                ' has a positive Id, then the Sinf database name, then the default connection. An
                ' empty or blank Campos selects the plain queries, and any other value selects the
                ' WithOperation queries.
                Dim dt As DataTable = Nothing
                'CONFIGURACION PARA GENERAR CFDI
                '******************************************************************************************************************
                If String.IsNullOrEmpty(Campos.Trim) Then
                    ' Only the CFDI configuration uses the 33 variants that accept a target
                    ' database. Every other CFD version always reads through the default
                    ' connection.
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Then
                        If projectInfo IsNot Nothing AndAlso projectInfo.Id > 0 Then
                            dt = cComprobanteBAL.GetComprobantesEmitidosTable33(_YearNumber, _MonthNumber, projectInfo.EbookDatabase)
                        ElseIf Not String.IsNullOrWhiteSpace(SinfProjectBase) Then
                            dt = cComprobanteBAL.GetComprobantesEmitidosTable33(_YearNumber, _MonthNumber, SinfProjectBase)
                        Else
                            dt = cComprobanteBAL.GetComprobantesEmitidosTable(_YearNumber, _MonthNumber)
                        End If


                    Else
                        dt = cComprobanteBAL.GetComprobantesEmitidosTable(_YearNumber, _MonthNumber)
                    End If

                ElseIf gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Then
                    ' Same precedence as the branch above, but filtered by Campos. Only the 33
                    ' variant also receives CamposSimples.
                    If projectInfo IsNot Nothing AndAlso projectInfo.Id > 0 Then
                        dt = cComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(_YearNumber, _MonthNumber, Campos, CamposSimples, projectInfo.EbookDatabase)
                    ElseIf Not String.IsNullOrWhiteSpace(SinfProjectBase) Then
                        dt = cComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(_YearNumber, _MonthNumber, Campos, CamposSimples, SinfProjectBase)
                    Else
                        dt = cComprobanteBAL.GetComprobantesEmitidosWithOperationTable(_YearNumber, _MonthNumber, Campos)
                    End If
                Else
                    dt = cComprobanteBAL.GetComprobantesEmitidosWithOperationTable(_YearNumber, _MonthNumber, Campos)
                End If

                ' VieneDeBandeja is reassigned for each row inside the loop below, so its value
                ' only describes the row currently being examined.
                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
                Dim VieneDeBandeja As Boolean = False

                '******************************************************************************************************************

                If dt IsNot Nothing Then

                    'INTEGRACION DE LAS TABLAS DE COMPROBANTES EMITIDOS, CONTABILIZADOS, POLIZAS Y SERIES
                    Dim dtSeries As DataTable = New CLS_SerieBAL().GetSeriesPAG()
                    ' Rows to drop are collected first and removed after the loop. Removing rows
                    ' from dt.Rows during the For Each would invalidate the enumeration.
                    Dim dtRowAEliminar As New List(Of DataRow)
                    ' Builds a quoted, comma-separated UUID list for the payment query. For
                    ' example, UUIDs A and B give 'A','B'.
                    Dim strPagosOfFactura As String = String.Empty
                    For Each drCompr As DataRow In dt.Rows
                        If IsDBNull(drCompr("FolioSeries")) = False AndAlso drCompr("FolioSeries").ToString = "NCA" Then
                            drCompr("Total") = Convert.ToDouble(drCompr("Total").ToString) * -1
                            drCompr("Subtotal") = Convert.ToDouble(drCompr("Subtotal").ToString) * -1
                            drCompr("IVA") = Convert.ToDouble(drCompr("IVA").ToString) * -1
                        End If
                        ' A row whose FolioSeries matches any series from GetSeriesPAG is marked
                        ' for removal and left out of the UUID list. Exit For keeps the flag True
                        ' once a match is found.
                        For Each drSerie As DataRow In dtSeries.Rows
                            If drCompr("FolioSeries").ToString = drSerie("Series").ToString Then
                                dtRowAEliminar.Add(drCompr)
                                VieneDeBandeja = True
                                Exit For
                            Else
                                VieneDeBandeja = False
                            End If
                        Next

                        ' Only rows that stay in the grid add their UUID. If no row stays, the
                        ' string passed to GetComprobantesByUUIDs remains empty.
                        If VieneDeBandeja = False Then
                            If String.IsNullOrEmpty(strPagosOfFactura) Then
                                strPagosOfFactura = String.Format("'{0}'", drCompr("UUID").ToString)
                            Else
                                strPagosOfFactura &= String.Format(",'{0}'", drCompr("UUID").ToString)
                            End If
                        End If
                    Next

                    Dim dtPagsNET As DataTable
                    Dim ComplementoBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    ' Loads the payment vouchers linked to the collected UUIDs, looking in the
                    ' issued-invoice direction.
                    dtPagsNET = ComplementoBAL.GetComprobantesByUUIDs(strPagosOfFactura, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)

                    For Each row As DataRow In dtRowAEliminar
                        dt.Rows.Remove(row)
                    Next

                    ' An empty result may have no columns at all. Adding UUID makes sure the
                    ' DataRelation below always has a child column to bind.
                    If dtPagsNET.Columns.Count = 0 Then
                        dtPagsNET.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' When the source carries EstatusCancelacion, a readable eCancelacion text
                    ' column is added. Rows with a DBNull status keep eCancelacion as DBNull.
                    If dt.Columns.Contains("EstatusCancelacion") Then
                        If Not dt.Columns.Contains("eCancelacion") Then dt.Columns.Add("eCancelacion", GetType(String))
                        For Each row As DataRow In dt.Rows
                            If Not IsDBNull(row("EstatusCancelacion")) Then
                                row("eCancelacion") = BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(row("EstatusCancelacion"))
                            End If
                        Next
                    End If
                    ' The grid and the relation refer to the tables by these names, so Compr and
                    ' Pag must match the lookups below.
                    dt.TableName = "Compr"
                    dtPagsNET.TableName = "Pag"

                    'creando la relacion entre las tablas de comprobantes y pagos
                    Dim dsComplementos As New DataSet("Comp")
                    dsComplementos.Tables.Add(dt)
                    dsComplementos.Tables.Add(dtPagsNET)

                    ' Passing False creates no unique or foreign-key constraints. Duplicate UUIDs
                    ' among the vouchers, and payments with no matching voucher, therefore do not
                    ' raise errors.
                    Dim PagosRelation = New DataRelation("Pagos", dt.Columns("UUID"), dtPagsNET.Columns("UUID"), False)
                    dsComplementos.Relations.Add(PagosRelation)
                    ' Binding the master table of a DataSet that has a relation lets the grid show
                    ' each voucher's payments as detail rows through the Pagos relation.
                    InvoicesGridControl.DataSource = dsComplementos.Tables("Compr")


                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally

                ' The selection is cleared on every exit path because the grid rows may have been
                ' replaced, and stale selected rows would point at old data.
                TempGridCheckMarksSelection.ClearSelection()

                SetProgramMessage()

                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                ' The flag is restored only after the splash form is closed. A caller that set the
                ' flag before PerformClick gets it back as True here.
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End Try

        End If

    End Sub

#End Region

#Region "RibbonPanel"

#Region "Vista"

    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            ' Toggles the grid's find panel. This handler does not check bEnableEvents, so it also
            ' works while another action is running.
            If InvoicesGridView.IsFindPanelVisible Then
                InvoicesGridView.HideFindPanel()
            Else
                InvoicesGridView.ShowFindPanel()
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Procesar"

#Region "Exportar"

    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick

        ' The four export and print handlers share the same pattern: guard, wait cursor, status
        ' message, then a call into InvoiceFunctions with the current check-mark selection.
        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")

                ' The selection is passed as is. An empty selection goes straight to ExportXML,
                ' which decides what to do with it.
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally

                SetProgramMessage()

                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Identical flow to the XML export, but it produces PDF files. The check-mark selection is
    ''' left in place afterwards.
    ''' </summary>
    Private Sub ExportPDFBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")

                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally

                SetProgramMessage()

                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Unlike the export handlers, printing clears the check-mark selection in Finally, whether
    ''' printing succeeded or failed.
    ''' </summary>
    Private Sub PrintBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")

                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally

                SetProgramMessage()

                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
                TempGridCheckMarksSelection.ClearSelection()

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Same guarded flow as the other exports, sending the selected vouchers to ExportWord.
    ''' </summary>
    Private Sub ExportWordBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick


        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                SetProgramMessage("Intentando a Word las facturas seleccionadas...")

                InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))
            Finally

                SetProgramMessage()

                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End Try

        End If


    End Sub

#End Region

#Region "Pago "


    ''' <summary>
    ''' Generates a payment for the checked invoices. Every invoice is validated first, and any
    ''' failure throws, so the whole batch stops before GenerarPago is reached.
    ''' </summary>
    Private Sub PagoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick

        If bEnableEvents Then

            ' When ProcesoPagosGSMfrm returns True, the work goes to ProcesoPagosGSMfrm_ItemClick.
            ' This exit happens before the flag is cleared, so nothing needs restoring.
            If ProcesoPagosGSMfrm() Then
                ProcesoPagosGSMfrm_ItemClick()
                Exit Sub
            End If

            ' This handler does not set the wait cursor, although Finally still resets it to
            ' Default.
            bEnableEvents = False
            Try

                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' The configuration must load before the accounting connection string is resolved.
                ' If it is still Nothing after loading, the handler stops with an exception.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                If Not gGeneralConfig Is Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then GetSinfConnectionString()
                Else
                    Throw New System.Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                ' The processor receives the form's splash manager and status item so it can
                ' report progress in this window.
                Dim PagoObj As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}

                ' GetOperations returns one operation per checked row, in selection order. The
                ' loop below relies on that order to read the matching Email with the same index
                ' i.
                Dim lstOperation As List(Of CLS_OperacionInfo) = GetOperations()
                Dim PagoResult As CLS_OperacionInfo = Nothing

                Dim ClienteEbookBAL As New Client
                For i As Integer = 0 To lstOperation.Count - 1
                    Dim clientEbook As New CLS_ClientInfo
                    ' An IDCliente of zero means the client is looked up by RFC alone. Otherwise
                    ' the RFC and the id are used together.
                    If lstOperation.Item(i).IDCliente = 0 Then
                        clientEbook = ClienteEbookBAL.GetClient(lstOperation.Item(i).Receptor.Rfc)
                    Else
                        clientEbook = ClienteEbookBAL.GetClient(lstOperation.Item(i).Receptor.Rfc, lstOperation.Item(i).IDCliente)
                    End If
                    ' A missing client or an empty CveCtaContable aborts the batch, because the
                    ' balance query and the payment need that account.
                    If clientEbook Is Nothing OrElse String.IsNullOrEmpty(clientEbook.CveCtaContable) Then
                        Throw New System.Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lstOperation.Item(i).Receptor.Rfc))
                    Else
                        Dim fltSaldoFactura As Double
                        ' The open balance comes from the accounting system through
                        ' gSinfConnectionString, keyed by the client account and the invoice folio
                        ' number.
                        fltSaldoFactura = Convert.ToDouble((New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}).GetSaldoFactura(clientEbook.CveCtaContable, lstOperation.Item(i).FolioNumber))
                        ' An empty cxcFolioPoliza, or the value "0", means the invoice has no
                        ' posted entry and cannot receive a payment.
                        If String.IsNullOrEmpty(lstOperation.Item(i).cxcFolioPoliza) OrElse lstOperation.Item(i).cxcFolioPoliza = "0" Then
                            Throw New System.Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lstOperation.Item(i).FolioNumber))
                        End If
                        ' A balance of zero or less means the invoice is fully paid. One such
                        ' invoice rejects the whole selection.
                        If fltSaldoFactura <= 0 Then Throw New System.Exception("Se selecciono al menos una factura pagada en su totalidad")

                        'Para agregar el correo
                        If TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView).Item("Email").ToString <> "" Then
                            ' A non-empty Email in the grid row overrides the receiver email
                            ' stored on the operation.
                            lstOperation(i).Receptor.Email = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView).Item("Email").ToString
                        End If

                    End If
                Next

                ' The payment routine depends on the client payment type. Only the Default path
                ' and the Else path pass SeEnviaAlGenerar, and the Oasis and HotelGenerico
                ' variants take one argument fewer.
                Dim BlnResult As Boolean = False
                If lstOperation IsNot Nothing AndAlso lstOperation.Count > 0 Then
                    Select Case gGeneralConfig.TipoPagoClientes
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Default
                            BlnResult = PagoObj.GenerarPago(lstOperation, PagoResult, False, 0, gGeneralConfig.SeEnviaAlGenerar)
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Oasis
                            BlnResult = PagoObj.GenerarPagoOASIS(lstOperation, PagoResult, False, 0)
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.HotelGenerico
                            BlnResult = PagoObj.GenerarPagoHotelGenerico(lstOperation, PagoResult, False, 0)
                        Case Else
                            BlnResult = PagoObj.GenerarPago(lstOperation, PagoResult, False, 0, gGeneralConfig.SeEnviaAlGenerar)
                    End Select
                    ' The flag must be True before PerformClick, otherwise
                    ' SearchSimpleButton_Click would ignore the click and the grid would not
                    ' refresh after payment.
                    If BlnResult Then
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        Dim msgComp As String = ""
                        ' The confirmation with the posting folio and voucher folio is shown only
                        ' when the routine returned a result object. A True result with no object
                        ' shows no message.
                        If PagoResult IsNot Nothing Then
                            msgComp = String.Format(" y el comprobante [{0}-{1}]", PagoResult.FolioSerie, PagoResult.FolioNumber)
                            MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", PagoResult.cxcFolioPoliza, msgComp), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally

                SetProgramMessage()

                ' Closes a wait form that GetOperations or the refresh may have left open,
                ' including when validation throws.
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Me.Cursor = System.Windows.Forms.Cursors.Default

                bEnableEvents = True

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Turns each checked grid row into its operation by following three lookups: series by
    ''' FolioSeries, voucher by num_doc and BookId, then operation by the voucher's OperationBookId
    ''' and OperationId.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)

        Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
        Dim CompBAL As New BusinessLayer.CLS_ComprobanteBAL
        Dim OperationBAL As New CLS_OperacionBAL

        Dim lstFacturas As New List(Of CLS_OperacionInfo)
        Dim Serie As CLS_SerieInfo

        ' Opens the wait form but never closes it. The caller is expected to close it in its
        ' Finally block.
        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        ' Reads the columns num_doc, BookId and FolioSeries, so the bound table must contain them.
        ' The output list keeps the same order and count as the selection.
        For z As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            Dim _num_doc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(z), System.Data.DataRowView)("num_doc")
            Dim _bookid As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(z), System.Data.DataRowView)("BookId")
            Dim _serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(z), System.Data.DataRowView)("FolioSeries").ToString

            ' This new instance is replaced by the result of GetSeriesBySerie two lines below.
            Serie = New CLS_SerieInfo
            Dim Factura As New CLS_ComprobanteInfo

            'OBTENER EL COMPROBANTE
            Serie = SerieBAL.GetSeriesBySerie(_serie)
            Factura.Id = _num_doc
            Factura.ComprobanteBookId = _bookid
            ' GetComprobante receives an object holding only Id and ComprobanteBookId, and returns
            ' the full voucher that supplies the operation keys.
            Factura = CompBAL.GetComprobante(Factura)

            'OBTENER LA OPERACION RELACIONADO AL COMPROBANTE
            lstFacturas.Add(OperationBAL.GetOperacionByComprobante(Serie, Factura.OperationBookId, Factura.OperationId))
        Next

        ' Whatever GetOperacionByComprobante returned is added as is. The list therefore has as
        ' many entries as there are selected rows.
        Return lstFacturas

    End Function

    ''' <summary>
    ''' For "Sinf" this returns only a database name, while for "Zalrevik" it returns a full SQL
    ''' connection string. It returns Nothing when no project matches, when Proyecto is any
    ''' other value, or when any exception occurs.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String

        ' Stays Nothing unless a project matches, so callers test the result with
        ' IsNullOrWhiteSpace.
        Dim FindProjectBase As String = Nothing

        Try

            Dim ProjectList As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DeserializeProjects()
            ' A missing or empty project list skips the search and returns Nothing.
            If Not ProjectList Is Nothing AndAlso ProjectList.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each ProjectItem As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In ProjectList
                            ' The target id is IdSINFProject, or ProjectCode when that id is zero.
                            ' The loop does not stop at a match, so if several projects share the
                            ' id, the last one wins.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If ProjectItem.Id = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then FindProjectBase = ProjectItem.EbookDatabase
                            Else
                                If ProjectItem.Id = gGeneralConfig.IdSINFProject Then FindProjectBase = ProjectItem.EbookDatabase
                            End If
                        Next
                    Case "Zalrevik"
                        For Each ProjectItem As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In ProjectList
                            ' The same rule applies as for Sinf, using IdZalrevikProject.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                ' Builds the connection from the project's server, user, password
                                ' and database. As in the Sinf branch, the last matching project
                                ' wins.
                                If ProjectItem.Id = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then FindProjectBase = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectItem.EbookServer, ProjectItem.EbookUser, ProjectItem.EbookPassword, ProjectItem.EbookDatabase)
                            Else
                                If ProjectItem.Id = gGeneralConfig.IdZalrevikProject Then FindProjectBase = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectItem.EbookServer, ProjectItem.EbookUser, ProjectItem.EbookPassword, ProjectItem.EbookDatabase)
                            End If
                        Next
                End Select
            End If

        Catch ex As Exception
            'No procede ninguna accion porque esta funcion se usa para validar la existencia de otros proyectos
        End Try

        ' A Nothing gGeneralConfig makes the loops throw. The Catch then handles it, and the
        ' function returns Nothing.
        Return FindProjectBase

    End Function

#End Region

#End Region

#Region "Configuración"

    ''' <summary>
    ''' Opens the grid's print preview. This handler ignores bEnableEvents.
    ''' </summary>
    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick

        Me.InvoicesGridView.ShowPrintPreview()

    End Sub

#End Region

#End Region

#End Region

End Class
