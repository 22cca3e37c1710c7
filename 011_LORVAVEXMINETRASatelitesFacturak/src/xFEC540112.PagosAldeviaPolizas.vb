' Lists invoices for a chosen year, narrows them to those with an outstanding balance, and turns
' them into accounting policies or payments. CargaFacturasPorAnio fills the invoice grid, and both
' listing buttons go through it. It removes cancelled invoices, and for OptionC above zero also
' those with Saldo below 1. Then it links each invoice to its payments by UUID. The CargaPxP flag
' records whether the grid already holds only pending invoices, which lets the other handlers
' filter in place instead of reloading. Every handler shares the bEnableEvents flag as a re-entry
' guard, and the wait form as a progress display, and restores both in Finally.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.MINETRA.CoreFoundation.PresentationServices.WS.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "BUG-812 Proceso_Pagos_Aldevia"
    ''' <summary>
    ''' Validates each selected operation against the accounting system, then generates one payment
    ''' for all of them through CLS_RecepcionPagos.GenerarPago_Aldevia.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        ' Re-entry guard: a click that arrives while another operation holds the flag is ignored,
        ' and the flag is cleared for the duration of this one.
        If bEnableEvents = False Then Exit Sub

        bEnableEvents = False
        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

            ' The general configuration is loaded lazily and shared. Without it the accounting
            ' connection string cannot be resolved, so the method stops with an error.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            If gGeneralConfig IsNot Nothing Then
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If


            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

            ' The payment generator is given the form's wait form and message bar so that it can
            ' report its own progress.
            Dim rdeviceConfig As New CLS_RecepcionPagos
            rdeviceConfig.SplashScreenManager1 = SplashScreenManager1
            rdeviceConfig.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            Dim industryInfo As CLS_OperacionInfo = Nothing
            ' industryInfo starts as Nothing, and the success message only shows policy and
            ' voucher details if it has been set by the time generation returns.
            Dim operationInfo As List(Of CLS_OperacionInfo) = GetOperations()

            Dim validaSaldo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()

            ' Every selected invoice is checked before GenerarPago_Aldevia runs, so one invalid
            ' invoice throws and no payment is generated for any of them.
            For i As Integer = 0 To operationInfo.Count() - 1
                Dim ctaContable As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' An operation with IDCliente 0 is looked up by the receiver's RFC alone;
                ' otherwise both RFC and client id are used.
                If operationInfo(i).IDCliente = 0 Then 'Busqueda por RFC
                    ctaContable = validaSaldo.GetClient(operationInfo(i).Receptor.Rfc)
                Else
                    ctaContable = validaSaldo.GetClient(operationInfo(i).Receptor.Rfc, operationInfo(i).IDCliente)
                End If
                ' A client without an accounting account cannot be charged, so the whole run is
                ' aborted here.
                If ctaContable Is Nothing OrElse String.IsNullOrEmpty(ctaContable.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", operationInfo(i).Receptor.Rfc))
                End If

                Dim polizaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}
                ' The invoice balance is read from the accounting ledger using the client account
                ' and the invoice folio, through the connection string resolved above.
                Dim saldoFactura As Double = Convert.ToDouble(polizaBAL.GetSaldoFactura(ctaContable.CveCtaContable, operationInfo(i).FolioNumber))

                ' An invoice whose receivable policy folio is empty or "0" has not been posted
                ' yet, so no payment may be applied to it.
                If String.IsNullOrEmpty(operationInfo(i).cxcFolioPoliza) OrElse operationInfo(i).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", operationInfo(i).FolioNumber))
                End If
                ' A balance of zero or less means the invoice is fully paid, for example a balance
                ' of 0.00 aborts the run.
                If saldoFactura <= 0 Then
                    Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                End If

            Next
            If operationInfo IsNot Nothing AndAlso operationInfo.Count > 0 Then


                ' Generation only runs when there is at least one operation; a False result shows
                ' no message and leaves the grid as it was.
                If rdeviceConfig.GenerarPago_Aldevia(operationInfo, industryInfo, False, 0) Then
                    ' The flag is restored before the search button is clicked, so a search
                    ' handler guarded by bEnableEvents, as the handlers here are, is not skipped.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()

                    ' The wait form is closed before the dialog so it does not cover the message.
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    ' With FolioSerie "P", FolioNumber 15 and policy folio 123, the message reads
                    ' "Pago generado correctamente con la poliza [123] y el comprobante [P-15].".
                    Dim msgComprobante As String = If(industryInfo IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", industryInfo.FolioSerie, industryInfo.FolioNumber), "")
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(industryInfo IsNot Nothing, industryInfo.cxcFolioPoliza, ""), msgComprobante), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
        Finally
            ' Whatever the outcome, the message bar, wait form, cursor and event flag are reset.
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

#End Region

#Region "BUG-947 CONSULTA INFO_X_PAGAR"

    ''' <summary>
    ''' Loads the whole year with OptionC 0, which drops only cancelled invoices, so the grid no
    ''' longer holds just pending ones and CargaPxP is cleared.
    ''' </summary>
    Private Sub VerFacturasANIOBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerFacturasANIOBarButtonItem.ItemClick
        Dim anio As Integer = Convert.ToInt32(YearSpinEdit.Value)
        CargaFacturasPorAnio(anio, 0)
        CargaPxP = False

    End Sub
    ''' <summary>
    ''' Shows only invoices with an outstanding balance, either by filtering the grid's current
    ''' table or by reloading with OptionC 1.
    ''' </summary>
    Private Sub FactPendxPagarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FactPendxPagarBarButtonItem.ItemClick
        Try
            If InvoicesGridView.RowCount > 0 Then
                ' When the grid holds a full-year load, it is filtered in place instead of being
                ' queried again.
                If CargaPxP = False Then ' Saca las facturas con saldo positivo
                    bEnableEvents = False
                    Cursor = Cursors.WaitCursor
                    If Not SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.ShowWaitForm()
                    End If
                    SplashScreenManager1.SetWaitFormDescription("Cargando facturas con saldo positivo...")

                    Dim dt As DataTable = InvoicesGridControl.DataSource
                    ' Select returns a separate array, so rows can be removed from the table while
                    ' iterating it. Saldo 0.50 is removed and Saldo 1.00 is kept.
                    Dim rows As DataRow() = dt.Select("Saldo < 1 OR isCancelled = 1")
                    For Each row In rows
                        dt.Rows.Remove(row)
                    Next
                    InvoicesGridControl.DataSource = dt
                    InvoicesGridView.RefreshData()
                    CargaPxP = True
                Else

                    ' When the grid already shows only pending invoices, the year is reloaded with
                    ' the same filter. bEnableEvents is not cleared on this path because
                    ' CargaFacturasPorAnio does nothing while it is False.
                    Dim anio As Integer = Convert.ToInt32(YearSpinEdit.Value)
                    CargaFacturasPorAnio(anio, 1)
                    CargaPxP = True

                End If
            Else
                ' An empty grid is simply loaded in pending-only mode.
                Dim anio As Integer = Convert.ToInt32(YearSpinEdit.Value)
                CargaFacturasPorAnio(anio, 1)
                CargaPxP = True
            End If
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            MessageBox.Show("FactPendxPagarBarButtonItem_ItemClick: " & ex.Message)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Builds one accounting policy per pending invoice in the grid, exports the policy headers to
    ''' a spreadsheet and opens it, then saves the policies if the user confirms.
    ''' </summary>
    Private Sub GeneraPolizasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraPolizasBarButtonItem.ItemClick
        Try
            If bEnableEvents Then
                bEnableEvents = False
                ' One-based counter used only for the "[i] de [n]" progress text.
                Dim i As Integer = 1

                If (InvoicesGridView.RowCount > 0) Then


                    If DialogResult.OK = MessageBox.Show("¿Desea iniciar el proceso de generación de pólizas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) Then


                        Dim tipoPeriodo As String = "F"

                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Generando Pólizas...")
                        Me.SetProgramMessage("Inicializando proceso...")

                        Dim systemConnectionString As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        ' A fresh ePoliza dataset is created for this run. The accounting calls
                        ' below fill it, and its HeaderTable is what gets exported and checked.
                        ePoliza_Dataset = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", "", systemConnectionString)

                        ' Get Comprobantes emited by Anio
                        Dim dt As DataTable = InvoicesGridControl.DataSource

                        Me.SetProgramMessage("Generando Pólizas...")

                        ' A full-year grid is narrowed with the same filter as the
                        ' pending-invoices button. The table is the grid's own data source, so
                        ' those rows also leave the grid, although CargaPxP stays False.
                        If Not CargaPxP Then
                            Dim rows As DataRow() = dt.Select("Saldo < 1 OR isCancelled = 1")
                            For Each row In rows
                                dt.Rows.Remove(row)
                            Next
                        End If

                        Dim accountingsystemBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL() With {.ConnectionString = systemConnectionString}
                        Dim configAccSystem As CLS_AccountingSystemInfo = accountingsystemBAL.GetEntityObjects("SINF")

                        Dim contabiliza_ALDEVIA As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL() With {.ConnectionString = systemConnectionString}
                        ' The same starting folio value is passed for every invoice and is the one
                        ' reported in the final confirmation message.
                        Dim folioPoliza As Integer = 190000000
                        Dim polizaInfo As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_PolizaInfo)

                        Dim comprobanteRow As DataRow
                        For Each comprobanteRow In dt.Rows
                            SplashScreenManager1.SetWaitFormDescription(String.Format("Generando Pólizas [{0}] de [{1}]...", i, dt.Rows.Count))
                            ' Each invoice row produces a list of policy entries. All of them are
                            ' collected so that they can be saved together once the user approves.
                            polizaInfo.AddRange(contabiliza_ALDEVIA.ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ePoliza_Dataset, Now, folioPoliza,
                                                            comprobanteRow, tipoPeriodo, False, True))
                            i += 1
                        Next

                        SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")
                        Me.SetProgramMessage("Terminando proceso...")
                        ' Ticks in the file name give each run its own file in the current
                        ' directory.
                        Dim fileName As String = IO.Path.Combine(Environment.CurrentDirectory, String.Format("Poliza{0}.xls", Now.Ticks))

                        If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 Then
                            CLS_Excel.Save2ExcelFile(ePoliza_Dataset.HeaderTable, fileName)
                        End If

                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If

                        ' The file is opened with its associated application only if the export
                        ' above actually wrote it.
                        If IO.File.Exists(fileName) Then
                            Process.Start(fileName)
                        End If
                        ' Saving is offered only when at least one policy header was generated;
                        ' otherwise the run ends without saving.
                        If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 Then
                            If MessageBox.Show("¿Guardar pólizas generadas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) = DialogResult.OK Then

                                Dim numPeriod As Integer = If(MonthComboBoxEdit.SelectedIndex > 0, MonthComboBoxEdit.SelectedIndex, 6)

                                Dim polizaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                                ' All collected policy entries are saved in one call.
                                polizaBAL.Save(polizaInfo, Nothing)

                                MessageBox.Show(String.Format("Poliza guardada correctamente con el folio: {0}", folioPoliza),
                                                "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                            End If
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            MessageBox.Show("GeneraPolizasBarButtonItem_ItemClick: " & ex.Message)
        Finally
            ' The checkbox selection in the grid is cleared after every run, whether it succeeded
            ' or failed.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Loads the invoices of a year into the grid, removes cancelled invoices (and, when OptionC is
    ''' above 0, those with Saldo below 1) and payment-series vouchers, then adds pending-operation
    ''' users and a payments relation.
    ''' </summary>
    Public Sub CargaFacturasPorAnio(ByVal anio As Integer, ByVal OptionC As Integer)
        ' When another operation holds the guard flag, the call does nothing at all, which callers
        ' rely on to avoid nested loads.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                If MonthComboBoxEdit.SelectedIndex > 0 Then
                    SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
                Else
                    SplashScreenManager1.SetWaitFormDescription("Cargando la información del año...")
                End If

                Dim comprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                ' The month is taken from the combo text and is only used by the non-CFDI 4.0
                ' queries.
                Dim numMes As String = GetMesNumber(MonthComboBoxEdit.Text)

                Dim comprobantes As DataTable
                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), anio)
                ' Years at or below 2008 are rejected. Exit Sub is inside Try, so Finally still
                ' closes the wait form and restores the flag and cursor.
                If anio <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If


                Dim projectObj As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                ' The ledger database name is looked up first. Only when it is blank is the
                ' project resolved, using IdSINFProject (defaulting to CONFIG.ProjectCode when 0),
                ' from the local system and then from the license service.
                Dim dbSinf As String = FindProjectSinfZalrevik("Sinf")

                If String.IsNullOrWhiteSpace(dbSinf) Then
                    If gGeneralConfig.IdSINFProject = 0 Then
                        gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
                    End If

                    Dim license = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    license.LicenseServiceActive()

                    Dim projectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    projectObj = projectBAL.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If projectObj Is Nothing Then
                        projectObj = license.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                ' An empty Campos selects the "N" queries; otherwise the "C" queries and the
                ' operation-aware table are used with Campos.
                If String.IsNullOrEmpty(Campos.Trim()) Then
                    ' For CFDI 4.0 the database is chosen in order: the resolved project's ebook
                    ' database, then the found ledger name, then an empty name. Only the year is
                    ' passed on this path.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If projectObj IsNot Nothing AndAlso projectObj.Id > 0 Then
                            comprobantes = ObtenComprobantesAnio(anio, projectObj.EbookDatabase, "N")
                        Else
                            If Not String.IsNullOrWhiteSpace(dbSinf) Then
                                comprobantes = ObtenComprobantesAnio(anio, dbSinf, "N")
                            Else
                                comprobantes = ObtenComprobantesAnio(anio, "", "N")
                            End If
                        End If
                    Else
                        comprobantes = comprobanteBAL.GetComprobantesEmitidosTable(anio, numMes)
                    End If
                Else
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If projectObj IsNot Nothing AndAlso projectObj.Id > 0 Then
                            comprobantes = ObtenComprobantesAnio(anio, projectObj.EbookDatabase, "C")
                        Else
                            If Not String.IsNullOrWhiteSpace(dbSinf) Then
                                comprobantes = ObtenComprobantesAnio(anio, dbSinf, "C")
                            Else
                                comprobantes = ObtenComprobantesAnio(anio, "", "C")
                            End If
                        End If
                    Else
                        comprobantes = comprobanteBAL.GetComprobantesEmitidosWithOperationTable(anio, numMes, Campos)

                    End If
                End If

                'Quitar  las que estan canceladas 
                Dim dtC As DataTable
                ' dtC, dtCC and comprobantes all refer to the same table, so removals here change
                ' comprobantes.
                dtC = comprobantes
                Dim dtCC As DataTable = dtC
                Dim rows As DataRow()
                ' OptionC 0 or below drops only cancelled invoices; above 0 it also drops those
                ' with Saldo below 1.
                If OptionC <= 0 Then
                    rows = dtCC.Select("isCancelled = 1")
                Else
                    rows = dtCC.Select("Saldo < 1 OR isCancelled = 1")
                End If

                Dim I As Integer = 0
                While I < rows.Length
                    Dim row As DataRow = rows(I)
                    dtC.Rows.Remove(row)
                    I = I + 1
                End While
                comprobantes = dtC

                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")

                Dim isUUIDExists As Boolean = False

                If comprobantes IsNot Nothing Then
                    Dim sbComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
                    Dim seriePagoTable As DataTable = sbComprobanteBAL.GetSeriesPAG()
                    Dim rowsToDelete As New List(Of DataRow)
                    Dim UUIDs = String.Empty

                    ' Vouchers whose series is one of the payment series are collected for removal
                    ' and left out of the UUID filter. The others contribute their UUID to a
                    ' quoted list.
                    For Each rrow As DataRow In comprobantes.Rows
                        For Each rrowser As DataRow In seriePagoTable.Rows
                            If rrow.Item("FolioSeries").ToString() = rrowser.Item("Series").ToString() Then
                                rowsToDelete.Add(rrow)
                                isUUIDExists = True
                                Exit For
                            Else
                                isUUIDExists = False
                            End If
                        Next
                        ' isUUIDExists is set on each series comparison and stays True only when
                        ' the loop exited on a match.
                        If isUUIDExists Then
                            Continue For
                        End If
                        ' Crea filtro
                        If String.IsNullOrEmpty(UUIDs) Then
                            ' Two invoices produce a filter such as 'A','B', ready for an IN-style
                            ' lookup of their payments.
                            UUIDs = String.Format("'{0}'", rrow.Item("UUID").ToString())
                        Else
                            UUIDs += String.Format(",'{0}'", rrow.Item("UUID").ToString())
                        End If
                    Next

                    Dim pagosBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    Dim pagoTable As DataTable = pagosBAL.GetComprobantesByUUIDs(UUIDs, CLS_ComprobanteInfo.eCFDDirection.Emitido)
                    ' Payment-series rows are removed only after the loop, because removing rows
                    ' while enumerating Rows would break the enumeration.
                    For Each rrow As DataRow In rowsToDelete
                        comprobantes.Rows.Remove(rrow)
                    Next

                    ' A payments result without columns gets a UUID column so that the relation
                    ' below can still be built.
                    If pagoTable.Columns.Count = 0 Then
                        pagoTable.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' The cancellation status is translated into a readable eCancelacion column
                    ' only when the source table carries EstatusCancelacion, and only for non-null
                    ' values.
                    If comprobantes.Columns.Contains("EstatusCancelacion") Then
                        If Not comprobantes.Columns.Contains("eCancelacion") Then
                            comprobantes.Columns.Add("eCancelacion", GetType(String))
                        End If
                        For Each rrowc As DataRow In comprobantes.Rows
                            If Not IsDBNull(rrowc("EstatusCancelacion")) Then
                                rrowc("eCancelacion") = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(rrowc("EstatusCancelacion"))
                            End If
                        Next
                    End If

                    ' Distinct table names let both tables sit in one DataSet and let the grid
                    ' source be looked up by name.
                    comprobantes.TableName = "Compr"
                    pagoTable.TableName = "Pag"

                    SplashScreenManager1.SetWaitFormDescription("Cargando información adicional...")

                    Dim operacionBAL As Object = New CLS_OperacionBAL()
                    ' operacionBAL is typed as Object, so this call is resolved at run time. Each
                    ' invoice takes USUARIO and ULTIMOUSR from the first pending operation with
                    ' the same folio and series.
                    Dim operacionesPendientes As DataTable = operacionBAL.GetOperacionesPendientesTableAll(Campos)

                    For Each row As DataRow In comprobantes.Rows
                        Dim rowOperacion = operacionesPendientes.Select(String.Format("Folio = '{0}' AND Serie = '{1}'", row("FolioNumber"),
                                                                                      row("FolioSeries")))
                        If rowOperacion IsNot Nothing AndAlso rowOperacion.Length > 0 Then
                            row("USUARIO") = rowOperacion(0)("USUARIO")
                            row("ULTIMOUSR") = rowOperacion(0)("ULTIMOUSR")
                        End If
                    Next

                    Dim DataSet As New DataSet("Comp")
                    DataSet.Tables.Add(comprobantes)
                    DataSet.Tables.Add(pagoTable)

                    ' The relation is created without constraints, so duplicate invoice UUIDs or
                    ' payments without an invoice do not throw. It lets the grid expose each
                    ' invoice's payments through "Pagos".
                    Dim relc = New DataRelation("Pagos", comprobantes.Columns("UUID"), pagoTable.Columns("UUID"), False)
                    DataSet.Relations.Add(relc)

                    InvoicesGridControl.DataSource = DataSet.Tables("Compr")


                End If

            Catch ex As Exception
                ' The wait form is closed before the error dialog so the message is visible.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                MessageBox.Show("CargaFacturasPorAnio: " & ex.Message)
            Finally
                ' Each load clears the checkbox selection, since the selected rows may no longer
                ' exist.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

End Class
