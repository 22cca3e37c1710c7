' Lists pending operations in a grid and lets the user act on the checked rows: generate CFDs in a
' batch, open one in the book editor, preview it, or configure its addenda. InitData fills the
' operation-type combo, warns about series near their last folio and loads the pending-operations
' table into dtOperationTable. LoadGridDataSource then shows that table through a DataView that
' hides generated rows. Each action reads the "num_doc" and "serie" columns of the checked rows
' and resolves series, then comprobante type, then operation through the business classes. The
' grid layout is restored on load and saved on closing.
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Classes
Imports LORVAVEX.PROCNASA.Classes
Imports CFDLIB.v40
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.WinForms


Public Class xFEC500010

    'Operaciones pendientes por emitir.

#Region "Propiedades"

    ''' <summary>
    ''' Re-entry flag shared by the CFD and addenda handlers; both reset it in their Finally blocks,
    ''' so an exception does not leave the buttons inert.
    ''' </summary>
    Dim bEnableEvents As Boolean = True
    ''' <summary>
    ''' Tracks the checked rows of GridView1; it is created in Load only after InitData has bound
    ''' the grid, and every action handler reads its selection.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Pending-operations table loaded by InitData; the CFD batch writes IsGenerated into its rows
    ''' and LoadGridDataSource rebinds the grid from it.
    ''' </summary>
    Dim dtOperationTable As DataTable
    ''' <summary>
    ''' Permission set read once at load; LoadUserPermissions maps its first five positions to the
    ''' action buttons.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Evento que se ejecuta al cargar el formulario 
    ''' </summary>
    Private Sub xFEC500010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Permissions are applied before any data is loaded, so disabled actions are already off
        ' when the grid appears.
        LoadUserPermissions()

        InitData()

        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)

        XtraProgressControl1.Visible = False
        CenterControls()
        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        For i As Integer = 0 To Convert.ToInt32(GridView1.Columns.Count) - 1
            ' Each column's auto-filter row matches any cell containing the typed text, not only
            ' cells that start with it.
            GridView1.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Next
        ' The saved layout is restored after the filter conditions are set, and it is saved again
        ' in FormClosing.
        RestoreDevexpressLayout(Me, GridView1)

    End Sub
    Private Sub xFEC500010_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveDevexpressLayout(Me, GridView1)
    End Sub


    Private Sub bbtnNuevo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        ' After the new-operation flow returns, the selection is cleared and the data reloaded, so
        ' a newly created pending operation shows up in the grid.
        PerformMenuNuevaOperacionClick("", "")
        TempGridCheckMarksSelection.ClearSelection()
        InitData()
    End Sub

    Private Sub bbtnEditar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            ' Only the first checked row is edited; with nothing checked the click does nothing
            ' and shows no message.
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim NumDoc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                Dim dtSerie As New CLS_SerieBAL
                Dim cdataSerie = dtSerie.GetSeriesBySerie(Serie)

                Dim dtOperacion As New CLS_OperacionBAL
                Dim cdataOperacion = dtOperacion.GetOperacion(cdataSerie, NumDoc)

                ' The book editor opens only when the series has a positive BookId; otherwise the
                ' click ends without refreshing the grid.
                If cdataSerie.BookId > 0 Then
                    Dim FormEbook As New xEBC110014
                    FormEbook.BookId = cdataSerie.BookId
                    FormEbook.DocumentNumber = NumDoc
                    FormEbook.OnlyOneDocument = True
                    FormEbook.ShowDialog()
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub bbtnCFD_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        ' The form's re-entry flag, shared with the addenda button, keeps a second click during
        ' the batch's DoEvents from issuing the same documents again.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Try
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then


                Dim CfdAdapter As New CLS_OperacionBAL
                Dim cfdResult As Integer
                Dim failedCount As Integer = 0
                Dim numdoc As Integer
                Dim serie As String
                Dim cSerie As CLS_SerieInfo
                Dim cTipoComprobante As CLS_TipoComprobanteInfo
                Dim dtSerie As New CLS_SerieBAL
                Dim cdataSerie As CLS_SerieInfo
                Dim cdataOperacion As CLS_OperacionInfo
                Dim dtTipoComprobante As New CLS_TipoComprobanteBAL()

                Dim eConfiguracion As New CLS_GeneralConfigBAL
                Dim cConfiguracion As CLS_GeneralConfigInfo = eConfiguracion.LoadGeneralConfiguracion()
                Dim dfechaFactura As Date
                Dim dlgResult As DialogResult


                ' The general configuration decides whether the user picks the invoice date;
                ' otherwise the current time is used and the step counts as confirmed.
                If (cConfiguracion.MostrarFhaGenerarCFD) Then
                    Dim selDate As New xFEC520010
                    dlgResult = selDate.ShowDialog(Me)
                    dfechaFactura = selDate.SelectedDate
                    selDate.Dispose()
                Else
                    dlgResult = Windows.Forms.DialogResult.OK
                    dfechaFactura = Date.Now
                End If
                ' Cancelling the date dialog generates nothing, but the Finally block still resets
                ' the flag and the selection.
                If dlgResult = Windows.Forms.DialogResult.OK Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()

                    XtraProgressControl1.Reset()
                    ' The progress bar advances one step per checked row.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        numdoc = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
                        serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie")
                        cSerie = dtSerie.GetSeriesBySerie(serie)
                        ' The comprobante type comes from the series' OperationType, not from the
                        ' grid row.
                        cTipoComprobante = dtTipoComprobante.GetTipoComprobante(cSerie.OperationType)
                        cdataOperacion = CfdAdapter.GetOperacion(cSerie, numdoc)
                        ' Every document in the batch gets the same invoice date chosen above.
                        cdataOperacion.InvoiceDate = dfechaFactura
                        cdataOperacion.TipoComprobante = cTipoComprobante
                        'Se agrega la búsqueda y uso de una addenda.
                        Dim addenda = CLS_Addenda.SelectAddenda(cdataOperacion.Receptor.Rfc, CType(cdataOperacion.TipoComprobante.TipoOperacion, String), cdataOperacion.NumeroOrden)
                        ' A result above zero counts as success. The row view writes IsGenerated =
                        ' 1 into the dtOperationTable row, so the next LoadGridDataSource filters
                        ' it out without querying again. For example, with 5 rows checked and 2
                        ' returning 0, three rows disappear and the warning reports 2.
                        cfdResult = CfdAdapter.CreateCfdWithLorvavexLibrary(cdataOperacion, addenda)
                        If cfdResult > 0 Then
                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsGenerated") = 1
                        Else
                            failedCount += 1
                        End If
                        XtraProgressControl1.PerformStep()
                        ' DoEvents lets the progress bar repaint between documents, and it also
                        ' lets clicks through, which is why the flag above must stay False until
                        ' Finally.
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False
                    TempGridCheckMarksSelection.ClearSelection()
                    ' Rebinding only reapplies the filter to the in-memory table; there is no
                    ' database round trip as in InitData.
                    LoadGridDataSource()
                    ' This message appears once the loop ends and reports whether any cfdResult failed.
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
            MessageBox.Show(ex.Message)

        Finally
            ' Cleanup runs on success, on a cancelled date dialog and on an exception alike.
            bEnableEvents = True
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Sub

    Private Sub bbtnExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick
        ' Exports the grid's contents and opens the resulting file.
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub xFEC500010_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        CenterControls()
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        ' A click that arrives while another guarded action is running is ignored without a
        ' message.
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    ' Like the edit action, only the first checked row is used.
                    Dim NumeroDocumento As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                    Dim dtSerie As New CLS_SerieBAL
                    Dim cSerie As CLS_SerieInfo = dtSerie.GetSeriesBySerie(Serie)

                    Dim dtTipoComprobante As New CLS_TipoComprobanteBAL
                    Dim cTipoComprobante = dtTipoComprobante.GetTipoComprobante(cSerie.OperationType)

                    Dim CfdAdapter As New CLS_OperacionBAL
                    Dim cOperacion As CLS_OperacionInfo = CfdAdapter.GetOperacion(cSerie, NumeroDocumento)

                    cOperacion.TipoComprobante = cTipoComprobante

                    'Se agrega la búsqueda y uso de una addenda.
                    Dim addenda = CLS_Addenda.SelectAddenda(cOperacion.Receptor.Rfc, CType(cOperacion.TipoComprobante.TipoOperacion, String), cOperacion.NumeroOrden)
                    ' The edit form receives the operation with its comprobante type set, together
                    ' with whatever SelectAddenda returned for its receptor RFC, operation type
                    ' and order number.
                    CLS_Addenda.PerformAddendaEditForm(cOperacion, addenda)

                Else
                    MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' The selection is cleared and the cursor restored even if the lookup or the form
                ' fails.
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try

            Dim dtOperacion As New CLS_OperacionBAL
            Dim dtSerie As New CLS_SerieBAL
            Dim dtTipoComprobante As New CLS_TipoComprobanteBAL()

            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()

            XtraProgressControl1.Reset()
            ' The maximum is the checked count, yet only the first row is previewed and stepped
            ' once.
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim numdoc As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                Dim _cSerie As CLS_SerieInfo = dtSerie.GetSeriesBySerie(serie)
                Dim _cTipoComprobante As CLS_TipoComprobanteInfo = dtTipoComprobante.GetTipoComprobante(_cSerie.OperationType)
                Dim cOperacion = dtOperacion.GetOperacion(_cSerie, numdoc)
                ' Preview always stamps the current time, regardless of the date setting the CFD
                ' batch honors.
                cOperacion.InvoiceDate = Now

                cOperacion.TipoComprobante = _cTipoComprobante
                CLS_FacturaPreview.ShowPreviewSelector(cOperacion, _cSerie, _cTipoComprobante)
                XtraProgressControl1.PerformStep()
                Application.DoEvents()

            Else
                MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
            End If

            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnAutoFilter_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try
            ' Opens the grid's built-in find panel for searching across columns.
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        Process.Start("")
    End Sub

#End Region

#Region "Procedimientos/Funciones"

    Private Sub LoadUserPermissions()
        Try
            Dim dtPermission As New CLS_PermissionBAL
            ' Positions 0 to 4 map to new, edit, preview, addenda and CFD. If no permission set is
            ' returned, the buttons keep their designer-set state.
            FacturakPermissions = dtPermission.GetUserPermissionsOverFacturak()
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

    Private Sub InitData()
        Try


            Dim cSerie As CLS_SerieBAL
            Dim dtTipoComprobante As CLS_TipoComprobanteBAL
            Dim cOperacion As CLS_OperacionBAL
            Dim TipoComprobanteList As List(Of CLS_TipoComprobanteInfo)

            dtTipoComprobante = New CLS_TipoComprobanteBAL
            ' The combo receives only the descriptions, in the order the business layer returns
            ' them.
            TipoComprobanteList = dtTipoComprobante.GetTiposComprobante()

            'Llenamos las operaciones disponibles
            With cmbOperacionType.Properties.Items
                .BeginUpdate()
                .Clear()
                For Each _item As CLS_TipoComprobanteInfo In TipoComprobanteList
                    .Add(_item.Descripcion)
                Next
                .EndUpdate()
            End With

            cSerie = New CLS_SerieBAL

            Dim SeriesList As List(Of CLS_SerieInfo) = cSerie.GetSeries()

            Dim cSerieAux As CLS_SerieInfo
            For Each myserie As CLS_SerieInfo In SeriesList
                cSerieAux = cSerie.GetSerie(myserie.Id)
                ' This is 90% of LastFolio, rounded by CInt. For example, LastFolio 1000 gives
                ' 900, so when NextFolio is 901 the message says 100 folios remain.
                Dim ten As Integer = CInt(-(cSerieAux.LastFolio * 0.1) + cSerieAux.LastFolio)
                ' The check is an exact equality, so the warning appears only while the last used
                ' folio sits exactly on the 90% mark, not for every folio past it.
                If ten = cSerieAux.NextFolio - 1 Then
                    MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", cSerieAux.Serie.ToString.Trim, cSerieAux.LastFolio - ten), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Next
            cOperacion = New CLS_OperacionBAL
            ' Only this method replaces the table, so new data from the database appears only
            ' through InitData, on load and after new or edit.
            dtOperationTable = cOperacion.GetOperacionesPendientesTable("", Nothing)

            LoadGridDataSource()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    Private Sub LoadGridDataSource()
        Try
            ' The source is cleared before the new view is assigned, so the grid fully rebinds
            ' instead of keeping the old view.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dv As DataView = New DataView(dtOperationTable)
            ' Rows with isGenerated null or any value other than 1 stay visible, so both
            ' never-generated rows and rows from a fresh load are listed.
            dv.RowFilter = "(isGenerated<>1 or isGenerated is null)"
            GridControl1.DataSource = dv
            Application.DoEvents()

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try
    End Sub

    Private Sub CenterControls()
        ' The Double result of "/" is rounded when stored in the Integer Top and Left properties.
        ' For example, a client height of 600 and a control height of 100 give a Top of 250.
        XtraProgressControl1.Top = Me.ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = Me.ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub
#End Region

End Class
