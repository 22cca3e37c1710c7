' Implements a monthly search window over issued invoices or receipts. A search loads one month's
' documents into InvoicesGridControl, removes rows whose series is a payment series, and links the
' remaining rows by UUID to their payment records so they can be shown as detail rows. The export
' and print handlers pass TempGridCheckMarksSelection to InvoiceFunctions. The payment handler
' builds one operation per checked row through GetOperations, checks each invoice against the
' accounting data, generates the payment and then re-runs the search. All long handlers share the
' bEnableEvents re-entry flag, the lazily loaded gGeneralConfig and the SplashScreenManager1 wait
' form.
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.eCONTABILIDAD
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.Complementos
Imports LORVAVEX.MINETRA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class xFEC540111
    Inherits eBookGeneralRibbonForm

#Region " Windows Form Designer generated code "

#End Region

#Region "Events"
#Region "Principal"


    ''' <summary>
    ''' Runs the monthly search, and is also triggered by the payment handler through PerformClick
    ''' once a payment succeeds.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        ' bEnableEvents is cleared for the whole run, so a second click while the query runs does
        ' nothing; the Finally block sets it back.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The wait form may already be open when another handler started it, so it is
                ' shown only when not visible.
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")

                Dim oBAL As New BusinessLayer.CLS_ComprobanteBAL
                Dim iYear As Integer = Convert.ToInt32(YearSpinEdit.Value)
                Dim lMonth As String = GetMesNumber(MonthComboBoxEdit.Text)
                ' The caption reflects the document kind and the chosen month, e.g. "Facturas
                ' Generadas  [marzo]" when m_IsReciboNet is False.
                Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), MonthComboBoxEdit.Text)

                ' Valida que el año este dentro del rango permitido
                If iYear <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exit Sub inside the Try still runs the Finally block, so the flag, cursor
                    ' and wait form are restored on a rejected year or month.
                    Exit Sub
                End If

                ' Valida que el mes este seleccionado
                If lMonth <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' gGeneralConfig is loaded at most once and reused by later searches and by the
                ' payment handler.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
                End If

                Dim SinfProject As New CLS_ProjectInfo
                ' Returns the database name of the configured project, or Nothing when none
                ' resolves; a non-blank result skips the project lookup below.
                Dim FindSinfProject = FindProjectSinfZalrevik("Sinf")

                ' Only when the project was not found locally: fall back to the default project
                ' code, activate the license service, then try the system project and finally the
                ' license service's project.
                If String.IsNullOrWhiteSpace(FindSinfProject) Then
                    If gGeneralConfig.IdSINFProject = Nothing Then
                        ' Carga el proyecto default
                        gGeneralConfig.IdSINFProject = PROCNASA.[GLOBAL].CONFIG.ProjectCode
                    End If

                    Dim oCHKNET_BAL As New CLS_LicenseServiceProxy

                    oCHKNET_BAL.LicenseServiceActive()

                    SinfProject = (New CLS_Project()).GetProjectFromSys(gGeneralConfig.IdSINFProject)

                    'obtiene los proyectos de sinf
                    If SinfProject Is Nothing Then
                        SinfProject = oCHKNET_BAL.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                'Se agrega la condicion para determinar si es v33 o porque del contrario solo es base de datos sin 33
                If String.IsNullOrEmpty(Campos.Trim) Then
                    ' Query choice: with CFDI33 configured, a resolved SinfProject with Id above
                    ' zero supplies its database, otherwise the name from FindSinfProject is used,
                    ' and with neither the plain query runs. When the name came from
                    ' FindSinfProject, SinfProject is still the freshly constructed instance, so
                    ' the middle branch is the one that applies.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If SinfProject IsNot Nothing AndAlso SinfProject.Id > 0 Then
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosTable33(iYear, lMonth, SinfProject.EbookDatabase)
                        ElseIf Not String.IsNullOrWhiteSpace(FindSinfProject) Then
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosTable33(iYear, lMonth, FindSinfProject)
                        Else
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosTable(iYear, lMonth)
                        End If
                    Else
                        InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosTable(iYear, lMonth)
                    End If
                Else
                    ' A non-blank Campos selects the WithOperation queries; the CFDI33 variants
                    ' also take CamposSimples and a database name, the plain one takes only
                    ' Campos.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If SinfProject IsNot Nothing AndAlso SinfProject.Id > 0 Then
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosWithOperationTable33(iYear, lMonth, Campos, CamposSimples, SinfProject.EbookDatabase)
                        ElseIf Not String.IsNullOrWhiteSpace(FindSinfProject) Then
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosWithOperationTable33(iYear, lMonth, Campos, CamposSimples, FindSinfProject)
                        Else
                            InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosWithOperationTable(iYear, lMonth, Campos)
                        End If
                    Else
                        InvoicesGridControl.DataSource = oBAL.GetComprobantesEmitidosWithOperationTable(iYear, lMonth, Campos)
                    End If

                End If

                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
                ' Per row, ends up True only when the row's FolioSeries matched a series from
                ' GetSeriesPAG, because the inner loop stops on the first match and otherwise
                ' writes False on each miss.
                Dim AdjustPayments As Boolean = False

                ' Aquí se une la info de Pag
                If InvoicesGridControl.DataSource IsNot Nothing Then
                    ' The series used by payment documents; rows in these series are dropped from
                    ' the invoice list.
                    Dim TablaSeriesPAG = (New BusinessLayer.CLS_SerieBAL()).GetSeriesPAG()
                    Dim filas As New List(Of DataRow)
                    Dim FolioNotIn As String = String.Empty
                    ' Each grid row either joins filas for later removal or adds its UUID to
                    ' FolioNotIn.
                    For Each Row As DataRow In DirectCast(InvoicesGridControl.DataSource, DataTable).Rows
                        For Each RowSerie As DataRow In TablaSeriesPAG.Rows
                            If Row("FolioSeries").ToString() = RowSerie("Series").ToString() Then
                                filas.Add(Row)
                                AdjustPayments = True
                                Exit For
                            Else
                                AdjustPayments = False
                            End If
                        Next
                        If AdjustPayments = False Then
                            If String.IsNullOrEmpty(FolioNotIn) Then
                                ' Builds a quoted, comma-separated UUID list, e.g. rows with UUIDs
                                ' A and B give 'A','B'.
                                FolioNotIn = $"'{Row("UUID").ToString()}'"
                            Else
                                FolioNotIn = FolioNotIn + $",'{Row("UUID").ToString()}'"
                            End If
                        End If
                    Next
                    'Obtiene los pagos
                    Dim oNominasBAL = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                    ' Fetches the issued payment records that belong to the non-payment rows
                    ' collected above.
                    Dim TablaPagos = oNominasBAL.GetComprobantesByUUIDs(FolioNotIn, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                    'Eliminar las series PAG
                    For Each fila As DataRow In filas
                        ' Rows are removed only after the scan, since removing them inside the For
                        ' Each over the same Rows collection would throw.
                        DirectCast(InvoicesGridControl.DataSource, DataTable).Rows.Remove(fila)
                    Next
                    'Define los campos de la tabla de pagos
                    If TablaPagos.Columns.Count = 0 Then
                        ' An empty result may have no columns at all; adding UUID lets the
                        ' relation below be built anyway.
                        TablaPagos.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' eCancelacion holds the text form of the numeric EstatusCancelacion, created
                    ' once and filled per row.
                    If DirectCast(InvoicesGridControl.DataSource, DataTable).Columns.Contains("EstatusCancelacion") Then

                        If Not DirectCast(InvoicesGridControl.DataSource, DataTable).Columns.Contains("eCancelacion") Then
                            DirectCast(InvoicesGridControl.DataSource, DataTable).Columns.Add("eCancelacion", GetType(String))
                        End If

                        For Each r As DataRow In DirectCast(InvoicesGridControl.DataSource, DataTable).Rows
                            ' Rows with DBNull status keep an empty eCancelacion rather than
                            ' failing the enum conversion.
                            If Not IsDBNull(r("EstatusCancelacion")) Then
                                r("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(CType(r("EstatusCancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion))
                            End If
                        Next
                    End If

                    'unir tabla y crear relaciones
                    DirectCast(InvoicesGridControl.DataSource, DataTable).TableName = "Compr"
                    ' The table names and the "Pagos" relation give the grid a master-detail link
                    ' from each invoice UUID to its payment rows.
                    TablaPagos.TableName = "Pag"
                    Dim DSTotal As New DataSet("Comp")
                    DSTotal.Tables.Add(DirectCast(InvoicesGridControl.DataSource, DataTable))
                    DSTotal.Tables.Add(TablaPagos)
                    ' The last argument False means no constraints are created, so payment rows
                    ' whose UUID has no parent invoice do not make the Add fail.
                    Dim relation As New DataRelation("Pagos", DirectCast(InvoicesGridControl.DataSource, DataTable).Columns("UUID"), TablaPagos.Columns("UUID"), False)
                    DSTotal.Relations.Add(relation)

                    ' Rebinding to the table inside DSTotal is what exposes the "Pagos" relation
                    ' to the grid.
                    InvoicesGridControl.DataSource = DSTotal.Tables("Compr")
                End If

            Catch ex As Exception
                MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}")
            Finally
                ' The check selection is cleared after every search, successful or not, because
                ' its rows belonged to the previous data source.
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

    ''' <summary>
    ''' Opens the grid's find panel for searching the loaded rows.
    ''' </summary>
    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            InvoicesGridView.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the XML of the checked rows, guarded by bEnableEvents like the other long-running
    ''' handlers.
    ''' </summary>
    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If bEnableEvents Then

            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")

                ' Works from the check selection, so nothing happens for rows that are only
                ' focused and not checked.
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Exports the PDFs of the checked rows; the selection is kept afterwards, unlike after
    ''' printing.
    ''' </summary>
    Private Sub ExportPDFBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")

                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Prints the PDFs of the checked rows and clears the check selection in Finally whether or not
    ''' printing failed.
    ''' </summary>
    Private Sub PrintBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")

                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default

                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends the checked rows to Word through InvoiceFunctions with the same guard-and-restore
    ''' pattern.
    ''' </summary>
    Private Sub ExportWordBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando a Word las facturas seleccionadas...")

                InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' When ProcesoPagosGSMfrm returns True, payment is delegated to ProcesoPagosGSMfrm_ItemClick;
    ''' otherwise a payment is generated here for all checked invoices at once.
    ''' </summary>
    Private Sub PagoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If bEnableEvents Then
            If ProcesoPagosGSMfrm() Then
                ProcesoPagosGSMfrm_ItemClick()
            Else
                bEnableEvents = False
                Try
                    If Not SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.ShowWaitForm()
                    End If

                    SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                    If gGeneralConfig Is Nothing Then
                        gGeneralConfig = (New BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
                    End If

                    If Not gGeneralConfig Is Nothing Then
                        ' The accounting connection string is fetched only once; later payments
                        ' reuse gSinfConnectionString.
                        If String.IsNullOrEmpty(gSinfConnectionString) Then
                            GetSinfConnectionString()
                        End If
                    Else
                        ' Without general configuration neither the connection nor the payment
                        ' type is known, so the run stops before any payment work.
                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                    End If

                    SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                    Dim oBalSerie As New CLS_RecepcionPagos
                    ' The payment object reports progress through this form's wait form and status
                    ' bar item.
                    oBalSerie.SplashScreenManager1 = SplashScreenManager1
                    oBalSerie.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
                    ' Operations come back in check-selection order, which is why index i below
                    ' also reads the matching selected row.
                    Dim ListOperations As List(Of CLS_OperacionInfo) = GetOperations()
                    Dim FolioPoliza As CLS_OperacionInfo = Nothing
                    Dim bSuccess As Boolean = False

                    Dim clientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                    Dim authClient As New CLS_ClientInfo
                    Dim PolizaBalance As Double

                    For i = 0 To ListOperations.Count - 1

                        ' An IDCliente of zero means the client is looked up by RFC alone;
                        ' otherwise by RFC and id.
                        If ListOperations(i).IDCliente = 0 Then
                            authClient = clientBAL.GetClient(ListOperations(i).Receptor.Rfc)
                        Else
                            authClient = clientBAL.GetClient(ListOperations(i).Receptor.Rfc, ListOperations(i).IDCliente)
                        End If

                        ' The client's ledger account is required to read the outstanding invoice
                        ' balance from the accounting system.
                        If authClient Is Nothing OrElse String.IsNullOrEmpty(authClient.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", ListOperations(i).Receptor.Rfc))
                        Else
                            PolizaBalance = Convert.ToDouble((New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}).GetSaldoFactura(authClient.CveCtaContable, ListOperations(i).FolioNumber))
                        End If

                        ' An invoice counts as accounted only when cxcFolioPoliza is neither empty
                        ' nor "0".
                        If String.IsNullOrEmpty(ListOperations(i).cxcFolioPoliza) OrElse ListOperations(i).cxcFolioPoliza = "0" Then
                            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", ListOperations(i).FolioNumber))
                        End If

                        ' Any check that fails throws and aborts the whole batch before a payment
                        ' is generated, so one paid or unaccounted invoice blocks all selected
                        ' ones.
                        If PolizaBalance <= 0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If

                        ' A non-empty Email in the grid row replaces the receiver's email on the
                        ' operation.
                        If CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email").ToString() <> "" Then
                            ListOperations(i).Receptor.Email = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email").ToString()
                        End If

                    Next

                    If Not ListOperations Is Nothing AndAlso ListOperations.Count > 0 Then
                        ' The payment routine depends on the configured client type; Generico and
                        ' any unlisted value both use GenerarPago.
                        Select Case gGeneralConfig.TipoPagoClientes
                            Case CLS_GeneralConfigInfo.eTipoClientePago.Generico
                                bSuccess = oBalSerie.GenerarPago(ListOperations, FolioPoliza, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                            Case CLS_GeneralConfigInfo.eTipoClientePago.Oasis
                                bSuccess = oBalSerie.GenerarPagoOASIS(ListOperations, FolioPoliza, False, 0)
                            Case CLS_GeneralConfigInfo.eTipoClientePago.HotelGenerico
                                bSuccess = oBalSerie.GenerarPagoHotelGenerico(ListOperations, FolioPoliza, False, 0, False)
                            Case Else
                                bSuccess = oBalSerie.GenerarPago(ListOperations, FolioPoliza, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                        End Select

                        If bSuccess Then
                            ' The flag is set back before PerformClick because the search handler
                            ' ignores clicks while bEnableEvents is False.
                            bEnableEvents = True

                            SearchSimpleButton.PerformClick()

                            If SplashScreenManager1.IsSplashFormVisible Then
                                SplashScreenManager1.CloseWaitForm()
                            End If

                            Dim DetailInfo As String = ""

                            ' The confirmation names the policy and document, so it appears only
                            ' when FolioPoliza holds a value after generation.
                            If Not FolioPoliza Is Nothing Then
                                DetailInfo = String.Format(" y el comprobante [{0}-{1}]", FolioPoliza.FolioSerie, FolioPoliza.FolioNumber)
                                MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", FolioPoliza.cxcFolioPoliza, DetailInfo), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally

                    ' Runs after success or failure; closing the wait form is skipped if the
                    ' success path already closed it.
                    SetProgramMessage("")

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Consulta las operaciones de las facturas seleccionadas
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        ' Builds one operation per checked row by resolving series, then document, then the
        ' operation the document points to.
        Dim serieBAL As New BusinessLayer.CLS_SerieBAL
        Dim comprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
        Dim operacionBAL As New CLS_OperacionBAL
        Dim ListOperations As New List(Of CLS_OperacionInfo)

        ' Leaves the wait form open on return; the caller closes it.
        If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
        End If

        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            ' num_doc, BookId and FolioSeries must be present and non-null in the row, or the cast
            ' throws and the caller's Catch reports it.
            Dim idDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
            Dim idBook As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId")
            Dim FolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString
            Dim oSerieInfo As New CLS_SerieInfo
            Dim oComprobanteInfo As New CLS_ComprobanteInfo


            oSerieInfo = serieBAL.GetSeriesBySerie(FolioSeries)

            ' Only Id and ComprobanteBookId are set; GetComprobante returns the full record,
            ' including OperationBookId and OperationId.
            oComprobanteInfo.Id = idDoc
            oComprobanteInfo.ComprobanteBookId = idBook

            oComprobanteInfo = comprobanteBAL.GetComprobante(oComprobanteInfo)

            ListOperations.Add(operacionBAL.GetOperacionByComprobante(oSerieInfo, oComprobanteInfo.OperationBookId, oComprobanteInfo.OperationId))
        Next

        Return ListOperations
    End Function

    ''' <summary>
    ''' For "Sinf" this returns the project's database name; for "Zalrevik" it returns a full
    ''' connection string. It returns Nothing for any other key, when no project matches, or when
    ''' anything throws, including a missing gGeneralConfig. If several projects match, the last one
    ''' wins. A configured project id takes priority over the default project code.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String
        ' Stays Nothing unless a loop below assigns it.
        Dim ProyectoEncontrado As String = Nothing
        Try
            Dim FilteredListSinf = (New CLS_Project).DeserializeProjects()
            If FilteredListSinf IsNot Nothing AndAlso FilteredListSinf.Count > 0 Then

                ' Keys other than the two handled ones fall through with no assignment.
                Select Case Proyecto
                    Case "Sinf"
                        For Each ProyectoTemp As CLS_ProjectInfo In FilteredListSinf
                            If gGeneralConfig.IdSINFProject = Nothing Then
                                If ProyectoTemp.Id = PROCNASA.[GLOBAL].CONFIG.ProjectCode Then
                                    ProyectoEncontrado = ProyectoTemp.EbookDatabase
                                End If
                            Else
                                If ProyectoTemp.Id = gGeneralConfig.IdSINFProject Then
                                    ProyectoEncontrado = ProyectoTemp.EbookDatabase
                                End If
                            End If
                        Next

                    Case "Zalrevik"
                        For Each ProyectoTemp As CLS_ProjectInfo In FilteredListSinf
                            If gGeneralConfig.IdZalrevikProject = Nothing Then
                                If ProyectoTemp.Id = PROCNASA.[GLOBAL].CONFIG.ProjectCode Then
                                    ' Both branches build the same connection string and differ
                                    ' only in whether the default project code or
                                    ' IdZalrevikProject selects the project.
                                    ProyectoEncontrado = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProyectoTemp.EbookServer, ProyectoTemp.EbookUser, ProyectoTemp.EbookPassword, ProyectoTemp.EbookDatabase)
                                End If
                            Else
                                If ProyectoTemp.Id = gGeneralConfig.IdZalrevikProject Then
                                    ProyectoEncontrado = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProyectoTemp.EbookServer, ProyectoTemp.EbookUser, ProyectoTemp.EbookPassword, ProyectoTemp.EbookDatabase)
                                End If

                            End If
                        Next

                End Select
            End If
        Catch ex As Exception

        End Try
        Return ProyectoEncontrado
    End Function

    ''' <summary>
    ''' Opens the print preview of the grid view as currently filtered and shown, without the guard
    ''' flag or a Try block.
    ''' </summary>
    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        InvoicesGridView.ShowPrintPreview()
    End Sub

#End Region
#End Region

#Region "Methods"

    ''' <summary>
    ''' Lowercases the name first, so "Marzo" becomes "marzo" and returns 3; "february" also maps to
    ''' 2, and any other text returns 0, which the search rejects as no month.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower()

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
    ''' Enables three ribbon buttons from the permission list by fixed positions 13, 17 and 21.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim permissionBAL As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = permissionBAL.GetUserPermissionsOverFacturak()

            ' If no permission list comes back, the buttons keep whatever enabled state they
            ' already had.
            If Not FacturakPermissions Is Nothing Then
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
                PagarFacturaBarButtonItem.Enabled = FacturakPermissions(21)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
