' Drives a grid of recurring invoice templates ("facturas fijas") in which the user checks rows
' and then applies, searches, previews, exports or edits them from the ribbon. Applying copies
' each checked template into the book behind a chosen series, sets its scheduling fields and saves
' it, then reloads the grid through LoadData. The handlers share the bEnableEvents flag as a
' re-entry guard and CheckMarkGridSelection as the source of the checked rows. The description and
' replace handlers switch the ribbon into an edit mode and hand the work to popup controls through
' their Acept and Cancel events. LoadPeriodicidad supplies the ids 0 to 4 that the apply loop
' switches on when it works out the next date.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.PROCNASA.Forms.Generic
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Constants

Namespace Forms
Partial Public Class xFEC840111
    Inherits WinForms.eBookGeneralRibbonForm

#Region "Attributes"

#End Region

#Region "Public Events"

    ''' <summary>
    ''' Runs in a fixed order: check that rows are selected, confirm, load the series, let the user
    ''' pick one, make sure its book uses the same template as the fixed-invoice book, then process
    ''' each checked row. Each early exit shows a message, and the Finally block undoes the UI state
    ''' in every case.
    ''' </summary>
    Private Sub AplicarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick
        ' Clearing bEnableEvents stops this and the other guarded ribbon handlers from starting
        ' while this one runs. The Finally block sets it back, so an exception cannot leave the
        ' form locked.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If CheckMarkGridSelection IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                    If MessageBox.Show($"¿Confirma que desea aplicar los {CheckMarkGridSelection.SelectedCount} documentos seleccionados?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim serieBAL As New CLS_SerieBAL
                        ' When this returns Nothing or an empty list, no selector is shown and the
                        ' user is told to set up folios.
                        Dim seriesList As List(Of CLS_SerieInfo) = serieBAL.GetSeries()

                        If seriesList IsNot Nothing AndAlso seriesList.Count > 0 Then
                            Using xfrm As New xFrmSimpleLookUpSelector
                                With xfrm
                                    .Text = "Selección de serie"
                                    .StartPosition = FormStartPosition.CenterScreen
                                    .InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                    .LabelControl.Text = "Serie:"
                                    .LookUpEdit.Properties.DataSource = seriesList
                                    .LookUpEdit.Properties.DisplayMember = "Serie"
                                    ' Because ValueMember is "Id", the EditValue read after the
                                    ' dialog closes is the series Id and not the displayed series
                                    ' text. That is why it can be cast straight to Integer below.
                                    .LookUpEdit.Properties.ValueMember = "Id"
                                    .LookUpEdit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Serie"))

                                    If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                        If .LookUpEdit.EditValue IsNot Nothing Then
                                            Dim serie_id As Integer = CType(.LookUpEdit.EditValue, Integer)
                                            Dim serieInfo As CLS_SerieInfo = serieBAL.GetSerie(serie_id)
                                            Dim bookBAL As New CLS_Book
                                            Dim currentBookInfo As CLS_BookInfo = bookBAL.GetBook(serieInfo.BookId)
                                            Dim documentBookInfo As CLS_BookInfo = bookBAL.GetBook("eFact_FacturasFijas")
                                            ' Copying between books is allowed only when both
                                            ' share a TemplateId. Otherwise nothing is processed
                                            ' and the user is asked to pick another series.
                                            If currentBookInfo.TemplateId = documentBookInfo.TemplateId Then
                                                XtraProgressControl1.Visible = True
                                                XtraProgressControl1.BringToFront()
                                                XtraProgressControl1.Reset()
                                                ' Takes the checked rows up front, so the loop runs
                                                ' over a fixed list and its count also sets the
                                                ' progress bar's maximum.
                                                Dim selectedRows As New List(Of Object)
                                                For J = 0 To CheckMarkGridSelection.SelectedCount - 1
                                                    selectedRows.Add(CheckMarkGridSelection.GetSelectedRow(J))
                                                Next
                                                XtraProgressControl1.MaxValue = selectedRows.Count
                                                ' Lets the progress control repaint before the long
                                                ' loop starts, because the loop runs on the UI
                                                ' thread.
                                                Application.DoEvents()

                                                Dim countToApply As Integer = 0
                                                For I = 0 To selectedRows.Count - 1
                                                    SetProgramMessage($"Aplicando factura {I + 1} de {selectedRows.Count}...")
                                                    ' Builds a new document object for every row,
                                                    ' pointed at that row's num_doc, so header values
                                                    ' from one template never carry over to the next.
                                                    Dim document As New CLS_Book_Document(documentBookInfo)
                                                    document.SetNumDocto(CInt(selectedRows(I)("num_doc")))
                                                    Dim bal_facturas As New CLS_FacturasFijasBAL
                                                    ' A positive FolioPedido is stamped on every row
                                                    ' that has a Pedido column. Otherwise the branch
                                                    ' depends on Periodicidad: codes 0 (Mensual) and 2
                                                    ' (Unico) only show a notice, while any other code
                                                    ' asks, once per row, whether to generate a Pedido.
                                                    ' Answering no leaves Pedido as it was.
                                                    If FolioPedido > 0 AndAlso document.dtEnc.Columns.Contains("Pedido") Then
                                                        document.dtEnc.Rows(0)("Pedido") = FolioPedido
                                                    Else
                                                        If document.dtEnc.Rows(0)("Periodicidad").ToString <> "0" AndAlso document.dtEnc.Rows(0)("Periodicidad").ToString <> "2" Then
                                                            If MessageBox.Show("¿Confirma que desea general Pedido?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                                                document.dtEnc.Rows(0)("Pedido") = bal_facturas.GeneratePedido(CInt(selectedRows(I)("num_doc")))
                                                            End If
                                                        Else
                                                            MessageBox.Show("No aplicable a facturas con periodicidad Mensual o Unico", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        End If
                                                    End If
                                                    ' Records the source template's num_doc in the
                                                    ' header before validation and copying.
                                                    document.dtEnc.Rows(0)("IDFacturaFija") = selectedRows(I)("num_doc")
                                                    ' Rows that fail ValidateDocument are not copied or
                                                    ' saved and are not counted in countToApply, but the
                                                    ' progress bar still advances for them.
                                                    If ValidateDocument(document.dtEnc.Rows(0)) Then
                                                        ' The copy is made before UltimaEjecucion and
                                                        ' SiguienteFecha change below, so at copy time the
                                                        ' header still holds the old scheduling values.
                                                        document.CopyDocumentTo(currentBookInfo.Id)
                                                        document.dtEnc.Rows(0)("UltimaEjecucion") = Now
                                                        ' Falls back to the current time when the stored
                                                        ' next date is null or not a valid date, so the new
                                                        ' date is counted from today.
                                                        Dim _siguienteFecha As Date = Now
                                                        If Not IsDBNull(document.dtEnc.Rows(0)("SiguienteFecha")) AndAlso IsDate(document.dtEnc.Rows(0)("SiguienteFecha")) Then
                                                            _siguienteFecha = CDate(document.dtEnc.Rows(0)("SiguienteFecha"))
                                                        End If
                                                        ' Advances the schedule by the Periodicidad code: 0
                                                        ' adds one month, 1 one year, 3 three months and 4
                                                        ' six months, while 2 (Unico) clears the date. Any
                                                        ' other code leaves SiguienteFecha unchanged.
                                                        ' AddMonths clamps to the month's end, so a next
                                                        ' date on the 31st plus three months lands on the
                                                        ' 30th when the target month has 30 days.
                                                        Select Case document.dtEnc.Rows(0)("Periodicidad").ToString
                                                            Case "0"
                                                                document.dtEnc.Rows(0)("SiguienteFecha") = _siguienteFecha.AddMonths(1)
                                                            Case "1"
                                                                document.dtEnc.Rows(0)("SiguienteFecha") = _siguienteFecha.AddYears(1)
                                                            Case "2"
                                                                document.dtEnc.Rows(0)("SiguienteFecha") = DBNull.Value
                                                            Case "3"
                                                                document.dtEnc.Rows(0)("SiguienteFecha") = _siguienteFecha.AddMonths(3)
                                                            Case "4"
                                                                document.dtEnc.Rows(0)("SiguienteFecha") = _siguienteFecha.AddMonths(6)
                                                        End Select

                                                        ' Saves the template itself with the new Pedido,
                                                        ' IDFacturaFija, UltimaEjecucion and SiguienteFecha
                                                        ' values.
                                                        document.Save()
                                                        Dim dbCtrlRespuesta As New CLS_PreguntasRenovacionBAL
                                                        ' After a successful apply, removes the stored
                                                        ' survey answers for this template and blanks the
                                                        ' Respuesta cell of the grid row, so the grid
                                                        ' matches the deletion until LoadData runs.
                                                        dbCtrlRespuesta.DeleteEncuestaResp(CInt(selectedRows(I)("num_doc")))
                                                        Dim drview As DataRowView = TryCast(selectedRows(I), DataRowView)
                                                        drview("Respuesta") = ""
                                                        countToApply += 1
                                                    End If
                                                    XtraProgressControl1.PerformStep()
                                                    Application.DoEvents()
                                                Next
                                                ' Rebinds the grid from the database once every row
                                                ' has been processed, so it shows the updated dates.
                                                LoadData()
                                                MessageBox.Show($"Proceso terminado correctamente. {countToApply} documentos copiados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Else
                                                MessageBox.Show("Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                                            End If
                                        Else
                                            MessageBox.Show("No seleccionó ninguna serie.")
                                        End If
                                    End If
                                End With
                            End Using
                        Else
                            MessageBox.Show("No hay series para aplicar estos documentos. Favor de configurar folios.")
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar los documentos que desea aplicar.")
                End If
            Catch ex As Exception
                ' An exception stops the loop at the current row. Rows already saved stay saved,
                ' and the message does not say how many there were.
                MessageBox.Show($"AplicarBarButtonItem_ItemClick: {ex.Message}")
            Finally
                XtraProgressControl1.Visible = False
                ' The checks are cleared on every way out, including when the user cancelled at a
                ' prompt, so the next apply always needs a fresh selection.
                If CheckMarkGridSelection IsNot Nothing Then CheckMarkGridSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the grid's built-in find panel, guarded by bEnableEvents like the other ribbon
    ''' actions.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Habiltando el panel de búsqueda...")
                FacturasFijasBandedGridView.ShowFindPanel()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the banded view's print preview. The Finally block restores the guard even when the
    ''' preview fails.
    ''' </summary>
    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abiendo la vista preliminar...")
                FacturasFijasBandedGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Exports PrefacturasGridControl through CLS_Excel, which receives the control itself and not
    ''' the underlying table.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Exportando la hoja a excel...")
                CLS_Excel.ExportAndOpenExcelFile(PrefacturasGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles every group in the view, using the isExpanded field to remember the state. It swaps
    ''' image index 11 and 12 and the caption so the button shows the opposite action.
    ''' </summary>
    Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
        If Not isExpanded Then
            FacturasFijasBandedGridView.ExpandAllGroups()
            ExpandBarButtonItem.LargeImageIndex = 11
            ExpandBarButtonItem.Caption = "colapsar"
            isExpanded = True
        Else
            FacturasFijasBandedGridView.CollapseAllGroups()
            ExpandBarButtonItem.LargeImageIndex = 12
            ExpandBarButtonItem.Caption = "Expandir"
            isExpanded = False
        End If
    End Sub

    ''' <summary>
    ''' Switches into description-edit mode only when text is available and BarEditItem1 is still
    ''' hidden, so a second click while editing does nothing. It disables the grid so the selection
    ''' cannot change, shows the edit box, and builds a new CTRL_FacFija inside a popup whose Acept
    ''' and Cancel events go to AceptChanges and CancelChanges.
    ''' </summary>
    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            If PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                If BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                    ChangeDescriptionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    Dim bookBAL As New CLS_Book
                    Dim documentBookInfo As CLS_BookInfo = bookBAL.GetBook("eFact_FacturasFijas")
                    Dim CurrentDocument As New CLS_Book_Document(documentBookInfo)
                    Me.BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Me.PrefacturasGridControl.Enabled = False
                    Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 15
                    Me.ChangeDescriptionBarButtonItem.Caption = "Terminar"
                    Dim PopContainerControl As New DevExpress.XtraEditors.PopupContainerControl
                    Me.CTRL_FactFija = New CTRL_FacFija
                    Me.CTRL_FactFija.Dock = DockStyle.Fill
                    PopContainerControl.Size = New Size(370, 250)
                    PopContainerControl.Controls.Add(Me.CTRL_FactFija)
                    Me.RepositoryItemPopupContainerEdit3.PopupControl = PopContainerControl

                    AddHandler Me.CTRL_FactFija.Acept, AddressOf AceptChanges
                    AddHandler Me.CTRL_FactFija.Cancel, AddressOf CancelChanges

                    ' Joins the first detail line's Descripcion from each checked document. The
                    ' first one stands alone and each later one is added after a line break with a
                    ' "* " prefix, so descriptions A, B and C become "A", then "* B", then "* C"
                    ' on three lines.
                    For I = 0 To CheckMarkGridSelection.SelectedCount - 1
                        CurrentDocument.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(I)("num_doc")))
                        If BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(BarEditItem1.EditValue) Then
                            Me.BarEditItem1.EditValue = $"{CurrentDocument.dtDet.Rows(0)("Descripcion")}"
                        Else
                            Me.BarEditItem1.EditValue = $"{BarEditItem1.EditValue}{vbCrLf}* {CurrentDocument.dtDet.Rows(0)("Descripcion")}"
                        End If
                    Next

                    ' Keeps the combined text as DbDescriptiontext and gives it to the popup as
                    ' the old text, so the edited value can be compared with the original.
                    DbDescriptiontext = BarEditItem1.EditValue
                    CTRL_FactFija.SetOldText(DbDescriptiontext)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            ' Closes a wait form if one is showing, whether or not edit mode was entered.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same edit-mode pattern as the description handler. It shows ReplaceBarEditItem
    ''' only when it is hidden, disables the grid, and puts a CTRL_ReemplazarTexto in a popup with
    ''' its events wired to Replacetext and CancelReplaceTetx. The control is given
    ''' CheckMarkGridSelection, so it works on the currently checked rows.
    ''' </summary>
    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            If PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                If ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                    RemplaseBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    Dim bookBAL As New CLS_Book
                    Dim documentBookInfo As CLS_BookInfo = bookBAL.GetBook("eFact_FacturasFijas")
                    Dim CurrentDocument As New CLS_Book_Document(documentBookInfo)
                    Me.ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Me.PrefacturasGridControl.Enabled = False
                    Me.RemplaseBarButtonItem.LargeImageIndex = 15
                    Me.RemplaseBarButtonItem.Caption = "Terminar"
                    Dim PopContainerControl As New DevExpress.XtraEditors.PopupContainerControl
                    Me.CTRL_Replacetext = New CTRL_ReemplazarTexto
                    Me.CTRL_Replacetext.Dock = DockStyle.Fill
                    PopContainerControl.Size = New Size(300, 150)
                    PopContainerControl.Controls.Add(Me.CTRL_Replacetext)
                    Me.RepositoryItemPopupContainerEdit4.PopupControl = PopContainerControl

                    AddHandler Me.CTRL_Replacetext.Acept, AddressOf Replacetext
                    AddHandler Me.CTRL_Replacetext.Cancel, AddressOf CancelReplaceTetx
                    Me.CTRL_Replacetext.GridChekMarkSelection = CheckMarkGridSelection
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Replaces BookDataset with a new one on each call and binds its header table to the grid. The
    ''' list is filtered to the RFC field when it is set and unfiltered otherwise.
    ''' </summary>
    Private Sub LoadData()
        SetProgramMessage("Cargando las prefacturas fijas actuales...")
        BookDataset = New CLS_BookDataset("eFact_FacturasFijas", "")
        Dim documentBAL As New CLS_FacturasFijasBAL
        If RFC IsNot Nothing AndAlso Not String.IsNullOrEmpty(RFC) Then
            Dim BookDbViewName As String = New CLS_Book().GetBook("eFact_FacturasFijas").HeaderTableName
            ' Builds the filter as SQL text on the book's header table name. Single quotes in the
            ' RFC are doubled, so a value containing O'R becomes O''R inside the quoted literal.
            BookDataset.HeaderTable = documentBAL.GetFacturasFijas($"{BookDbViewName}.RFC ='{RFC.Replace("'", "''")}'")
        Else
            BookDataset.HeaderTable = documentBAL.GetFacturasFijas(Nothing)
        End If

        PrefacturasGridControl.DataSource = BookDataset.HeaderTable
        PrefacturasGridControl.RefreshDataSource()
        ' Best-fits the columns first, then turns off auto width so those widths stay and the grid
        ' can scroll sideways. It then fixes the notes column at 600 pixels.
        FacturasFijasBandedGridView.BestFitColumns()
        FacturasFijasBandedGridView.OptionsView.ColumnAutoWidth = False
        NotasGridColumn.Width = 600
    End Sub

    ''' <summary>
    ''' Builds the Periodicidad lookup in memory. Its ids 0 to 4 are the same codes the apply loop
    ''' and the Pedido prompt compare as strings, so any change here must be matched there.
    ''' </summary>
    Private Sub LoadPeriodicidad()
        SetProgramMessage("Se carga la tabla de periodicidad...")
        Dim periodicidadTable As New DataTable("Periodicidad")
        periodicidadTable.Columns.Add("Id", GetType(Integer))
        periodicidadTable.Columns.Add("Nombre", GetType(String))
        Dim drPeriodicidad As DataRow

        drPeriodicidad = periodicidadTable.NewRow
        drPeriodicidad(0) = 0
        drPeriodicidad(1) = "Mensual"
        periodicidadTable.Rows.Add(drPeriodicidad)

        drPeriodicidad = periodicidadTable.NewRow
        drPeriodicidad(0) = 1
        drPeriodicidad(1) = "Anual"
        periodicidadTable.Rows.Add(drPeriodicidad)

        drPeriodicidad = periodicidadTable.NewRow
        drPeriodicidad(0) = 2
        drPeriodicidad(1) = "Unico"
        periodicidadTable.Rows.Add(drPeriodicidad)

        drPeriodicidad = periodicidadTable.NewRow
        drPeriodicidad(0) = 3
        drPeriodicidad(1) = "Trimestral"
        periodicidadTable.Rows.Add(drPeriodicidad)

        drPeriodicidad = periodicidadTable.NewRow
        drPeriodicidad(0) = 4
        drPeriodicidad(1) = "Semestral"
        periodicidadTable.Rows.Add(drPeriodicidad)


        PeriodicidadRepositoryItemLookUpEdit.DataSource = periodicidadTable
        PeriodicidadRepositoryItemLookUpEdit.DisplayMember = "Nombre"
        PeriodicidadRepositoryItemLookUpEdit.ValueMember = "Id"
    End Sub

#End Region

End Class
End Namespace
