' Lists the invoices or receipts issued in a chosen year and month, and runs actions on the rows
' the user checks in the grid. The search button loads a table of invoices and removes the ones
' whose series is a payment series. It then loads the payments for the remaining UUIDs and links
' the two tables in a DataSet so the grid can show payments under each invoice. Most ribbon
' handlers pass TempGridCheckMarksSelection to InvoiceFunctions inside the same guard: clear
' bEnableEvents, show the wait cursor, and restore both in Finally. The SAT validation handler
' updates the stored cancellation flags for each checked invoice and then reruns the search to
' refresh the grid.
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Xml
Imports Core.Windows.Forms
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraPivotGrid.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.Framework.BusinessLayer
Imports LORVAVEX.MINETRA.Framework.EntityObjects
Imports LORVAVEX.MINETRA.Framework.eBook
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Partial Public Class xFEC540110
    Inherits eBookGeneralRibbonForm


#Region "Controls"
#End Region

#Region "Variables "

#End Region

#Region " Methods "

    ''' <summary>
    ''' bEnableEvents blocks a second search while one is running. The early Returns inside Try
    ''' still pass through Finally, so the selection, splash form, flag and cursor are restored on
    ''' every exit path.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
                Dim ComprobanteBalObj As New Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim intYear As Integer = Convert.ToInt32(YearSpinEdit.Value)
                ' GetMesNumber turns the month text from the combo into its month number, which
                ' the later checks and queries use.
                Dim intMonth As String = GetMesNumber(MonthComboBoxEdit.Text)
                ' The caption depends on m_IsReciboNet, for example "Facturas Generadas  [Marzo]"
                ' when that flag is off and the combo shows Marzo.
                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), MonthComboBoxEdit.Text)

                ' Any year up to and including 2008 is rejected, for example 2008 shows the
                ' warning and stops the search before any data is loaded.
                If intYear <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Return
                End If

                ' A month number of zero or less stops the search with a warning.
                If intMonth <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Return
                End If
                ' The general configuration is reloaded on every search, so changes to the CFD
                ' version, SINF project or client payment type take effect without reopening the
                ' form.
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                Dim ProjectTarget As CLS_ProjectInfo = New CLS_ProjectInfo
                ' If FindProjectSinfZalrevik returns a connection string, that string is used
                ' later and no project lookup is done. Otherwise the project is resolved from
                ' IdSINFProject.
                Dim sinfCS As String = FindProjectSinfZalrevik("Sinf")
                If String.IsNullOrWhiteSpace(sinfCS) Then
                    ' An unset project id falls back to the global project code before the lookups
                    ' below.
                    If gGeneralConfig.IdSINFProject = Nothing Then
                        gGeneralConfig.IdSINFProject = Lorvavex.PROCNASA.GLOBAL.CONFIG.ProjectCode
                    End If
                    Dim license As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy
                    ' The license service is activated here because it is also the fallback source
                    ' for the project below.
                    license.LicenseServiceActive()
                    ProjectTarget = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()).GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    ' The system's own project table is tried first, and the license service is
                    ' asked only when that returns Nothing.
                    If ProjectTarget Is Nothing Then
                        ProjectTarget = license.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If
                Dim ComprobantesTable As DataTable
                ' Campos selects the query family: empty means the plain comprobante queries,
                ' otherwise the queries that also return operation fields. For CFDI40 the source
                ' is chosen in this order: a resolved project with a positive Id (its eBook
                ' database), then the SINF connection string, then the default query. Other CFD
                ' versions always use the default query.
                If String.IsNullOrEmpty(Campos.Trim) Then
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If ProjectTarget IsNot Nothing AndAlso ProjectTarget.Id > 0 Then
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosTable33(intYear, intMonth, ProjectTarget.EbookDatabase)

                        ElseIf Not String.IsNullOrWhiteSpace(sinfCS) Then
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosTable33(intYear, intMonth, sinfCS)

                        Else
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosTable(intYear, intMonth)
                        End If

                    Else
                        ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosTable(intYear, intMonth)

                    End If
                Else
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If ProjectTarget IsNot Nothing AndAlso ProjectTarget.Id > 0 Then
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosWithOperationTable33(intYear, intMonth, Campos, CamposSimples, ProjectTarget.EbookDatabase)

                        ElseIf Not String.IsNullOrWhiteSpace(sinfCS) Then
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosWithOperationTable33(intYear, intMonth, Campos, CamposSimples, sinfCS)

                        Else
                            ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosWithOperationTable(intYear, intMonth, Campos)
                        End If

                    Else
                        ComprobantesTable = ComprobanteBalObj.GetComprobantesEmitidosWithOperationTable(intYear, intMonth, Campos)

                    End If

                End If

                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")

                ' HasSeries is rewritten on every series comparison, so after the inner loop it is
                ' True only when that comprobante matched a payment series.
                Dim HasSeries As Boolean = False

                If Not (ComprobantesTable Is Nothing) Then
                    Dim SerieBalObj As New Facturak.BusinessLayer.CLS_SerieBAL

                    '// Cargamos todas las series de pago a aplicar
                    Dim SeriesPagoTable As DataTable = SerieBalObj.GetSeriesPAG()

                    '// Lista de los datarows que se van a quitar del ComprobantesTable
                    Dim RemoveRows As New List(Of DataRow)
                    ' Collects the UUIDs of the kept invoices as a quoted, comma-separated list,
                    ' for example 'A1','B2', which is passed to the payments query.
                    Dim UUIDs As String = String.Empty

                    ' Each invoice's FolioSeries is compared with every payment series using a
                    ' case-sensitive String.Compare. A match queues the row for removal and keeps
                    ' its UUID out of the list. Example: with payment series PAG, a row with
                    ' series PAG is removed, and a row with series A adds its UUID.
                    For Each rowComprobante As DataRow In ComprobantesTable.Rows
                        '// Iteramos las series de comprobantes
                        'lo iteramos porque los datarows en un datatable no tienen una forma de sacar el row solito
                        For Each rowSeriePago As DataRow In SeriesPagoTable.Rows
                            '// Iteramos las series de pagos
                            If String.Compare(rowComprobante.Item("FolioSeries").ToString, rowSeriePago.Item("Series").ToString) = 0 Then
                                ' Rows are only collected here. Removing them from
                                ' ComprobantesTable.Rows while the For Each is still enumerating
                                ' would raise a collection-modified exception.
                                RemoveRows.Add(rowComprobante)
                                HasSeries = True
                                Exit For
                            Else
                                HasSeries = False
                            End If
                        Next

                        If Not HasSeries Then
                            ' The first UUID is written without a leading comma, and each later
                            ' one is appended with a comma.
                            If String.IsNullOrEmpty(UUIDs) Then
                                UUIDs = String.Format("'{0}'", rowComprobante.Item("UUID").ToString)
                            Else
                                UUIDs &= String.Format(",'{0}'", rowComprobante.Item("UUID").ToString)
                            End If


                        End If


                    Next

                    ' Payments are looked up only for the invoices that survive the series filter,
                    ' as issued invoices.
                    Dim PagosTable As DataTable = (New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL).GetComprobantesByUUIDs(UUIDs, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)

                    ' Removal happens after the enumeration has ended, so the payment-series rows
                    ' are gone before the table is bound.
                    For Each r As DataRow In RemoveRows
                        '// Removemos del ComprobantesTable los que contengan la serie segun el pago
                        ComprobantesTable.Rows.Remove(r)
                    Next

                    ' When the payments query returns a table with no columns, a UUID column is
                    ' added. Without it, PagosTable.Columns("UUID") is Nothing and building the
                    ' relation below would fail.
                    If PagosTable.Columns.Count = 0 Then
                        PagosTable.Columns.Add("UUID", Type.GetType("System.String"))
                    End If


                    ' The DataSet refers to the tables by these names, and the grid is bound
                    ' through "Compr" below.
                    ComprobantesTable.TableName = "Compr"
                    PagosTable.TableName = "Pag"

                    Dim ds As DataSet = New DataSet("Comp")

                    ds.Tables.Add(ComprobantesTable)
                    ds.Tables.Add(PagosTable)

                    ' Passing False as the last argument creates no constraints. Duplicate invoice
                    ' UUIDs or payment rows without a matching invoice therefore do not throw when
                    ' the relation is added.
                    Dim rel As DataRelation = New DataRelation("Pagos", ComprobantesTable.Columns("UUID"), PagosTable.Columns("UUID"), False)

                    ds.Relations.Add(rel)

                    ' The tip and grand-total payment columns are shown unless client payments use
                    ' the Modulo type. Nothing here hides them again, so they stay visible for
                    ' later searches in the same form.
                    If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.Modulo Then
                        PagosGridView.Columns("Propina").Visible = True
                        PagosGridView.Columns("GranTotal").Visible = True
                    End If

                    ' Binding the related table lets the grid navigate from each invoice to its
                    ' payment rows through the "Pagos" relation.
                    InvoicesGridControl.DataSource = ds.Tables("Compr")


                End If

            Catch ex As Exception
                ' Any failure while loading is reported with the handler name, and the grid keeps
                ' its previous data source.
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                ' Checks are cleared after each search because they referred to the rows of the
                ' previous result.
                TempGridCheckMarksSelection.ClearSelection()
                Me.SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            ' Opens the grid's find panel so the user can filter the loaded invoices by text.
            InvoicesGridView.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

