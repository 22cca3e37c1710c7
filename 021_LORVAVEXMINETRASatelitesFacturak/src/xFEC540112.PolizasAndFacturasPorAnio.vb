' Implements the ribbon actions of an invoice form: loading a year's or month's issued invoices
' into a master-detail grid with their payments, narrowing the grid to invoices with an open
' balance, generating accounting pólizas from the grid rows, and generating payments for selected
' operations. The actions share the bEnableEvents flag as a re-entrancy guard, the CargaPxP flag
' that records whether the grid shows only pending invoices, the SplashScreenManager1 wait form,
' and the DataTable bound to InvoicesGridControl. CargaFacturasPorAnio fills that table, and the
' pending filter and póliza generation then read and prune it in place. Each action restores the
' flag, cursor and wait form in its Finally block.
#Region " Imports "
Imports DevExpress
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.Selection
Imports DevExpress.XtraScheduler.Dialogs
Imports DevExpress.Utils.Html
Imports DevExpress.Utils
Imports DevExpress.XtraExport.Helpers
Imports DevExpress.Utils.Text
Imports DevExpress.Data
Imports DevExpress.Utils.Drawing.Helpers
Imports DevExpress.XtraEditors.ButtonsPanelControl
Imports DevExpress.XtraEditors.Container
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CFD.Comprobante
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
#End Region


Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Validates every operation returned by GetOperations before any payment is generated, so one
    ''' bad invoice aborts the whole batch with a message instead of producing a partial payment.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        ' Re-entrancy guard: while another action holds bEnableEvents at False, this one returns
        ' at once; the Finally block sets it back to True.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

            'Initializa the eFactuAS general properties and configurations.

            If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' The Else belongs to the single-line If, so the Sinf connection string is fetched
            ' only when the configuration loaded and the string is still empty.
            If gGeneralConfig Is Nothing Then Throw New Exception("No fue posible cargar la configuración general de facturak.") _
            Else If String.IsNullOrEmpty(gSinfConnectionString) Then GetSinfConnectionString()

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

            ' The payment procedure shares this form's wait form and status bar item so it can
            ' report its own progress.
            Dim Procedimiento As New CLS_RecepcionPagos With {
                .SplashScreenManager1 = SplashScreenManager1,
                .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            }
            Dim Operations As List(Of CLS_OperacionInfo) = GetOperations()
            Dim xPoliza As CLS_OperacionInfo = Nothing

            Dim xCLBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

            ' Checks run in order for each operation: a client with an accounting account, then
            ' the invoice's balance in that account, then that the invoice has been posted, then a
            ' positive balance.
            For i = 0 To Operations.Count - 1
                Dim xCLI As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' An IDCliente of 0 means the client is looked up by RFC alone; otherwise RFC and
                ' id must both match.
                If Operations(i).IDCliente = 0 Then
                    xCLI = xCLBAL.GetClient(Operations(i).Receptor.Rfc)
                Else
                    xCLI = xCLBAL.GetClient(Operations(i).Receptor.Rfc, Operations(i).IDCliente)
                End If
                If xCLI Is Nothing OrElse String.IsNullOrEmpty(xCLI.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operations(i).Receptor.Rfc))
                End If
                ' The balance is read from the accounting books by the client's account key and
                ' the invoice folio number, using the Sinf connection prepared above.
                Dim saldoF As Double = CType(New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}.GetSaldoFactura(xCLI.CveCtaContable, Operations(i).FolioNumber), Double)
                ' An invoice counts as posted only if its CxC póliza folio is neither empty nor
                ' the text "0".
                If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Operations(i).FolioNumber))
                End If
                ' A balance of 0 or less means the invoice is already fully paid, e.g. saldoF = 0
                ' stops the batch.
                If saldoF <= 0 Then
                    Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                End If

            Next

            If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
                ' xPoliza is passed as Nothing; the success message below only adds póliza and
                ' voucher details when it is no longer Nothing afterwards.
                Dim result As Boolean = Procedimiento.GenerarPago_Aldevia(Operations, xPoliza, False, 0)
                If result Then
                    ' The flag is released before PerformClick because the search handler is
                    ' subject to the same guard and would otherwise do nothing, leaving the grid
                    ' stale.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()

                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    ' With xPoliza present the text reads like " y el comprobante [A-15]"; without
                    ' it both the folio and the suffix are empty.
                    Dim complemento As String = If(xPoliza IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", xPoliza.FolioSerie, xPoliza.FolioNumber), "")
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(xPoliza IsNot Nothing, xPoliza.cxcFolioPoliza, ""), complemento), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If


        Catch ex As Exception
            ' The method name prefix shows which action failed, since every handler shows its
            ' errors in the same kind of box.
            MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
        Finally
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    ''' <summary>
    ''' Loads the selected year with only cancelled invoices removed (OptionC 0), then clears
    ''' CargaPxP so the next pending-invoices click can filter this table in memory instead of
    ''' querying again.
    ''' </summary>
    Private Sub VerFacturasANIOBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerFacturasANIOBarButtonItem.ItemClick

        Dim Anio As Integer = CInt(YearSpinEdit.Value)
        CargaFacturasPorAnio(Anio, 0)
        CargaPxP = False

    End Sub

    ''' <summary>
    ''' Shows only invoices with an open balance, either by filtering the grid's current table or by
    ''' reloading the year with OptionC 1.
    ''' </summary>
    Private Sub FactPendxPagarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FactPendxPagarBarButtonItem.ItemClick

        Try

            ' RowCount of 0 means no year has been loaded yet, so there is nothing in memory to
            ' filter.
            If InvoicesGridView.RowCount > 0 Then   'SI YA SE CARHO AL MENOS UN AÑO

                'SI SE ESTA CARGANDO POR PRIMERA VEZ
                If Not CargaPxP Then

                    ' The flag is lowered only in this branch; the reload branches leave it True
                    ' because CargaFacturasPorAnio exits at once when it is False.
                    bEnableEvents = False
                    Cursor = Cursors.WaitCursor

                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormDescription("Cargando facturas con saldo positivo...")

                    ' The grid's data source is the "Compr" table set by CargaFacturasPorAnio, so
                    ' this cast holds after any load.
                    Dim InvoiceDataTable As DataTable = CType(InvoicesGridControl.DataSource, DataTable)
                    ' Rows are collected first and removed afterwards, because removing them while
                    ' enumerating Rows would break the enumeration. "Saldo < 1" also drops small
                    ' remainders: a row with Saldo 0.50 is removed, one with 1.00 stays.
                    Dim RowsToDelete() As DataRow = InvoiceDataTable.Select("Saldo < 1 OR isCancelled = 1")
                    For Each row As DataRow In RowsToDelete
                        Call InvoiceDataTable.Rows.Remove(row)
                    Next
                    InvoicesGridControl.DataSource = InvoiceDataTable
                    InvoicesGridView.RefreshData()

                    CargaPxP = True

                    'SI YA SE CARGO POR LO MENOS UNA VEZ
                Else

                    ' When the grid already shows pending invoices, the year is queried again with
                    ' the same filter rather than filtering twice.
                    Dim Anio As Integer = CInt(YearSpinEdit.Value)
                    CargaFacturasPorAnio(Anio, 1)
                    CargaPxP = True

                End If

                'SI AUN NO SE CARGA AL MENOS UN AÑO
            Else

                Dim Anio As Integer = CInt(YearSpinEdit.Value)
                CargaFacturasPorAnio(Anio, 1)
                CargaPxP = True

            End If


        Catch ex As Exception
            ' The wait form is closed before the message box so it does not cover it.
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show("FactPendxPagarBarButtonItem_ItemClick: " & ex.Message)
        Finally

            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

        End Try

    End Sub

    ''' <summary>
    ''' Builds one set of pólizas from every row of the grid's table, previews them in a spreadsheet
    ''' and saves them only after a second confirmation.
    ''' </summary>
    Private Sub GeneraPolizasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraPolizasBarButtonItem.ItemClick

        ' One-based counter used only for the "[n] de [total]" progress text.
        Dim xIndex As Integer = 1

        Try

            If bEnableEvents Then
                bEnableEvents = False

                ' Nothing happens when the grid is empty or the user cancels; the Finally block
                ' still resets the selection and the flag.
                If InvoicesGridView.RowCount > 0 AndAlso DialogResult.OK = MessageBox.Show("¿Desea iniciar el proceso de generación de pólizas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) Then
                    Dim CancTotal As String = "F"
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormDescription("Generando Pólizas...")
                    SetProgramMessage("Inicializando proceso...")
                    Dim sCSBD = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    ' The filter "1 > 2" matches no row, so whatever HeaderTable holds afterwards
                    ' was added during the generation loop below.
                    ePoliza_Dataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", "", sCSBD)

                    Dim Pol_dtb As DataTable = CType(InvoicesGridControl.DataSource, DataTable)
                    SetProgramMessage("Generando Pólizas...")
                    ' If the grid was not already narrowed to pending invoices, zero-balance and
                    ' cancelled rows are removed here; this edits the bound table, so the grid
                    ' loses them too.
                    If Not CargaPxP Then
                        Dim RowsToDelete() As DataRow = Pol_dtb.Select("Saldo < 1 OR isCancelled = 1")
                        For Each row As DataRow In RowsToDelete
                            Call Pol_dtb.Rows.Remove(row)
                        Next
                    End If
                    Dim xAccountingSystem As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL With {.ConnectionString = sCSBD}
                    Dim EntityObjects As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = xAccountingSystem.GetEntityObjects("SINF")

                    ' All rows are posted through this one business object against the system
                    ' connection string.
                    Dim xContabilizaBAL As New Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL With {.ConnectionString = sCSBD}
                    ' The same starting folio is passed for every row and shown in the final
                    ' confirmation.
                    Dim FolioIniPoliza As Int32 = 190000000
                    Dim polizasList As New List(Of CLS_PolizaInfo)

                    For Each row As DataRow In Pol_dtb.Rows
                        SplashScreenManager1.SetWaitFormDescription(String.Format("Generando Pólizas [{0}] de [{1}]...", xIndex, Pol_dtb.Rows.Count))
                        ' Each row can yield several pólizas; they are collected for saving, while
                        ' ePoliza_Dataset collects the rows used for the spreadsheet preview.
                        polizasList.AddRange(xContabilizaBAL.ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ePoliza_Dataset, Now, FolioIniPoliza, row, CancTotal, False, True))
                        xIndex += 1
                    Next
                    SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")
                    SetProgramMessage("Terminando proceso...")

                    ' Ticks make the file name unique per run; the file goes into the process's
                    ' current directory.
                    Dim xLocalPath As String = IO.Path.Combine(Environment.CurrentDirectory, String.Format("Poliza{0}.xls", Now.Ticks))
                    If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 Then PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(ePoliza_Dataset.HeaderTable, xLocalPath)

                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    ' The spreadsheet is written only when HeaderTable has rows, so an empty run
                    ' opens nothing.
                    If IO.File.Exists(xLocalPath) Then
                        Call Process.Start(xLocalPath)
                    End If

                    ' Saving requires both generated header rows and a second OK from the user;
                    ' cancelling leaves only the preview file.
                    If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 AndAlso MessageBox.Show("¿Guardar pólizas generadas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                        Dim xMes As Integer = MonthComboBoxEdit.SelectedIndex
                        If xMes > 0 Then
                            Dim xIDMes As Integer = MonthComboBoxEdit.SelectedIndex
                        End If
                        Dim xPolizaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                        ' What is saved is the list returned by the generation calls, not the
                        ' preview dataset.
                        xPolizaBAL.Save(polizasList, Nothing)
                        MessageBox.Show(String.Format("Poliza guardada correctamente con el folio: {0}", FolioIniPoliza), "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                    End If

                End If
            End If

        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show("GeneraPolizasBarButtonItem_ItemClick: " & ex.Message)
        Finally
            ' Check marks are cleared whether generation succeeded, failed or was cancelled.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' OptionC 0 or less keeps every non-cancelled invoice; any positive value also drops invoices
    ''' with Saldo below 1. The result is bound to the grid as a DataSet pairing invoices with their
    ''' payments.
    ''' </summary>
    Public Sub CargaFacturasPorAnio(ByVal anio As Integer, ByVal OptionC As Integer)
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

            ' SelectedIndex 0 means no month is chosen and the whole year is loaded.
            If MonthComboBoxEdit.SelectedIndex > 0 Then
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
            Else
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del año...")
            End If

            ' The month number is used only by the non-CFDI 4.0 queries; the CFDI 4.0 path reads
            ' the month from the combo box inside ObtenComprobantesAnio.
            Dim bVigenciaAnual As Integer = GetMesNumber(MonthComboBoxEdit.Text)

            Dim CLBAL As New BusinessLayer.CLS_ComprobanteBAL

            Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), anio)

            ' Years up to 2008 stop the load; Exit Sub still runs the Finally block, which closes
            ' the wait form and releases the flag.
            If anio <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If gGeneralConfig Is Nothing Then gGeneralConfig = New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            Dim xProjectSinf As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            ' When this lookup returns no database name, the Sinf project is resolved through the
            ' license service instead.
            Dim xEbookDatabase = FindProjectSinfZalrevik("Sinf")
            If String.IsNullOrWhiteSpace(xEbookDatabase) Then
                ' A project id of 0 falls back to the configured project code.
                If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode)
                Dim xLicense As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                xLicense.LicenseServiceActive()
                xProjectSinf = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdSINFProject)
                ' A project not found in the system is requested from the license service.
                If xProjectSinf Is Nothing Then
                    xProjectSinf = xLicense.GetProject(gGeneralConfig.IdSINFProject)
                End If
            End If
            Dim dt As DataTable
            ' An empty Campos selects the plain query ("N"); otherwise the query that includes
            ' operation fields ("C") is used.
            If String.IsNullOrEmpty(Campos.Trim) Then

                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    ' Database priority: the resolved project's eBook database, then the name
                    ' found directly, then an empty name, which makes ObtenComprobantesAnio use
                    ' the queries without a database argument.
                    If xProjectSinf IsNot Nothing AndAlso xProjectSinf.Id > 0 Then
                        dt = ObtenComprobantesAnio(anio, xProjectSinf.EbookDatabase, "N")
                    ElseIf Not String.IsNullOrWhiteSpace(xEbookDatabase) Then
                        dt = ObtenComprobantesAnio(anio, xEbookDatabase, "N")
                    Else
                        dt = ObtenComprobantesAnio(anio, "", "N")
                    End If
                Else
                    dt = CLBAL.GetComprobantesEmitidosTable(anio, bVigenciaAnual)
                End If

            Else

                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    If xProjectSinf IsNot Nothing AndAlso xProjectSinf.Id > 0 Then
                        dt = ObtenComprobantesAnio(anio, xProjectSinf.EbookDatabase, "C")
                    ElseIf Not String.IsNullOrWhiteSpace(xEbookDatabase) Then
                        dt = ObtenComprobantesAnio(anio, xEbookDatabase, "C")
                    Else
                        dt = ObtenComprobantesAnio(anio, "", "C")
                    End If
                Else
                    dt = CLBAL.GetComprobantesEmitidosWithOperationTable(anio, bVigenciaAnual, Campos)
                End If
            End If

            Dim dataTable As DataTable = dt
            Dim RowsToDelete() As DataRow
            ' Example: with OptionC = 1, a non-cancelled row with Saldo 0 is removed; with OptionC
            ' = 0 it stays.
            If OptionC <= 0 Then
                RowsToDelete = dataTable.Select("isCancelled = 1")
            Else
                RowsToDelete = dataTable.Select("Saldo < 1 OR isCancelled = 1")
            End If
            Dim row As DataRow
            For Each row In RowsToDelete
                Call dataTable.Rows.Remove(row)
            Next
            dt = dataTable

            SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
            Dim txR As Boolean = False
            ' Invoices whose series is a payment series are moved out of the grid, and the UUIDs
            ' of all other invoices are gathered to fetch their payments.
            If dt IsNot Nothing Then
                Dim dtSeriePag As DataTable = New CLS_SerieBAL().GetSeriesPAG
                Dim dtSerie As New List(Of DataRow)
                Dim uTemp As String = String.Empty
                ' For two non-payment rows with UUIDs X and Y, uTemp becomes 'X','Y'. txR is set
                ' per row, and the inner loop stops at the first matching series.
                For Each row In dt.Rows
                    For Each rowSerie In dtSeriePag.Rows
                        If row("FolioSeries").ToString = rowSerie("Series").ToString Then
                            dtSerie.Add(row)
                            txR = True
                            Exit For
                        Else
                            txR = False
                        End If
                    Next
                    If Not txR Then
                        If String.IsNullOrEmpty(uTemp) Then
                            uTemp = String.Format("'{0}'", row("UUID").ToString)
                        Else
                            uTemp = uTemp & String.Format(",'{0}'", row("UUID").ToString)
                        End If
                    End If
                Next

                Dim dt0 = New Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(uTemp, Nothing)

                ' Payment-series rows are removed only after the loop over dt.Rows has finished,
                ' so the collection is not changed while it is being enumerated.
                For Each rowSerie In dtSerie
                    dt.Rows.Remove(rowSerie)
                Next
                ' A payment result with no columns gets a UUID column, so the relation below can
                ' still be built.
                If dt0.Columns.Count = 0 Then dt0.Columns.Add("UUID", Type.GetType("System.String"))
                ' The numeric cancellation status is turned into display text in an added
                ' eCancelacion column; null statuses leave it empty.
                If dt.Columns.Contains("EstatusCancelacion") Then
                    If Not dt.Columns.Contains("eCancelacion") Then dt.Columns.Add(New DataColumn("eCancelacion", GetType(String)))
                    For Each row In dt.Rows
                        If Not IsDBNull(row("EstatusCancelacion")) Then row("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(CInt(row("EstatusCancelacion")))
                    Next
                End If
                ' The table names matter: the grid is bound below by the name "Compr".
                If True Then
                    dt.TableName = "Compr"
                    dt0.TableName = "Pag"
                End If
                SplashScreenManager1.SetWaitFormDescription("Cargando información adicional...")
                ' User and last-user fields are copied from the first pending operation that
                ' matches on folio and series; dt must already have the USUARIO and ULTIMOUSR
                ' columns.
                Dim DTOperacion = New CLS_OperacionBAL().GetOperacionesPendientesTableAll(Campos)
                For Each row In dt.Rows
                    Dim Rowsel As DataRow() = DTOperacion.Select(String.Format("Folio = '{0}' AND Serie = '{1}'", row("FolioNumber"), row("FolioSeries")))

                    If Rowsel IsNot Nothing AndAlso Rowsel.Length > 0 Then
                        row("USUARIO") = Rowsel(0)("USUARIO")
                        row("ULTIMOUSR") = Rowsel(0)("ULTIMOUSR")
                    End If
                Next

                Dim ds = New DataSet("Comp")
                ds.Tables.Add(dt)
                ds.Tables.Add(dt0)

                ' Passing False for createConstraints means payment rows do not need a matching
                ' invoice and UUIDs need not be unique; the relation only lets the grid show each
                ' invoice's payments as a detail level.
                Dim relation As DataRelation = New DataRelation("Pagos", dt.Columns("UUID"), dt0.Columns("UUID"), False)
                ds.Relations.Add(relation)
                InvoicesGridControl.DataSource = ds.Tables("Compr")

            End If

        Catch ex As Exception
            ' Errors are shown and the grid keeps its previous data source, because the binding
            ' happens only at the end of the Try block.
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show("CargaFacturasPorAnio: " & ex.Message)
        Finally
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
    Public Function ObtenComprobantesAnio(ByVal anio As Integer, ByVal Ebookdatabase As String, ByVal Tipo As String) As DataTable
        ' Dt starts empty, so the first query's result replaces it rather than being merged.
        Dim Dt As New DataTable
        Try
            Dim CLBAL As New BusinessLayer.CLS_ComprobanteBAL
            ' With a month chosen, only that month is queried.
            If MonthComboBoxEdit.SelectedIndex > 0 Then
                Dim iMes As Integer = MonthComboBoxEdit.SelectedIndex
                If Dt IsNot Nothing AndAlso Dt.Rows.Count = 0 Then
                    If Tipo = "N" Then
                        ' A non-blank database name selects the "33" query variants, which take
                        ' the database; otherwise the variants without it are used. Tipo "N" skips
                        ' the operation fields, and any other value passes Campos (and
                        ' CamposSimples for the "33" variants).
                        Dt = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosTable33(anio, iMes, Ebookdatabase), CLBAL.GetComprobantesEmitidosTable(anio, iMes))
                    Else
                        Dt = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable33(anio, iMes, Campos, CamposSimples, Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable(anio, iMes, Campos))
                    End If
                Else
                    Dim DtTemp As DataTable
                    If Tipo = "N" Then
                        DtTemp = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosTable33(anio, iMes, Ebookdatabase), CLBAL.GetComprobantesEmitidosTable(anio, iMes))
                    Else
                        DtTemp = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable33(anio, iMes, Campos, CamposSimples, Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable(anio, iMes, Campos))
                    End If
                    If DtTemp IsNot Nothing AndAlso DtTemp.Rows.Count > 0 Then Dt.Merge(DtTemp)
                End If
            Else
                ' With no month selected, months 1 through 12 are queried in turn. The first
                ' non-empty result replaces the table, and each later one is merged into it, so
                ' the schemas must be compatible.
                For indx = 1 To 12
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count = 0 Then
                        If Tipo = "N" Then
                            Dt = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosTable33(anio, indx, Ebookdatabase), CLBAL.GetComprobantesEmitidosTable(anio, indx))
                        Else
                            Dt = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable33(anio, indx, Campos, CamposSimples, Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable(anio, indx, Campos))
                        End If
                    Else
                        Dim DtTemp As DataTable
                        If Tipo = "N" Then
                            DtTemp = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosTable33(anio, indx, Ebookdatabase), CLBAL.GetComprobantesEmitidosTable(anio, indx))
                        Else
                            DtTemp = If(Not String.IsNullOrWhiteSpace(Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable33(anio, indx, Campos, CamposSimples, Ebookdatabase), CLBAL.GetComprobantesEmitidosWithOperationTable(anio, indx, Campos))
                        End If
                        If DtTemp IsNot Nothing AndAlso DtTemp.Rows.Count > 0 Then Dt.Merge(DtTemp)
                    End If
                Next
            End If

            Return Dt
        Catch ex As Exception
            ' Any failure is passed on to the caller, so a partial table is never returned as
            ' complete.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the configured license serial equals one of the two listed values.
    ''' </summary>
    Private Function ProcesoPagosGSMfrm() As Boolean
        Try
            Dim xLicenseCode = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim xLicenseSerial = PROCNASA.GLOBAL.CONFIG.LicenseSerial

            If xLicenseSerial = "LICA-LICB-LICC-L001" Or xLicenseSerial = "LICA-LICB-LICC-L000" Then
                Return True
            End If

            Return False

        Catch ex As Exception
            ' After an error the message is shown and the function ends without a Return, so VB
            ' yields the default False.
            MessageBox.Show("ProcesoPagosGSMfrm: " & ex.Message)
        End Try
    End Function

End Class
