' A Windows Forms screen that lists pending invoice operations in a DevExpress grid with check-box
' selection. From it the user can create a new operation, edit, preview, configure an addenda for,
' or batch-generate CFDs for the checked rows. Each action reads "num_doc" and "serie" from the
' checked rows and resolves the series through CLS_SerieBAL. It then loads the operation through
' CLS_OperacionBAL and attaches its CLS_TipoComprobanteInfo before passing it on. InitData loads
' the pending table into dtOperationTable, and LoadGridDataSource binds a filtered view of it.
' After an action, the check marks are cleared and the grid is reloaded or rebound.
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessInformation
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.eBook

Imports DevExpress.XtraGrid.Selection

Public Class xFEC500010

    ''' <summary>
    ''' Re-entry flag shared by the CFD batch and addenda handlers; both set it False while running
    ''' and restore it in their Finally blocks.
    ''' </summary>
    Dim bEnableEvents As Boolean = True

    ''' <summary>
    ''' Check-box selection helper over GridView1; it is created in Load after InitData, so every
    ''' button handler depends on Load having finished.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Pending-operations table from the business layer; the grid only ever shows DataViews over
    ''' it, so flags written through selected rows land here.
    ''' </summary>
    Private dtOperationTable As DataTable
    ''' <summary>
    ''' Permission flags read by index in LoadUserPermissions; stays Nothing if loading failed.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS

#Region "Form"
    Private Sub xFEC500010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        InitData()
        ' Built after InitData has bound the grid; LoadGridDataSource does not touch the
        ' selection, so this order works.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)
        XtraProgressControl1.Visible = False
        CenterControls()
        sbpVersion.Caption = "v" + My.Application.Info.Version.ToString
        ' Sets every column's auto-filter to Contains before the saved layout is restored, so a
        ' stored layout can still override these defaults.
        For I As Integer = 0 To Convert.ToInt32(GridView1.Columns.Count()) - 1
            GridView1.Columns(I).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Next
        ' Paired with SaveDevexpressLayout in FormClosing so column layout persists between
        ' sessions.
        ModGlobal.RestoreDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub xFEC500010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ModGlobal.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnNuevo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        ' After the new-operation menu runs, the pending list is reloaded from the business layer
        ' so the new operation can appear.
        ModGlobal.PerformMenuNuevaOperacionClick("", "")
        TempGridCheckMarksSelection.ClearSelection()
        InitData()
    End Sub

    Private Sub bbtnEditar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            ' Only the first checked row is edited; any other checked rows are ignored.
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim iDocId As Integer = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc")
                Dim sSerie As String = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("serie")
                Dim BALSerie As New BusinessLayer.CLS_SerieBAL
                Dim BALOperacion As New BusinessLayer.CLS_OperacionBAL
                Dim SerieInfo As CLS_SerieInfo = BALSerie.GetSeriesBySerie(sSerie)
                BALOperacion.GetOperacion(SerieInfo, iDocId)
                ' The eBook editor opens only for series with a book; otherwise the click does
                ' nothing visible and the selection stays.
                If SerieInfo.BookId > 0 Then
                    Dim xEBC = New xEBC110014 With {.BookId = SerieInfo.BookId, .DocumentNumber = iDocId, .OnlyOneDocument = True}
                    xEBC.ShowDialog()

                    Me.TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnCFD_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        ' The form's re-entry flag, shared with the addenda button, keeps a second click during
        ' the batch's DoEvents from issuing the same documents again.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try
            If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim iDocId As Integer
                Dim sSerie As String
                Dim TempOperation As CLS_OperacionInfo
                Dim TempOperationType As CLS_TipoComprobanteInfo
                Dim TempOperationDate As Date
                Dim failedCount As Integer = 0

                Dim BALOperacion As New BusinessLayer.CLS_OperacionBAL
                Dim BALSerie As New BusinessLayer.CLS_SerieBAL
                Dim BALOperationType As New CLS_TipoComprobanteBAL

                Dim DResult As DialogResult
                ' A general configuration flag decides whether the user picks the invoice date;
                ' otherwise the current time is used and generation proceeds without a dialog.
                If New CLS_GeneralConfigBAL().LoadGeneralConfiguracion().MostrarFhaGenerarCFD Then
                    Dim ModalDateForm As New xFEC520010
                    DResult = ModalDateForm.ShowDialog(Me)
                    TempOperationDate = ModalDateForm.SelectedDate
                    ModalDateForm.Dispose()
                Else
                    DResult = Windows.Forms.DialogResult.OK
                    TempOperationDate = Date.Now
                End If

                ' Cancelling the date dialog skips generation entirely; the Finally block still
                ' resets the flag and clears the check marks.
                If DResult = Windows.Forms.DialogResult.OK Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' One progress step per checked document, so the bar ends full when the loop
                    ' finishes; for example, 3 checked rows give MaxValue 3 and three PerformStep
                    ' calls.
                    XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                    ' Every checked row is processed in order; the series, operation type and
                    ' operation are reloaded per row because rows may belong to different series.
                    For I As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        iDocId = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(I), System.Data.DataRowView)("num_doc")
                        sSerie = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(I), System.Data.DataRowView)("serie")

                        Dim SerieInfo As CLS_SerieInfo = BALSerie.GetSeriesBySerie(sSerie)

                        TempOperationType = BALOperationType.GetTipoComprobante(SerieInfo.OperationType)
                        TempOperation = BALOperacion.GetOperacion(SerieInfo, iDocId)
                        ' The chosen date, or Date.Now, is applied to every document in the batch,
                        ' so all CFDs of one run share the same invoice date.
                        TempOperation.InvoiceDate = TempOperationDate

                        TempOperation.TipoComprobante = TempOperationType
                        ' The addenda is chosen by receptor RFC, operation type as text, and order
                        ' number, the same lookup the addenda button uses.
                        Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(TempOperation.Receptor.Rfc, CStr(TempOperation.TipoComprobante.TipoOperacion), TempOperation.NumeroOrden)

                        ' A return above zero counts as success; anything else increments
                        ' failedCount and the loop continues, but an exception stops the rest of
                        ' the batch and goes to the Catch block.
                        If BALOperacion.CreateCfdWithLorvavexLibrary(TempOperation, AddendaInfo) > 0 Then
                            ' Writing IsGenerated through the row view updates dtOperationTable
                            ' itself, so the rebind below hides generated rows without a new
                            ' query.
                            CType(Me.TempGridCheckMarksSelection.GetSelectedRow(I), System.Data.DataRowView)("IsGenerated") = 1
                        Else
                            failedCount += 1
                        End If

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next
                    XtraProgressControl1.Visible = False
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    ' Rebinds with the IsGenerated filter instead of calling InitData, so the
                    ' table is not reloaded and series warnings are not shown again.
                    LoadGridDataSource()

                    ' Reports failures only as a count; the failed documents stay in the grid
                    ' because their IsGenerated was never set.
                    If failedCount > 0 Then
                        MessageBox.Show(String.Format("No se generaron {0} CFDs.", failedCount), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("CFDs generados correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Debe seleccionar al menos un documento para generar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            bEnableEvents = True
            XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub xFEC500010_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        CenterControls()
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        ' Uses the same flag as the CFD batch, so while either one runs, clicks on the other are
        ' ignored.
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Try
                If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim iDocId As Integer = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc")
                    Dim sSerie As String = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("serie")
                    Dim BALSerie As New BusinessLayer.CLS_SerieBAL
                    Dim BALOperationType As New CLS_TipoComprobanteBAL
                    Dim BALOperacion As New BusinessLayer.CLS_OperacionBAL
                    Dim SerieInfo As CLS_SerieInfo = BALSerie.GetSeriesBySerie(sSerie)

                    Dim OperationTypeInfo As CLS_TipoComprobanteInfo = BALOperationType.GetTipoComprobante(SerieInfo.OperationType)
                    Dim OperacionInfo As CLS_OperacionInfo = BALOperacion.GetOperacion(SerieInfo, iDocId)
                    OperacionInfo.TipoComprobante = OperationTypeInfo

                    Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, CStr(OperacionInfo.TipoComprobante.TipoOperacion), OperacionInfo.NumeroOrden)

                    ' Opens the addenda edit form for only the first checked document, with the
                    ' addenda found for it (if any).
                    CLS_Addenda.PerformAddendaEditForm(OperacionInfo, AddendaInfo)

                Else
                    MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim BALOperacion As New CLS_OperacionBAL
            Dim BALSerie As New BusinessLayer.CLS_SerieBAL
            Dim BALTipoComprobante As New CLS_TipoComprobanteBAL

            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim iDocId As String = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc")
                Dim sSerie As String = DirectCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("serie")
                Dim SerieInfo As CLS_SerieInfo = BALSerie.GetSeriesBySerie(sSerie)
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = BALTipoComprobante.GetTipoComprobante(SerieInfo.OperationType)
                Dim OperacionInfo As CLS_OperacionInfo = BALOperacion.GetOperacion(SerieInfo, iDocId)
                ' Preview always uses the current time as invoice date, regardless of the
                ' configuration flag the CFD batch checks.
                OperacionInfo.InvoiceDate = Now
                OperacionInfo.TipoComprobante = TipoComprobanteInfo

                ' Only the first checked row is previewed even though the progress bar is sized to
                ' all checked rows.
                CLS_FacturaPreview.ShowPreviewSelector(OperacionInfo, SerieInfo, TipoComprobanteInfo)

                XtraProgressControl1.PerformStep()
                Application.DoEvents()
            Else
                MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
            End If
            XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnAutoFilter_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        Process.Start("")
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Maps permission indexes 0 to 4 onto the new, edit, preview, addenda and CFD buttons; if no
    ''' permissions come back, the buttons keep their designer state.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBAL As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak()
            If Not FacturakPermissions Is Nothing Then
                bbtnNuevo.Enabled = FacturakPermissions(0)
                bbtnEditar.Enabled = FacturakPermissions(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
                bbtnCFD.Enabled = FacturakPermissions(4)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reloads operation types into the combo, warns about series near exhaustion, then fetches the
    ''' pending table and binds it; any exception stops the remaining steps and shows its message.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim TempOperationsTypesList As List(Of CLS_TipoComprobanteInfo)
            Dim TempSeriesList As List(Of CLS_SerieInfo)
            Dim BALSerie As BusinessLayer.CLS_SerieBAL
            Dim BALOperacion As CLS_OperacionBAL

            TempOperationsTypesList = New CLS_TipoComprobanteBAL().GetTiposComprobante()
            With cmbOperacionType.Properties.Items
                ' BeginUpdate/EndUpdate batch the Clear and Adds so the combo redraws once.
                .BeginUpdate()
                .Clear()
                For Each Item As CLS_TipoComprobanteInfo In TempOperationsTypesList
                    .Add(Item.Descripcion)
                Next
                .EndUpdate()
            End With

            BALSerie = New BusinessLayer.CLS_SerieBAL

            TempSeriesList = BALSerie.GetSeries()

            For Each SerieInfo As CLS_SerieInfo In TempSeriesList
                ' Each series from the list is fetched again by Id before its folio counters are
                ' read.
                Dim SelectedSerie As CLS_SerieInfo = BALSerie.GetSerie(SerieInfo.Id)

                ' Marks the folio at ninety percent of LastFolio, for example 1000 - 100 = 900;
                ' the product is fractional, so the Integer assignment rounds it when LastFolio is
                ' not a multiple of ten.
                Dim lastFolioAvailableToEmit As Integer = SelectedSerie.LastFolio - SelectedSerie.LastFolio * 0.1

                ' Equality, not greater-or-equal, so the warning appears only when NextFolio is
                ' exactly that folio plus one; with LastFolio 1000 that is NextFolio 901, and the
                ' message reports 100 folios left.
                If lastFolioAvailableToEmit = SelectedSerie.NextFolio - 1 Then
                    Dim omsg As String = String.Format("La serie {0} está a {1} folios de terminar.", SelectedSerie.Serie.ToString.Trim, SelectedSerie.LastFolio - lastFolioAvailableToEmit)
                    MessageBox.Show(omsg, "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Next

            BALOperacion = New CLS_OperacionBAL
            dtOperationTable = BALOperacion.GetOperacionesPendientesTable("", Nothing)

            LoadGridDataSource()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a filtered DataView over dtOperationTable and binds it, clearing the old source
    ''' first so the grid drops its previous view.
    ''' </summary>
    Private Sub LoadGridDataSource()
        Try
            GridControl1.DataSource = Nothing
            Application.DoEvents()

            Dim dv As DataView = New DataView(dtOperationTable)
            ' Shows only rows not yet generated: IsGenerated unset or any value other than 1.
            dv.RowFilter = "(isGenerated<>1 or isGenerated is null)"

            GridControl1.DataSource = dv
            Application.DoEvents()

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try

    End Sub

    Private Sub CenterControls()
        ' Places the progress control in the middle of the client area; called on Load and Resize,
        ' so it stays centered when the form is resized.
        XtraProgressControl1.Top = Me.ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = Me.ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub

#End Region

End Class
