' Backs the fixed-invoice form with its actions: checking whether a fixed invoice may be applied
' now, loading the grid by a next-date range, rewriting or replacing descriptions on check-marked
' rows, loading permissions, adding notes, previewing a voucher, changing status and sending
' email. Check-marked rows come from CheckMarkGridSelection, while single-row actions fall back to
' the focused row of FacturasFijasBandedGridView. Every database action resolves the
' "eFact_FacturasFijas" book first to get its header table, id or template. Handlers that alter
' data call LoadData afterwards to refresh the grid, and several reset the shared bEnableEvents
' flag and the wait cursor in their Finally blocks.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports LORVAVEX.PROCNASA.Forms.Generic
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Classes
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.FEC840111
Imports LORVAVEX.MINETRA.Logic
Imports LORVAVEX.MINETRA.WinForms.CFDFramework
Imports LORVAVEX.MINETRA.CoreFoundation.DataServices
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.Initializer
Imports LORVAVEX.MINETRA.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraCharts.Designer.Native

Namespace Forms
Partial Public Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Returns True when the row's periodicity lets it be applied in the current month or year.
    ''' Otherwise it shows a message naming num_doc and returns False at the first failing check. A
    ''' null or non-date SiguienteFecha or UltimaEjecucion skips that check. A Nothing row reaches
    ''' no Return, so it yields the Boolean default of False.
    ''' </summary>
    Private Function ValidateDocument(Row As DataRow) As Boolean
        If Row IsNot Nothing Then
            'Validar cada Periodicidad --------------------------------------------------------------------------------------------------------------
            Select Case Row("Periodicidad").ToString
                Case "0"
                    'Mensual 
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim dt As Date = CDate(Row("SiguienteFecha"))
                        ' Blocks only when the next date falls in a later month of this year or in
                        ' any later year. For example, in month 6, a next date in month 7 blocks,
                        ' while one in month 6 or earlier passes.
                        If dt.Year > Now.Year OrElse (dt.Year = Now.Year AndAlso dt.Month > Now.Month) Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} es hasta el siguiente mes.")
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        Dim dt As Date = CDate(Row("UltimaEjecucion"))
                        ' A last run in the same calendar month and year blocks a second monthly
                        ' application. A run in the same month of an earlier year does not block.
                        If dt.Year = Now.Year AndAlso dt.Month = Now.Month Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo mes.")
                            Return False
                        End If
                    End If

                Case "1" 'Anual
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim dt As Date = CDate(Row("SiguienteFecha"))
                        ' The annual case compares years only, so any next date within the current
                        ' year passes, whatever its month.
                        If dt.Year > Now.Year Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} es hasta el siguiente año.")
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        Dim dt As Date = CDate(Row("UltimaEjecucion"))
                        ' One run anywhere in the current year is enough to block another annual
                        ' application.
                        If dt.Year = Now.Year Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo año.")
                            Return False
                        End If
                    End If
                Case "2" 'Unica
                    ' For a one-time document, any valid last-run date blocks it, whatever its
                    ' value. SiguienteFecha is not consulted.
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        MessageBox.Show($"El documento {Row("num_doc")} ya fue aplicado.")
                        Return False
                    End If
                Case "3" 'Trimestral
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim dt As Date = CDate(Row("SiguienteFecha"))
                        ' The quarterly and semiannual cases use the same month-level tests as the
                        ' monthly case and differ only in their messages.
                        If dt.Year > Now.Year OrElse (dt.Year = Now.Year AndAlso dt.Month > Now.Month) Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} en en tres meses.")
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        Dim dt As Date = CDate(Row("UltimaEjecucion"))
                        If dt.Year = Now.Year AndAlso dt.Month = Now.Month Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo mes.")
                            Return False
                        End If
                    End If

                Case "4"  'Semestral
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim dt As Date = CDate(Row("SiguienteFecha"))
                        If dt.Year > Now.Year OrElse (dt.Year = Now.Year AndAlso dt.Month > Now.Month) Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} en en seis meses.")
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        Dim dt As Date = CDate(Row("UltimaEjecucion"))
                        If dt.Year = Now.Year AndAlso dt.Month = Now.Month Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo mes.")
                            Return False
                        End If
                    End If
                ' An unrecognized periodicity code skips every check and falls through to return
                ' True.
                Case Else
                    'Factura Irregular
            End Select
            Return True
        Else
            'Factura irregular
        End If
    End Function

    ''' <summary>
    ''' Reloads the header table from the fixed-invoice book, filtered on SiguienteFecha between the
    ''' two ribbon dates, and rebinds the grid. It does nothing unless both dates are set. Any
    ''' failure is rethrown as a new exception that carries only the original message.
    ''' </summary>
    Private Sub FilterGrid()
        Try
            ' The invariant culture and the yyyyMMdd pattern give eight digits in year-month-day
            ' order, which SQL Server casts to datetime the same way under any language setting.
            Dim dtIni As String = If(InitialDateBarEditItem.EditValue Is Nothing, String.Empty, CDate(InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))
            Dim dtFin As String = If(FinalDateBarEditItem.EditValue Is Nothing, String.Empty, CDate(FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))
            If InitialDateBarEditItem.EditValue IsNot Nothing AndAlso FinalDateBarEditItem.EditValue IsNot Nothing Then
                Dim bll As New CLS_FacturasFijasBAL
                Dim book As New CLS_Book
                ' The header table name comes from the book definition, so the filter's column
                ' prefix follows whatever table the book points to.
                Dim bInfo As CLS_BookInfo = book.GetBook("eFact_FacturasFijas")
                Dim sTable As String = bInfo.HeaderTableName
                ' Both bounds are inclusive days: anything before the day after the final date
                ' is in range. Single quotes are doubled so each value stays one SQL literal.
                BookDataset.HeaderTable = bll.GetFacturasFijas($"{sTable}.SiguienteFecha >= cast('{dtIni.Replace("'", "''")}' as datetime) and {sTable}.SiguienteFecha < dateadd(day, 1, cast('{dtFin.Replace("'", "''")}' as datetime))")
                ' The new table is stored in BookDataset before binding, so other code that reads
                ' BookDataset.HeaderTable sees the filtered rows.
                PrefacturasGridControl.DataSource = BookDataset.HeaderTable
                PrefacturasGridControl.RefreshDataSource()
                FacturasFijasBandedGridView.BestFitColumns()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Writes the text from CTRL_FactFija into Descripcion on every check-marked document, after
    ''' the user confirms. Each document is loaded into a single reused book document and saved one
    ''' at a time.
    ''' </summary>
    Private Sub AceptChanges()
        ' The control's configuration must be valid before anything runs. Otherwise only the "set
        ' a text" message appears.
        If CTRL_FactFija.ConfigurationIsValid Then

            ' An empty or whitespace editor value skips the whole update, including the reset and
            ' the popup close below.
            If Not String.IsNullOrWhiteSpace(CStr(BarEditItem1.EditValue)) Then
                If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SplashScreenManager1.ShowWaitForm()
                    Try
                    SplashScreenManager1.SetWaitFormCaption("Esperando conexion")
                    SplashScreenManager1.SetWaitFormDescription("Cambiando descripciones...")

                    Dim book As New CLS_Book
                    ' The same document object serves the whole loop. SetNumDocto switches it to
                    ' each selected num_doc before its detail row is edited and saved.
                    Dim BookDoc As New CLS_Book_Document(book.GetBook("eFact_FacturasFijas"))
                    ' The control's new text replaces the editor value once, before the loop, so
                    ' every selected document receives the same description.
                    BarEditItem1.EditValue = CTRL_FactFija.getNewtext
                    For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                        SplashScreenManager1.SetWaitFormCaption($"Modificando {i + 1} de {CheckMarkGridSelection.SelectedCount}")
                        ' DoEvents lets the wait form repaint its "n of m" caption between saves.
                        ' For example, with 3 rows checked it shows 1 of 3, then 2 of 3, then 3 of
                        ' 3.
                        Application.DoEvents()
                        BookDoc.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))
                        ' Only the first detail row of each document gets the new description.
                        BookDoc.dtDet.Rows(0)("Descripcion") = BarEditItem1.EditValue
                        BookDoc.Save()
                    Next
                    Finally
                        SplashScreenManager1.CloseWaitForm()
                    End Try
                End If
                ' Resets the description UI whether the user answered Yes or No. The Finally above
                ' has already closed the wait form.
                CancelChanges()
            End If
            'PopupBox to Close
            CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
        Else
            MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
        End If
    End Sub

    ''' <summary>
    ''' Puts the description-editing ribbon back in its idle state. It hides the editor, re-enables
    ''' the grid, restores the button caption and clears both the editor value and
    ''' DbDescriptiontext.
    ''' </summary>
    Private Sub CancelChanges()
        BarEditItem1.EditValue = String.Empty
        ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Always
        'PopupBox to Close
        CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
        BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        PrefacturasGridControl.Enabled = True
        ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"
        BarEditItem1.EditValue = Nothing
        DbDescriptiontext = String.Empty
    End Sub

    ''' <summary>
    ''' Ends a replace operation. The success message depends only on CTRL_Replacetext.itSaveInfo
    ''' being False, and the replace UI is reset in every case.
    ''' </summary>
    Private Sub Replacetext()
        If CTRL_Replacetext.itSaveInfo = False Then
            MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CancelReplaceTetx()
    End Sub

    ''' <summary>
    ''' Resets the replace-text ribbon and control. The popup is closed only when its owner editor
    ''' exists, so this can run before the popup has ever been opened.
    ''' </summary>
    Private Sub CancelReplaceTetx()
        CTRL_Replacetext.CleanControls()
        ReplaceBarEditItem.Visibility = BarItemVisibility.Never
        RemplaseBarButtonItem.Visibility = BarItemVisibility.Always
        PrefacturasGridControl.Enabled = True
        RemplaseBarButtonItem.LargeImageIndex = 16
        RemplaseBarButtonItem.Caption = "Reemplazar texto"
        ReplaceBarEditItem.EditValue = Nothing
        If Not RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit Is Nothing Then
            CType(RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
        End If
    End Sub

    ''' <summary>
    ''' Applies permission entries 20 and 24 from the Facturak permission set. Entry 20 sets whether
    ''' delete is enabled. When entry 24 is True, the periodicity and both date columns become
    ''' editable. Nothing here sets those columns back to read-only. Errors are shown rather than
    ''' thrown.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim bll As New CLS_PermissionBAL
            Dim Permisos As CLS_PERMISOS = bll.GetUserPermissionsOverFacturak()
            If Permisos IsNot Nothing Then
                EliminarBarButtonItem.Enabled = Permisos(20)
                If Permisos(24) = True Then
                    PeriodicidadGridColumn.OptionsColumn.ReadOnly = False
                    SiguienteFechaGridColumn.OptionsColumn.ReadOnly = False
                    UltimaEjecucionGridColumn.OptionsColumn.ReadOnly = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"LoadUserPermissions: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the notes dialog for the focused row. On OK it saves the note against that num_doc,
    ''' drops the dialog and reloads the grid.
    ''' </summary>
    Private Sub NotasBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NotasBarButtonItem.ItemClick
        Try

            If PrefacturasGridControl.DataSource Is Nothing Then Exit Sub
            If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex < 0 Then Exit Sub
            SetProgramMessage("Ejecutando el formulario para agregar una nota...")
            ' IIf evaluates both branches. The trimmed text is implicitly converted to Integer,
            ' and a blank NUM_DOC becomes 0.
            Dim NumDoc As Integer = IIf(FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim = "", 0, FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim)
            ' An existing dialog is kept and shown again unless its last result was Cancel. A
            ' cancelled dialog is replaced by a fresh one built for this row.
            If frmNotes Is Nothing OrElse frmNotes.DialogResult = Windows.Forms.DialogResult.Cancel Then
                frmNotes = New xEBN180021(TableName, NumDoc)
            End If
            frmNotes.ShowDialog(Me)

            If Not frmNotes Is Nothing Then
                If frmNotes.DialogResult = Windows.Forms.DialogResult.OK Then
                    Cursor = Cursors.WaitCursor
                    frmNotes.Num_Doc = NumDoc
                    frmNotes.SaveNote()
                    ' Clearing the reference after a save makes the next click build a new dialog
                    ' for whichever row is focused then.
                    frmNotes = Nothing
                    LoadData()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"NotasBarButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            ' Resets the shared event flag after every run, including the early Exit Sub returns,
            ' because Finally runs on those too.
            bEnableEvents = True
        End Try

    End Sub

    ''' <summary>
    ''' Previews the voucher for one fixed invoice. It uses the single check-marked row if there is
    ''' one, otherwise the focused row. The user must pick a series whose book shares the
    ''' fixed-invoice book's template.
    ''' </summary>
    Private Sub VisualizarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VisualizarBarButtonItem.ItemClick
        Try
            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            ' The progress control is shown with a maximum of 1 and hidden in Finally, even when
            ' an Exit Sub leaves early.
            XtraProgressControl1.MaxValue = 1
            Application.DoEvents()
            If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex >= 0 Then

                ' The preview uses the one check-marked row, or the focused row when none is
                ' checked, so more than one check-marked row is refused rather than picking one.
                If CheckMarkGridSelection.SelectedCount > 1 Then
                    MessageBox.Show($"Se ha seleccionado más de una Factura para visualiza,{vbCrLf}Debe seleccionar únicamente una factura a visualizar.{vbCrLf}No se realizará ninguna acción.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


                Dim bllOperation As New CLS_OperacionBAL
                Dim bllTipoComp As New CLS_TipoComprobanteBAL
                Dim bllSerie = New CLS_SerieBAL
                Dim ltsSerie As List(Of CLS_SerieInfo) = bllSerie.GetSeries()

                ' With no series available, nothing is shown and the handler ends quietly.
                If Not ltsSerie Is Nothing AndAlso ltsSerie.Count > 0 Then
                    Using frmSerieSelector As New xFrmSimpleLookUpSelector()
                        frmSerieSelector.InstructionsLabelControl.Text = "Seleccione una serie, para visualizar el comprobante."
                        frmSerieSelector.LabelControl.Text = "Serie:"
                        frmSerieSelector.LookUpEdit.Properties.DataSource = ltsSerie
                        frmSerieSelector.LookUpEdit.Properties.DisplayMember = "Serie"
                        frmSerieSelector.LookUpEdit.Properties.ValueMember = "Id"
                        frmSerieSelector.LookUpEdit.Properties.Columns.Add(New LookUpColumnInfo("Serie"))
                        If frmSerieSelector.ShowDialog(Me) = DialogResult.OK Then
                            If Not frmSerieSelector.LookUpEdit.EditValue Is Nothing Then

                                Dim serieId As Integer = CInt(frmSerieSelector.LookUpEdit.EditValue)
                                Dim serie_objeto = bllSerie.GetSerie(serieId)

                                Dim bllbook As New CLS_Book
                                Dim bookInfoSerie As CLS_BookInfo = bllbook.GetBook(serie_objeto.BookId)

                                'Obtenemos el book de las facturas Fijas
                                Dim bookInfo As CLS_BookInfo = bllbook.GetBook("eFact_FacturasFijas")

                                ' The series is accepted only when its book uses the same template
                                ' as the fixed-invoice book. Otherwise the user is told to choose
                                ' another series.
                                If bookInfoSerie.TemplateId = bookInfo.TemplateId Then


                                    Dim sHeaderTable As String = bookInfo.HeaderTableName 'obtenemos el nombre de la tabla cabecero
                                    Dim bookId As Integer = bookInfo.Id 'obtenemos el bookID


                                    Dim numdoc As Integer = IIf(FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim = "", 0, FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim)
                                    ' A single check-marked row overrides the focused row's
                                    ' NUM_DOC.
                                    If CheckMarkGridSelection.SelectedCount = 1 Then numdoc = CInt(CheckMarkGridSelection.GetSelectedRow(0)("num_doc"))
                                    ' The loaded series object is pointed at the fixed-invoice
                                    ' book id before it is passed to GetOperacion along with that
                                    ' book's document number.
                                    serie_objeto.BookId = bookId

                                    Dim Objeto_TipoComprobante As CLS_TipoComprobanteInfo = bllTipoComp.GetTipoComprobante(serie_objeto.OperationType)
                                    Dim Objeto_Operacion As CLS_OperacionInfo = bllOperation.GetOperacion(serie_objeto, numdoc)
                                    ' The operation's invoice date is set to the current moment
                                    ' before the preview selector opens.
                                    Objeto_Operacion.InvoiceDate = Now
                                    Objeto_Operacion.TipoComprobante = Objeto_TipoComprobante
                                    Objeto_Operacion.Serie = serie_objeto
                                    CLS_FacturaPreview.ShowPreviewSelector(Objeto_Operacion, serie_objeto, Objeto_TipoComprobante)

                                Else
                                    MessageBox.Show($"Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                                    Exit Sub
                                End If

                            End If
                        End If
                    End Using
                End If

            Else
                MessageBox.Show($"Debe seleccionar una pre-factura para visualizar.")
            End If
        Catch ex As Exception
            MessageBox.Show($"VisualizarBarButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
            XtraProgressControl1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Joins the NUM_DOC values of all check-marked rows into one comma-separated string. It passes
    ''' that string and the fixed-invoice book id to the status dialog, then reloads the grid.
    ''' </summary>
    Private Sub EstatusBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EstatusBarButtonItem.ItemClick
        Try
            If CheckMarkGridSelection.SelectedCount > 0 Then
                Dim sNumDoc As String = String.Empty
                Dim book As New CLS_Book
                Dim BookId As Integer = book.GetId("eFact_FacturasFijas")
                For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                    ' The first value is added bare and each later one with a leading comma. For
                    ' example, rows 12, 15 and 20 give "12,15,20".
                    sNumDoc &= IIf(String.IsNullOrEmpty(sNumDoc), TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView)("NUM_DOC"), $",{TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView)("NUM_DOC")}")
                Next
                If Not String.IsNullOrEmpty(sNumDoc) Then
                    Dim frml As frmGrabaCampo
                    frml = New frmGrabaCampo()
                    frml.IdFactura = sNumDoc
                    frml.IDFacturaFija = BookId
                    frml.ShowDialog()
                    frml.Close()
                    frml.Dispose()
                    ' The reload and success message follow the dialog however it was closed,
                    ' since its result is not checked.
                    LoadData()
                    MessageBox.Show("Estatus actualizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Debe seleccionar al menos un registro.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")
        Finally
            ' The check marks are cleared after every run, including errors and the no-selection
            ' message.
            CheckMarkGridSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Sends email through SendEmail with False. Errors are shown rather than thrown.
    ''' </summary>
    Private Sub CustomServiceBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CustomServiceBarButtonItem.ItemClick
        ' The flag works as a guard against re-entry. While it is False, further clicks do
        ' nothing, and this handler does not set it back to True itself.
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SendEmail(False)
            Catch ex As Exception
                MessageBox.Show($"CustomServiceBarButtonItem_ItemClick: {ex.Message}")
            End Try


        End If
    End Sub

End Class
End Namespace