#Region "Create Actions"

#Region "Invoices Actions"

    ''' <summary>
    ''' Same guard pattern as the other actions. The progress control is handed over so the copy can
    ''' report progress across all checked invoices.
    ''' </summary>
    Private Sub CopyOperationBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando copiar las prefacturas de las facturas seleccionadas...")
                ' InvoiceFunctions reads the checked rows from the selection object and decides
                ' what to do with them.
                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)

            Catch ex As Exception

                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AddAddendaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando modificar los datos de la addenda...")
                ' Only the checked rows are passed, so the addenda change applies to whatever is
                ' checked at the time of the click.
                InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")
                ' Exports the XML of the checked invoices. The checks stay in place afterwards,
                ' unlike after printing or a new search.
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportPDFBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
                ' Exports the PDF of the checked invoices through the same guard as the XML
                ' export.
                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")
                ' Prints the PDFs of the checked invoices.
                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Printing is the only action here that clears the checks in Finally, so a second
                ' click does not reprint the same invoices by accident.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ExportWordBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando a Word las facturas seleccionadas...")
                ' Sends the checked invoices to the Word export.
                InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Serves two ribbon buttons. It runs without the bEnableEvents guard or a cursor change, and
    ''' it uses only the first checked row. It loads a chain of records: comprobante, then series,
    ''' then operation, then addenda.
    ''' </summary>
    Private Sub BarButtonItemBRIDATO_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemBRIDATO.ItemClick, BarButtonItemHEB.ItemClick

        Try
            Dim intNumDoc As Integer
            Dim intComprobanteBookId As Integer
            Dim serie As String
            Dim ComprobanteInfoObj As CLS_ComprobanteInfo
            '// Variables Comprobante
            Dim SerieInfoObj As CLS_SerieInfo
            Dim OperacionInfoObj As CLS_OperacionInfo
            Dim AddendaInfoObj As CLS_AddendaInfo

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' num_doc, BookId and FolioSeries identify the comprobante. A DBNull in either
                ' numeric column makes CInt throw, and the Catch below reports it.
                intNumDoc = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                intComprobanteBookId = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId"))
                serie = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString
                '// Traemos el Comprobante
                Dim ComprobanteBalObj As New Facturak.BusinessLayer.CLS_ComprobanteBAL
                ComprobanteInfoObj = New CLS_ComprobanteInfo
                ComprobanteInfoObj.Id = intNumDoc
                ComprobanteInfoObj.ComprobanteBookId = intComprobanteBookId
                ComprobanteInfoObj.FolioSeries = serie

                ' GetComprobante replaces the stub that holds only the keys with the full stored
                ' record, whose SerieId and operation keys are used next.
                ComprobanteInfoObj = ComprobanteBalObj.GetComprobante(ComprobanteInfoObj)


                '// Traemos la Serie
                SerieInfoObj = New CLS_SerieInfo
                Dim SerieBalObj As New Facturak.BusinessLayer.CLS_SerieBAL
                SerieInfoObj = SerieBalObj.GetSerie(ComprobanteInfoObj.SerieId)

                '// Traemos la Operacion
                OperacionInfoObj = New CLS_OperacionInfo
                Dim OperacionBalObj As New BusinessLayer.CLS_OperacionBAL
                ' The operation is found through its series together with the operation book and
                ' id stored on the comprobante.
                OperacionInfoObj = OperacionBalObj.GetOperacionByComprobante(SerieInfoObj, ComprobanteInfoObj.OperationBookId, ComprobanteInfoObj.OperationId)

                '// Traemos el objeto de la addenda
                AddendaInfoObj = CLS_Addenda.SelectAddenda(OperacionInfoObj.Receptor.Rfc, OperacionInfoObj.TipoComprobante.TipoOperacion, OperacionInfoObj.NumeroOrden)
                ' When no addenda is set up for that receptor RFC, operation type and order
                ' number, the handler ends silently.
                If AddendaInfoObj Is Nothing Then Exit Sub

                '// Traemos el objeto Addenda

                Dim AddendaBal As New Facturak.BusinessLayer.CLS_AddendaBAL
                Dim AddendaDataTable As New DataTable
                ' The addenda document table is keyed by the addenda's book and by the operation's
                ' id and book.
                AddendaDataTable = AddendaBal.GetAddendaDocumentIdTable(AddendaInfoObj.AddendaBookId, OperacionInfoObj.Id, OperacionInfoObj.BookId)

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemBRIDATO_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Schedules the checked invoices through the same guard pattern, but only after the user
    ''' confirms.
    ''' </summary>
    Private Sub AgendarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgendarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try


                ' The confirmation states how many checked rows the scheduling call receives.
                If MessageBox.Show(String.Format("¿Confirma que desea agendar las [{0}] facturas seleccionadas?", _
                                   TempGridCheckMarksSelection.SelectedCount), _
                                   "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    Me.SetProgramMessage("Calendarizando factura seleccionada...")
                    ' Runs only after a Yes answer, with the progress control for the batch.
                    InvoiceFunctions.SendInvoiceToFacturasFijas(TempGridCheckMarksSelection, XtraProgressControl1)
                    ' This message is reached only if scheduling returns without throwing. An
                    ' exception skips it and goes to the Catch.
                    MessageBox.Show("Factura agendada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("AgendarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    Private Sub VerAcuseBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerAcuseBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                Me.SetProgramMessage("Intentando visualizar el Acuse de la factura...")

                ' The form is passed in, presumably as the owner of the acknowledgment view.
                InvoiceFunctions.ShowAcuse(TempGridCheckMarksSelection, Me)


            Catch ex As Exception

                MessageBox.Show(String.Format("VerAcuseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub ExportarAcuseBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarAcuseBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar el Acuse xml de las facturas seleccionadas...")
                ' Exports the cancellation acknowledgment XML of the checked invoices.
                InvoiceFunctions.ExportAcuseCancelado(TempGridCheckMarksSelection)


            Catch ex As Exception

                MessageBox.Show(String.Format("ExportarAcuseBarButtonItem_ItemClick: {0}", ex.Message))

            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    'Validar status de facturas vs sat
    Private Sub ValidarVsSATBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidarVsSATBarButtonItem.ItemClick

        ' ControlContador counts invoices SAT reports as cancelled. ControlCanceladosSistema
        ' counts invoices already cancelled locally before the check. ControlNoEncontrados counts
        ' invoices whose SAT status is neither VIGENTE nor CANCELADO. ControlErrores counts
        ' per-invoice exceptions. One invoice can fall under both of the first two counters.
        Dim ControlContador As Integer = 0
        Dim ControlCanceladosSistema As Integer = 0
        Dim ControlNoEncontrados As Integer = 0
        Dim ControlErrores As Integer = 0

        Try
            ' With nothing checked the handler returns at once, which also skips the search
            ' refresh at the end.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Return
            Else

                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For x As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' Each invoice has its own Try, so one bad XML or failed SAT query only
                        ' adds to ControlErrores and the loop goes on.
                        Try
                        Dim UUID As String = CType(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("UUID").ToString
                        Dim ComprobanteBal As New Facturak.BusinessLayer.CLS_ComprobanteBAL
                        Dim ComprobanteInfoObj As New CLS_ComprobanteInfo
                        ' The invoice is reloaded by UUID. A Nothing result or an Id of zero or
                        ' less is skipped and counted in no total.
                        ComprobanteInfoObj = ComprobanteBal.GetComprobante(UUID)
                        If Not ComprobanteInfoObj Is Nothing Then

                            If ComprobanteInfoObj.Id > 0 Then

                                If ComprobanteInfoObj.IsCancelled Then
                                    ControlCanceladosSistema = ControlCanceladosSistema + 1

                                End If
                                ' The status defaults to valid and not found. Only one of the two
                                ' SAT answers below changes these values.
                                Dim EstatusZalrevik As Boolean
                                EstatusZalrevik = True
                                Dim EstatusZalrevikEncontrado As Boolean
                                EstatusZalrevikEncontrado = False

                                Dim XmlDocument As XmlDocument
                                XmlDocument = New XmlDocument()
                                Dim dataSet As DataSet
                                dataSet = New DataSet()
                                ' The first row of the first table holds the attributes of the XML
                                ' root element, so "total" is read from there. CDec throws when
                                ' the value cannot be parsed, and the invoice is counted as an
                                ' error.
                                XmlDocument.LoadXml(ComprobanteInfoObj.CFDXML)
                                Dim XmlNodeReader As XmlNodeReader
                                XmlNodeReader = New XmlNodeReader(XmlDocument)
                                dataSet.ReadXml(XmlNodeReader)
                                Dim infodt As New DataTable
                                Dim Totalsat As Decimal
                                ' For example, a root attribute total="116.00" gives 116.00, the
                                ' amount sent to SAT with the two RFCs and the UUID.
                                Totalsat = CDec(dataSet.Tables(0).Rows(0).Item("total").ToString)
                                Dim EstatusSat As String
                                EstatusSat = ComprobanteBal.EstatusAnteSAT(ComprobanteInfoObj.EmisorRFC, ComprobanteInfoObj.ReceptorRfc, Totalsat, ComprobanteInfoObj.UUID)

                                ' Only the exact strings VIGENTE and CANCELADO count as found. Any
                                ' other answer, including an empty one, goes to
                                ' ControlNoEncontrados and is not saved.
                                If EstatusSat = "VIGENTE" Or EstatusSat = "CANCELADO" Then
                                    EstatusZalrevikEncontrado = True
                                    If EstatusSat = "VIGENTE" Then
                                        EstatusZalrevik = True
                                    End If
                                    If EstatusSat = "CANCELADO" Then
                                        EstatusZalrevik = False
                                    End If

                                End If
                                If EstatusZalrevikEncontrado Then
                                    If EstatusZalrevik = False Then

                                        ' The cancellation dates are set only when the matching
                                        ' flag was still False, so an earlier timestamp is kept.
                                        ' After that, both flags are forced to True.
                                        ControlContador = ControlContador + 1
                                        If ComprobanteInfoObj.isCancelledSAT = False Then
                                            ComprobanteInfoObj.CancelledOnSAT = Date.Now
                                        End If
                                        If ComprobanteInfoObj.IsCancelled = False Then
                                            ComprobanteInfoObj.CancelledOn = Date.Now
                                        End If
                                        ComprobanteInfoObj.IsCancelled = True
                                        ComprobanteInfoObj.isCancelledSAT = True

                                    Else
                                        ' A valid answer clears only the SAT flag and leaves the
                                        ' local IsCancelled value as it was.
                                        ComprobanteInfoObj.isCancelledSAT = False

                                    End If
                                    ' The status is saved, and the follow-up runs only when the
                                    ' save reports more than zero rows. The invoice is reloaded
                                    ' first so that ActualizaEnZalrevik works with the stored
                                    ' values.
                                    If ComprobanteBal.SetComprobanteEmitidoVigente(ComprobanteInfoObj) > 0 Then
                                        ComprobanteInfoObj = ComprobanteBal.GetComprobante(ComprobanteInfoObj.UUID)
                                        Me.ActualizaEnZalrevik(ComprobanteInfoObj)
                                        ' CanceladoEnZalrevik is read right after
                                        ' ActualizaEnZalrevik. That call must leave it set for
                                        ' this comprobante before the value is copied.
                                        ComprobanteInfoObj.IsCancelledInZalrevik = Me.CanceladoEnZalrevik
                                        ' Saves the Zalrevik cancellation flag copied above for
                                        ' this invoice.
                                        ComprobanteBal.SetEstatusDeComprobanteRespectoAZalrevik(ComprobanteInfoObj)
                                    End If
                                Else
                                    ControlNoEncontrados = ControlNoEncontrados + 1
                                End If


                            End If
                        End If
                        Catch exItem As Exception
                            ControlErrores = ControlErrores + 1
                        End Try
                    Next
                    ' The summary is shown only after all checked invoices have been processed,
                    ' with one count per line.
                    MessageBox.Show("El proceso de valicación ha finalizado, se encontraron: " & vbCrLf & ControlContador.ToString & " comprobantes cancelados en SAT." & vbCrLf & ControlCanceladosSistema.ToString & " comprobantes cancelados en el Sistema." & vbCrLf & ControlNoEncontrados.ToString & " comprobantes NO encontrados en el SAT." & vbCrLf & ControlErrores.ToString & " comprobantes con error al validar." & vbCrLf, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ' Catches failures outside the per-invoice loop, for example while reading the
            ' selection count.
            MsgBox(ex.Message.ToString)
        End Try

        ' Reruns the search so the grid shows the updated cancellation states. It also runs after
        ' an outer exception, and it has an effect only while bEnableEvents is True.
        SearchSimpleButton.PerformClick()




    End Sub

#End Region

#End Region

#End Region

End Class
