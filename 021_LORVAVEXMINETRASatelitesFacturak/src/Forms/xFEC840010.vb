' Lists the recurring invoice documents kept in the book named eFact_FacturasFijas in a banded
' grid. The user can add, edit and delete them, filter them by next-application date, and apply
' the checked ones into a chosen series' book. LoadData and FilterGrid both replace the shared
' BookDataset and rebind the grid to its HeaderTable, and the save handler writes that same
' dataset back, so a reload or filter drops the previous dataset's unsaved edits from the form.
' Applying copies each checked document, then stamps its last run and moves its next date by the
' periodicity code that LoadPeriodicidad names and ValidateDocument checks. Handlers that change
' data clear bEnableEvents while they run and set it again in Finally, so a second click in the
' meantime is ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Imports DevExpress.Utils.Menu
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Helpers
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.Utils.Drawing.Helpers
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.Forms.Generic
Imports DevExpress.XtraEditors.Controls


Namespace Forms
Public Class xFEC840010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    'Manager
    Private BookDataset As MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

    ''' <summary>
    ''' Check-box selection over the banded view, created in the Load handler only after series
    ''' exist and data has loaded; otherwise it stays Nothing, which the apply handler tests for.
    ''' Its checked rows drive apply, change description and replace text.
    ''' </summary>
    Private CheckMarkGridSelection As GridBandedCheckMarksSelection

    ''' <summary>
    ''' Grid layout file in the process's current directory; it is restored on load and rewritten on
    ''' closing, so column changes persist between sessions.
    ''' </summary>
    Dim LayoutPath As String = $"{System.Environment.CurrentDirectory}\{ "eFact_Fijas.xml"}"
    ''' <summary>
    ''' Template id for the document editor; 0 means none is passed, and the Load handler sets it
    ''' from the general configuration.
    ''' </summary>
    Dim Viewid As Integer = 0
    ''' <summary>
    ''' Joined description text captured when description editing starts and handed to the popup
    ''' control as its old text; CancelChanges empties it.
    ''' </summary>
    Private DbDescriptiontext As String = String.Empty
    Private CTRL_FactFija As CTRL_FacFija
    Private CTRL_Replacetext As CTRL_ReemplazarTexto
    ''' <summary>
    ''' Tracks the expand button's state; the literal 0 converts to False, so the first click
    ''' expands.
    ''' </summary>
    Private isExpanded As Boolean = 0

    ''' <summary>
    ''' Handles both date editors, so changing either end re-runs the filter. FilterGrid does
    ''' nothing until both have a value, and its errors are shown here as an information box instead
    ''' of leaving the event.
    ''' </summary>
    Private Sub InitialDateBarEditItem_EditValueChanged(sender As Object, e As System.EventArgs) Handles InitialDateBarEditItem.EditValueChanged, FinalDateBarEditItem.EditValueChanged

        Me.Cursor = Cursors.WaitCursor

        Try

            FilterGrid()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub AllBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AllBarButtonItem.ItemClick
        ' Reloads the whole book through LoadData, replacing any date-filtered dataset set by
        ' FilterGrid.
        LoadData()
    End Sub

    Private Sub xFEC840010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saving on every close keeps the user's column order, widths and grouping for the next
        ' Load.
        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
    End Sub


    Private Sub xFEC840010_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' bStart makes the setup run once even if Load fires again; bEnableEvents blocks the other
        ' handlers while setup runs and is restored in Finally.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.UserNameBarStaticItem.Caption = ""

                Try
                    ' The form is shown before the layout and data load, and the DoEvents call
                    ' above lets the wait cursor and captions paint first.
                    Me.Show()
                    Me.Size = New System.Drawing.Size(790, 580)

                    ' On first run there is no file, so the designer layout is saved as the
                    ' baseline that later sessions restore.
                    If System.IO.File.Exists(LayoutPath) Then
                        FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
                    Else
                        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
                    End If

                    ' Without at least one series nothing else loads and the check-box selection
                    ' is never created, since applying documents needs a target series.
                    Dim series As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries()
                    If series IsNot Nothing AndAlso series.Count > 0 Then
                        Dim ff_bal As CLS_FacturasFijasBAL = New CLS_FacturasFijasBAL()
                        Me.SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                        ' Runs before LoadData, which opens the same book by name; its status text
                        ' says it checks that the book exists.
                        ff_bal.VerifyFacturasFijas()
                        LoadPeriodicidad()
                        LoadData()

                        ' Created after LoadData, so the view it wraps already shows the book's
                        ' rows.
                        CheckMarkGridSelection = New GridBandedCheckMarksSelection(FacturasFijasBandedGridView)

                        ' Reads the general configuration through the system connection string to
                        ' get the template used for this book's documents in the editor.
                        Dim cnfg As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL() With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.LoadGeneralConfiguracion()

                        ' A value of 0 or less leaves the editor's own template, because the New
                        ' and Edit handlers set TemplateId only when Viewid is above 0.
                        Viewid = cnfg.IdVistaFacturasFijas
                    Else
                        MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
                    End If

                Catch ex As Exception
                    MessageBox.Show($"xFEC840010_Load: {ex.Message}")
                Finally
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If

    End Sub

    Private Sub NuevaBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NuevaBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Abriendo el formulario de captura de documentos...")
                Dim book_id As Integer
                ' The editor gets the fixed-invoice book's id. The grid reloads only when the
                ' dialog returns OK, so a cancelled capture leaves the current rows and filter in
                ' place.
                book_id = New CLS_Book().GetId("eFact_FacturasFijas")
                Using frm = New MINETRA.WinForms.eBook.xEBC110014 With {.BookId = book_id, .OnlyOneDocument = True}
                    frm.WindowState = FormWindowState.Maximized
                    If Viewid > 0 Then
                        frm.TemplateId = Viewid
                    End If
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.LoadData()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show($"NuevaBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' With no focused row the click does nothing. Otherwise the focused row's Id
                ' column is read as the document number, and the editor opens on that document,
                ' reloading the grid only on OK.
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim doc_num As Integer
                    doc_num = CType(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn), Integer)
                    Dim book_id As Integer
                    book_id = New CLS_Book().GetId("eFact_FacturasFijas")
                    Using frm = New MINETRA.WinForms.eBook.xEBC110014 With {.BookId = book_id, .OnlyOneDocument = True, .DocumentNumber = doc_num}
                        If Viewid > 0 Then
                            frm.TemplateId = Viewid
                        End If
                        frm.WindowState = FormWindowState.Maximized

                        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                    End Using

                End If
            Catch ex As Exception
                MessageBox.Show($"EditarBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub EliminarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim doc_num As Integer
                    doc_num = CType(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn), Integer)
                    ' Nothing is deleted unless the user answers Yes. The document is then loaded
                    ' by number into a CLS_Book_Document for the book and deleted, and LoadData
                    ' rebuilds the grid so the removed row disappears.
                    If MessageBox.Show($"Confirma que desea eliminar el documento {doc_num}?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Me.SetProgramMessage("Buscando documento seleccionado...")
                        Dim book As CLS_BookInfo = New CLS_Book().GetBook("eFact_FacturasFijas")
                        Dim doc As CLS_Book_Document = New CLS_Book_Document(book)
                        doc.SetNumDocto(doc_num)
                        Me.SetProgramMessage("Borramos el documento...")
                        doc.Delete()
                        MessageBox.Show("Documento borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        LoadData()
                    End If

                End If
            Catch ex As Exception
                MessageBox.Show($"EliminarBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Moving focus to the ribbon ends any open grid cell editor, so its pending value
                ' is in HeaderTable before Update writes the dataset.
                Me.RibbonControl.Focus()
                Me.BookDataset.Update()

                ' The save has already happened; the question only decides whether the form
                ' closes, which also triggers the layout save in FormClosing.
                If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub AplicarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Both a created selection and at least one checked row are required; otherwise
                ' the user is told to check documents.
                If CheckMarkGridSelection IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                    If MessageBox.Show($"¿Confirma que desea aplicar los {CheckMarkGridSelection.SelectedCount} documentos seleccionados?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim bal As CLS_SerieBAL = New CLS_SerieBAL()
                        Dim series As List(Of CLS_SerieInfo) = bal.GetSeries()

                        If series IsNot Nothing AndAlso series.Count > 0 Then
                            ' The lookup lists each series by its Serie text and returns its Id,
                            ' which GetSerie resolves to the series and its target book.
                            Using frm As xFrmSimpleLookUpSelector = New xFrmSimpleLookUpSelector()
                                frm.InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                frm.LabelControl.Text = "Serie:"

                                frm.LookUpEdit.Properties.DataSource = series
                                frm.LookUpEdit.Properties.DisplayMember = "Serie"
                                frm.LookUpEdit.Properties.ValueMember = "Id"
                                frm.LookUpEdit.Properties.Columns.Add(New LookUpColumnInfo("Serie"))

                                If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                    If frm.LookUpEdit.EditValue IsNot Nothing Then
                                        Dim serieid As Integer = CInt(frm.LookUpEdit.EditValue)
                                        Dim serieinfo As CLS_SerieInfo = bal.GetSerie(serieid)
                                        Dim bbal As CLS_Book = New CLS_Book()
                                        Dim book_Origen As CLS_BookInfo = bbal.GetBook(serieinfo.BookId)
                                        Dim book_properties As CLS_BookInfo = bbal.GetBook("eFact_FacturasFijas")

                                        ' CopyDocumentTo writes into the target book, so both
                                        ' books must use the same template; a mismatch stops
                                        ' before any document is touched.
                                        If book_Origen.TemplateId = book_properties.TemplateId Then
                                            Me.XtraProgressControl1.Visible = True
                                            Me.XtraProgressControl1.BringToFront()
                                            Me.XtraProgressControl1.Reset()
                                            ' The checked rows are read once, so a check box clicked
                                            ' while DoEvents runs does not shift the rows applied.
                                            Dim selectedRows As New List(Of Object)
                                            For j As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                                                selectedRows.Add(CheckMarkGridSelection.GetSelectedRow(j))
                                            Next
                                            ' The progress maximum is the snapshot count, and
                                            ' PerformStep runs for every row, including rejected
                                            ' ones, so the bar ends full after the loop.
                                            Me.XtraProgressControl1.MaxValue = selectedRows.Count
                                            Application.DoEvents()
                                            Dim counter As Integer = 0

                                            ' Each checked document is reloaded from the book by
                                            ' num_doc, validated against its periodicity and
                                            ' copied to the target book, then its own run date and
                                            ' next date are updated and saved. counter counts only
                                            ' documents that passed validation and were copied.
                                            For i As Integer = 0 To selectedRows.Count - 1
                                                Me.SetProgramMessage($"Aplicando factura {i + 1} de {selectedRows.Count}...")

                                                Dim docto_source As New CLS_Book_Document(book_properties)
                                                docto_source.SetNumDocto(selectedRows(i)("num_doc"))
                                                ' ValidateDocument shows its own message for each
                                                ' rejected document, so several rejections mean
                                                ' several message boxes during one run.
                                                If ValidateDocument(docto_source.dtEnc.Rows(0)) Then
                                                    docto_source.CopyDocumentTo(book_Origen.Id)
                                                    ' UltimaEjecucion is stamped on the source document
                                                    ' after the copy; ValidateDocument later reads it to
                                                    ' block a second run in the same month or year, or
                                                    ' any second run for a single-use document.
                                                    docto_source.dtEnc.Rows(0)("UltimaEjecucion") = Now

                                                    ' The next date advances from the stored
                                                    ' SiguienteFecha when it holds a date, otherwise
                                                    ' from now. For example, a monthly document stored
                                                    ' for day 15 of a month moves to day 15 of the
                                                    ' following month, and a missing date becomes one
                                                    ' month after today.
                                                    Dim ffecha As Date = Now
                                                    If IsDBNull(docto_source.dtEnc.Rows(0)("SiguienteFecha")) = False AndAlso IsDate(docto_source.dtEnc.Rows(0)("SiguienteFecha")) = True Then
                                                        ffecha = CDate(docto_source.dtEnc.Rows(0)("SiguienteFecha"))
                                                    End If

                                                    ' The codes match the rows built in
                                                    ' LoadPeriodicidad. AddMonths keeps the day when it
                                                    ' can and otherwise uses the last day of the shorter
                                                    ' month, so day 31 plus three months can land on day
                                                    ' 30.
                                                    Select Case docto_source.dtEnc.Rows(0)("Periodicidad").ToString
                                                        Case "0"
                                                            'Mensual, actualizamos un mes más
                                                            docto_source.dtEnc.Rows(0)("SiguienteFecha") = ffecha.AddMonths(1)
                                                        Case "1"
                                                            'Anual, actualizamos un año más
                                                            docto_source.dtEnc.Rows(0)("SiguienteFecha") = ffecha.AddYears(1)
                                                        ' A single-use document loses its next date, and its
                                                        ' UltimaEjecucion stamp makes ValidateDocument
                                                        ' reject it on any later run.
                                                        Case "2"
                                                            'Unico, actualizamos la fecha de próxima aplicacion a nothing
                                                            docto_source.dtEnc.Rows(0)("SiguienteFecha") = DBNull.Value
                                                        Case "3"
                                                            'Trimestral, actualizamos tres meses mas
                                                            docto_source.dtEnc.Rows(0)("SiguienteFecha") = ffecha.AddMonths(3)
                                                    End Select

                                                    ' Save persists the new UltimaEjecucion and
                                                    ' SiguienteFecha on the fixed-invoice document, so
                                                    ' the reload after the loop shows the advanced
                                                    ' dates.
                                                    docto_source.Save()
                                                    counter += 1
                                                End If


                                                Me.XtraProgressControl1.PerformStep()
                                                Application.DoEvents()
                                            Next
                                            ' Reloads the book to show the updated dates before
                                            ' the summary reports how many documents were copied.
                                            LoadData()
                                            MessageBox.Show($"Proceso terminado correctamente. {counter} documentos copiados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Else
                                            MessageBox.Show("Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                                        End If
                                    Else
                                        MessageBox.Show("No seleccionó ninguna serie.")
                                    End If
                                End If
                            End Using

                        Else
                            MessageBox.Show("No hay series para aplicar estos documentos. Favor de configurar folios.")
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar los documentos que desea aplicar.")
                End If
            Catch ex As Exception
                MessageBox.Show($"AplicarBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.XtraProgressControl1.Visible = False
                ' Runs whether the apply finished, was cancelled or failed, so the checked rows
                ' are cleared and the progress control is hidden in each case.
                If CheckMarkGridSelection IsNot Nothing Then CheckMarkGridSelection.ClearSelection()
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub


    Private Sub SearchBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Habiltando el panel de búsqueda...")
                ' Opens the grid's built-in find panel, which searches the rows already loaded in
                ' the view.
                FacturasFijasBandedGridView.ShowFindPanel()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Abiendo la vista preliminar...")
                ' Previews the grid as it is currently laid out, with its grouping, filter and
                ' columns.
                Me.FacturasFijasBandedGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Exportando la hoja a excel...")
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(PrefacturasGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub ExpandBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick

        ' The caption and large image switch together on each click, so the button offers the
        ' opposite action next time.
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

    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Description editing starts only when data is bound, at least one row is checked, and
            ' BarEditItem1 is in its idle OnlyInCustomizing state. A second click while editing
            ' matches none of this, because BarEditItem1 is then visible.
            If Me.PrefacturasGridControl.DataSource IsNot Nothing AndAlso Me.CheckMarkGridSelection.SelectedCount > 0 AndAlso Me.BarEditItem1.Visibility = BarItemVisibility.OnlyInCustomizing Then
                Me.ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.OnlyInCustomizing
                Dim book_bal As CLS_Book = New CLS_Book()
                Dim source_doc As CLS_Book_Document = New CLS_Book_Document(book_bal.GetBook("eFact_FacturasFijas"))
                BarEditItem1.Visibility = BarItemVisibility.Always
                ' Disabling the grid freezes the checked rows, so AceptChanges later saves to the
                ' same documents whose descriptions are gathered here.
                PrefacturasGridControl.Enabled = False
                ChangeDescriptionBarButtonItem.LargeImageIndex = 15
                ChangeDescriptionBarButtonItem.Caption = "Terminar"

                'Creamos lo que será el popup de la descipcion
                If RepositoryItemPopupContainerEdit3.PopupControl IsNot Nothing Then RepositoryItemPopupContainerEdit3.PopupControl.Dispose()
                Dim Popupcontainer As DevExpress.XtraEditors.PopupContainerControl = New DevExpress.XtraEditors.PopupContainerControl()
                CTRL_FactFija = New CTRL_FacFija
                CTRL_FactFija.Dock = DockStyle.Fill
                Popupcontainer.Size = New Size(370, 250)
                Popupcontainer.Controls.Add(Me.CTRL_FactFija)
                RepositoryItemPopupContainerEdit3.PopupControl = Popupcontainer
                ' Each start creates a new control and attaches handlers to it. The previous
                ' control, disposed above, is replaced as the popup content.
                AddHandler Me.CTRL_FactFija.Acept, AddressOf AceptChanges
                AddHandler Me.CTRL_FactFija.Cancel, AddressOf CancelChanges

                ' Builds one text from the first detail row's Descripcion of each checked
                ' document. The first is used as is and each later one is added on a new line
                ' after an asterisk, so checked descriptions A, B and C give A, then * B, then * C
                ' on three lines.
                For i As Integer = 0 To Me.CheckMarkGridSelection.SelectedCount - 1
                    source_doc.SetNumDocto(Me.CheckMarkGridSelection.GetSelectedRow(i).Item("num_doc"))
                    If Me.BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(Me.BarEditItem1.EditValue) Then
                        Me.BarEditItem1.EditValue = $"{source_doc.dtDet.Rows(0).Item("Descripcion")}"
                    Else
                        Me.BarEditItem1.EditValue = $"{Me.BarEditItem1.EditValue}{vbCrLf}* {source_doc.dtDet.Rows(0).Item("Descripcion")}"
                    End If
                Next

                ' The joined text becomes the control's old text, the baseline the user edits in
                ' the popup.
                Me.DbDescriptiontext = Me.BarEditItem1.EditValue
                Me.CTRL_FactFija.SetOldText(Me.DbDescriptiontext)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            ' Closes the wait form that AceptChanges opens, if one is still visible.
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Same gate as description editing, keyed on ReplaceBarEditItem's idle state, so a
            ' click during an active replace does nothing.
            If Me.PrefacturasGridControl.DataSource IsNot Nothing AndAlso Me.CheckMarkGridSelection.SelectedCount > 0 AndAlso Me.ReplaceBarEditItem.Visibility = BarItemVisibility.OnlyInCustomizing Then
                Me.RemplaseBarButtonItem.Visibility = BarItemVisibility.OnlyInCustomizing
                Dim book_bal As CLS_Book = New CLS_Book()
                Dim source_doc As CLS_Book_Document = New CLS_Book_Document(book_bal.GetBook("eFact_FacturasFijas"))
                ReplaceBarEditItem.Visibility = BarItemVisibility.Always
                PrefacturasGridControl.Enabled = False
                RemplaseBarButtonItem.LargeImageIndex = 15
                RemplaseBarButtonItem.Caption = "Terminar"

                'Creamos lo que será el popup de la descipcion
                Dim Popupcontainer As DevExpress.XtraEditors.PopupContainerControl = New DevExpress.XtraEditors.PopupContainerControl()
                CTRL_Replacetext = New CTRL_ReemplazarTexto
                CTRL_Replacetext.Dock = DockStyle.Fill
                Popupcontainer.Size = New Size(300, 150)
                Popupcontainer.Controls.Add(Me.CTRL_Replacetext)
                ' Unlike description editing, no old text is gathered here; the control receives
                ' the selection itself, and its Acept and Cancel events end the mode through
                ' Replacetext and CancelReplaceTetx.
                RepositoryItemPopupContainerEdit4.PopupControl = Popupcontainer
                AddHandler Me.CTRL_Replacetext.Acept, AddressOf Replacetext
                AddHandler Me.CTRL_Replacetext.Cancel, AddressOf CancelReplaceTetx
                CTRL_Replacetext.GridChekMarkSelection = CheckMarkGridSelection
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    Private Sub LoadData()
        Me.SetProgramMessage("Cargando las prefacturas fijas actuales...")
        ' Builds a new dataset for the book, passing an empty filter argument in place of
        ' FilterGrid's date condition, and binds its HeaderTable; the old dataset and any unsaved
        ' edits in it are dropped from the form.
        Me.BookDataset = New CLS_BookDataset("eFact_FacturasFijas", "")
        Me.PrefacturasGridControl.DataSource = Me.BookDataset.HeaderTable
        Me.PrefacturasGridControl.RefreshDataSource()

        ' BestFitColumns resizes the columns to the new content after any restored layout has
        ' already set their widths.
        Me.FacturasFijasBandedGridView.BestFitColumns()

    End Sub

    Private Sub LoadPeriodicidad()
        Me.SetProgramMessage("Se carga la tabla de periodicidad...")
        ' Maps the periodicity codes stored on each document to names for the grid's lookup
        ' column; the same codes 0 to 3 drive ValidateDocument and the date advance in the apply
        ' handler.
        Dim tbl As DataTable = New DataTable("Periodicidad")
        tbl.Columns.Add("Id", GetType(Integer))
        tbl.Columns.Add("Nombre", GetType(String))

        Dim dr As DataRow = tbl.NewRow
        dr(0) = 0
        dr(1) = "Mensual"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow
        dr(0) = 1
        dr(1) = "Anual"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow
        dr(0) = 2
        dr(1) = "Unico"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow
        dr(0) = 3
        dr(1) = "Trimestral"
        tbl.Rows.Add(dr)

        Me.PeriodicidadRepositoryItemLookUpEdit.DataSource = tbl
        Me.PeriodicidadRepositoryItemLookUpEdit.DisplayMember = "Nombre"
        Me.PeriodicidadRepositoryItemLookUpEdit.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' Decides whether a document may be applied now, comparing by calendar month or year rather
    ''' than by exact date. It returns False for a Nothing row and shows a message for each
    ''' rejection. Code 3 and any unlisted code have no case and pass, so quarterly documents are
    ''' not blocked here.
    ''' </summary>
    Private Function ValidateDocument(Row As DataRow) As Boolean
        If Row IsNot Nothing Then
            Dim valor As String = Row("Periodicidad").ToString
            Select Case valor


                Case "0"
                    'Si se debe aplicar este mes
                    If IsDBNull(Row("SiguienteFecha")) = False AndAlso IsDate(Row("SiguienteFecha")) = True Then
                        Dim sfecha As Date = CDate(Row("SiguienteFecha"))
                        ' A next date in a later year, or in a later month of this year, is too
                        ' early. For example, with today in month 5, a next date in month 6 is
                        ' rejected while month 4 or 5 passes. A null or non-date next date skips
                        ' this check.
                        If sfecha.Year > Now.Year OrElse (sfecha.Year = Now.Year AndAlso sfecha.Month > Now.Month) Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} es hasta el siguiente mes.")
                            Return False
                        End If
                    End If

                    'Luego verificamos que no se haya aplicado ya este mes
                    If IsDBNull(Row("UltimaEjecucion")) = False AndAlso IsDate(Row("UltimaEjecucion")) = True Then
                        Dim lastfecha As Date = CDate(Row("UltimaEjecucion"))
                        ' The same month and year blocks a repeat, so applying in month 5 blocks
                        ' the rest of month 5 but not month 6.
                        If lastfecha.Year = Now.Year AndAlso lastfecha.Month = Now.Month Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo mes.")
                            Return False
                        End If
                    End If

                Case "1"
                    'Si se debe aplicar este año
                    If IsDBNull(Row("SiguienteFecha")) = False AndAlso IsDate(Row("SiguienteFecha")) = True Then
                        Dim sfecha As Date = CDate(Row("SiguienteFecha"))
                        ' For yearly documents only the year is compared, so a next date anywhere
                        ' in the current year passes.
                        If sfecha.Year > Now.Year Then
                            MessageBox.Show($"La siguiente fecha para aplicar el documento {Row("num_doc")} es hasta el siguiente año.")
                            Return False
                        End If
                    End If

                    'Luego verificamos que no se haya aplicado ya este año
                    If IsDBNull(Row("UltimaEjecucion")) = False AndAlso IsDate(Row("UltimaEjecucion")) = True Then
                        Dim lastfecha As Date = CDate(Row("UltimaEjecucion"))
                        If lastfecha.Year = Now.Year Then
                            MessageBox.Show($"La ultima aplicacion del documento {Row("num_doc")} fue en este mismo año.")
                            Return False
                        End If
                    End If

                ' A single-use document passes only while UltimaEjecucion is empty or not a date;
                ' the apply handler stamps it after the first copy.
                Case "2"
                    'Luego verificamos que no se haya aplicado ya
                    If IsDBNull(Row("UltimaEjecucion")) = False AndAlso IsDate(Row("UltimaEjecucion")) = True Then
                        MessageBox.Show($"El documento {Row("num_doc")} ya fue aplicado.")
                        Return False
                    End If

            End Select

            ' Reached when no check rejected the row, including codes that have no case.
            Return True

        End If

        Return False

    End Function

    Private Sub FilterGrid()

        Try
            ' Filters only when both dates are set, so clearing one leaves the last results in
            ' place.
            If Me.InitialDateBarEditItem.EditValue IsNot Nothing AndAlso Me.FinalDateBarEditItem.EditValue IsNot Nothing Then
                ' Dates are formatted as yyyyMMdd with the invariant culture, so the server's cast
                ' reads them the same under any locale.
                Dim inidate As String = CDate(Me.InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                Dim findate As String = CDate(Me.FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                ' Doubles any single quote, the SQL way to write a quote inside a literal.
                inidate = inidate.Replace("'", "''")
                findate = findate.Replace("'", "''")
                ' The range includes the whole final day: rows from the start of the initial day
                ' up to, but not including, midnight after the final day. Equal initial and final
                ' dates therefore select one full day.
                Me.BookDataset = New CLS_BookDataset("eFact_FacturasFijas", $"SiguienteFecha >= cast('{inidate}' as datetime) and SiguienteFecha < dateadd(day, 1, cast('{findate}' as datetime))")
                Me.PrefacturasGridControl.DataSource = Me.BookDataset.HeaderTable
                Me.PrefacturasGridControl.RefreshDataSource()
                Me.FacturasFijasBandedGridView.BestFitColumns()
            End If
        Catch ex As Exception
            ' Rethrows with only the message, so the caller's information box shows the text
            ' without the original stack.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs from the description popup's Acept event. It needs the control's ConfigurationIsValid
    ''' and a nonblank BarEditItem1; after confirmation it writes the control's new text into the
    ''' first detail row's Descripcion of every checked document, saving each document once.
    ''' </summary>
    Private Sub AceptChanges()

        If CTRL_FactFija.ConfigurationIsValid Then

            If Not String.IsNullOrWhiteSpace(Me.BarEditItem1.EditValue) Then
                'Perform DB Actions
                If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me.SplashScreenManager1.ShowWaitForm()
                    Try
                        Me.SplashScreenManager1.SetWaitFormCaption("Esperando conexion")
                        Me.SplashScreenManager1.SetWaitFormDescription("Cambiando descripciones...")

                        Dim book_bal As CLS_Book = New CLS_Book()
                        ' One document object is reused, reloading each checked document by
                        ' num_doc before changing and saving it.
                        Dim source_doc As CLS_Book_Document = New CLS_Book_Document(book_bal.GetBook("eFact_FacturasFijas"))
                        Me.BarEditItem1.EditValue = CTRL_FactFija.getNewtext
                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            Me.SplashScreenManager1.SetWaitFormCaption($"Modificando {i + 1} de {CheckMarkGridSelection.SelectedCount}")
                            Application.DoEvents()
                            source_doc.SetNumDocto(Me.CheckMarkGridSelection.GetSelectedRow(i).Item("num_doc"))
                            source_doc.dtDet.Rows(0).Item("Descripcion") = Me.BarEditItem1.EditValue
                            source_doc.Save()
                        Next
                    Finally
                        ' The wait form closes even if a save fails, leaving earlier documents
                        ' saved and later ones unchanged.
                        Me.SplashScreenManager1.CloseWaitForm()
                    End Try
                End If
                ' Whether or not the user confirmed, editing ends and the form returns to its idle
                ' state; a blank text instead keeps editing open and only closes the popup.
                Me.CancelChanges()
            End If

            Me.RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
        Else
            MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
        End If

    End Sub

    ''' <summary>
    ''' Restores the idle state that ChangeDescriptionBarButtonItem tests for: BarEditItem1 goes
    ''' back to OnlyInCustomizing, the grid is enabled again, and the button's caption and image are
    ''' reset.
    ''' </summary>
    Private Sub CancelChanges()
        Me.BarEditItem1.EditValue = String.Empty
        Me.ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Always
        Me.RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
        Me.BarEditItem1.Visibility = BarItemVisibility.OnlyInCustomizing
        Me.PrefacturasGridControl.Enabled = True
        Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        Me.ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"
        Me.BarEditItem1.EditValue = Nothing
        Me.DbDescriptiontext = String.Empty
    End Sub

    ''' <summary>
    ''' Ends replace mode after the control's Acept. The completion message appears only when
    ''' itSaveInfo is False, and the reset follows in both cases.
    ''' </summary>
    Private Sub Replacetext()
        If Not CTRL_Replacetext.itSaveInfo Then
            MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CancelReplaceTetx()
    End Sub

    Private Sub CancelReplaceTetx()
        ' Clears the control's inputs and puts ReplaceBarEditItem back to OnlyInCustomizing, the
        ' state RemplaseBarButtonItem checks before starting again.
        CTRL_Replacetext.CleanControls()
        Me.ReplaceBarEditItem.Visibility = BarItemVisibility.OnlyInCustomizing
        Me.RemplaseBarButtonItem.Visibility = BarItemVisibility.Always
        Me.PrefacturasGridControl.Enabled = True
        Me.RemplaseBarButtonItem.LargeImageIndex = 16
        Me.RemplaseBarButtonItem.Caption = "Reemplazar texto"
        Me.ReplaceBarEditItem.EditValue = Nothing

        ' The popup is closed only when an editor owns it, so a reset with no owner skips the
        ' close.
        If Me.RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit IsNot Nothing Then
            Me.RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit.ClosePopup()
        End If

    End Sub
End Class
End Namespace
