' Manages the fixed pre-invoice book "eFact_FacturasFijas". Its header rows are listed in a banded
' grid, and the user can create or edit one document through xEBC110014, delete a document, save
' grid edits, and copy checked documents into the book of a chosen folio series. LoadData and
' FilterGrid both rebuild BookDataset and rebind the grid, and Load runs its setup once. Many
' handlers clear bEnableEvents while they run and restore it in Finally, so input arriving
' meanwhile is ignored. Two popup modes, change description and replace text, disable the grid
' until their accept or cancel handler restores it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasEntities
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Security
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors


Namespace Forms
Public Class xFEC840010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Holds the rows the grid currently shows. LoadData and FilterGrid each replace it with a new
    ''' instance, and SaveBarButtonItem writes its pending changes through Update, so edits not yet
    ''' saved are dropped from view whenever the data is reloaded or refiltered.
    ''' </summary>
    Dim BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    ''' <summary>
    ''' Created in Load right after the first LoadData, and only when at least one folio series
    ''' exists. Until then it is Nothing, which AplicarBarButtonItem and the Finally of that handler
    ''' check for.
    ''' </summary>
    Dim CheckMarkGridSelection As WinForms.Common.GridBandedCheckMarksSelection
    ''' <summary>
    ''' Built from Environment.CurrentDirectory, so the layout file follows the process working
    ''' directory, not the executable's folder. Load reads the file and FormClosing overwrites it.
    ''' </summary>
    Dim LayoutPath As String = String.Format("{0}\{1}", Environment.CurrentDirectory, "eFact_Fijas.xml")
    ''' <summary>
    ''' Template id read from the general configuration in Load. While it stays 0 (no series, or not
    ''' set), the new and edit forms are opened without a TemplateId override.
    ''' </summary>
    Dim Viewid As Integer = 0
    ''' <summary>
    ''' Holds the combined description text shown when description mode starts. CancelChanges resets
    ''' it to empty.
    ''' </summary>
    Dim DbDescriptiontext As String = String.Empty
    Dim CTRL_FactFija As CTRL_FacFija
    Dim CTRL_Replacetext As CTRL_ReemplazarTexto
    ''' <summary>
    ''' Tracks which state the expand button toggles to. It starts False, so the first click expands
    ''' all groups.
    ''' </summary>
    Dim isExpanded As Boolean = False


    ''' <summary>
    ''' Handles both date pickers, so a change to either one refilters the grid by SiguienteFecha.
    ''' FilterGrid does nothing until both pickers have a value.
    ''' </summary>
    Private Sub InitialDateBarEditItem_EditValueChanged(sender As Object, e As EventArgs) Handles FinalDateBarEditItem.EditValueChanged, InitialDateBarEditItem.EditValueChanged
        Cursor = Cursors.WaitCursor
        Try
            FilterGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads every row with no date filter, replacing whatever the pickers had filtered.
    ''' </summary>
    Private Sub AllBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AllBarButtonItem.ItemClick
        LoadData()
    End Sub

    ''' <summary>
    ''' Persists the column layout on close so the next Load can restore it.
    ''' </summary>
    Private Sub xFEC840010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
    End Sub

    Private Sub xFEC840010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes the setup run once per form instance. bEnableEvents is cleared during
        ' setup, so handlers that check it ignore input while loading runs.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                ' DoEvents lets the wait cursor and the shown form paint before the slow loading
                ' below.
                Application.DoEvents()
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.UserNameBarStaticItem.Caption = ""
                Try
                    Me.Show()
                    Me.Size = New Size(790, 580)
                    ' On the first run no file exists, so the designer's layout is written out and
                    ' becomes the stored default.
                    If IO.File.Exists(LayoutPath) Then
                        FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
                    Else
                        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
                    End If
                    Dim NewBAL As New CLS_SerieBAL
                    Dim SeriesList As List(Of CLS_SerieInfo)
                    SeriesList = NewBAL.GetSeries()
                    ' Without any folio series nothing is loaded: the grid stays unbound,
                    ' CheckMarkGridSelection stays Nothing and Viewid stays 0.
                    If SeriesList IsNot Nothing AndAlso SeriesList.Count > 0 Then
                        Dim NewBAL2 As New CLS_FacturasFijasBAL
                        Me.SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                        ' VerifyFacturasFijas runs before LoadData, which then opens the book
                        ' "eFact_FacturasFijas" by name.
                        NewBAL2.VerifyFacturasFijas()
                        ' The periodicity lookup is bound before the data, so the Periodicidad
                        ' codes 0 to 3 already show as names when the rows appear.
                        LoadPeriodicidad()
                        LoadData()
                        ' The check-mark selection is attached only after the grid has its data
                        ' source.
                        CheckMarkGridSelection = New WinForms.Common.GridBandedCheckMarksSelection(FacturasFijasBandedGridView)
                        Dim General_BAL = New CLS_GeneralConfigBAL With {
                            .ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        }

                        Dim ConfigInfo2 As CLS_GeneralConfigInfo = General_BAL.LoadGeneralConfiguracion()
                        Viewid = ConfigInfo2.IdVistaFacturasFijas
                    Else
                        MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC840010_Load: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the capture form for one new document in the fixed book. The grid is reloaded only
    ''' when that form returns OK.
    ''' </summary>
    Private Sub NuevaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NuevaBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Abriendo el formulario de captura de documentos...")
                Dim NewBookBAL As New CLS_Book
                ' The book id is resolved by name on every click.
                Dim mBookId As Integer = NewBookBAL.GetId("eFact_FacturasFijas")
                Using NewForm As New xEBC110014
                    With NewForm
                        .BookId = mBookId
                        .OnlyOneDocument = True
                        .WindowState = FormWindowState.Maximized
                        If Viewid > 0 Then
                            .TemplateId = Viewid
                        End If

                        If .ShowDialog() = DialogResult.OK Then
                            LoadData()
                        End If
                    End With
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("NuevaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Acts only on the focused row; with no focused row the click does nothing. The Id
                ' column value becomes the document number the capture form opens.
                If Me.FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim FacturasFijasId As Integer = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))
                    Dim NewBookBAL As New CLS_Book
                    Dim mBookId As Integer = NewBookBAL.GetId("eFact_FacturasFijas")
                    Using NewForm As New xEBC110014
                        With NewForm
                            .BookId = mBookId
                            .OnlyOneDocument = True
                            .DocumentNumber = FacturasFijasId
                            If Viewid > 0 Then
                                .TemplateId = Viewid
                            End If
                            .WindowState = FormWindowState.Maximized
                            If .ShowDialog() = DialogResult.OK Then
                                LoadData()
                            End If
                        End With
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EditarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EliminarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim FacturasFijasId As Integer = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))
                    ' Deletion happens only after a Yes, and the number shown in the question is
                    ' the same one passed to SetNumDocto.
                    If MessageBox.Show(String.Format("Confirma que desea eliminar el documento {0}?", FacturasFijasId),
                                       "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Me.SetProgramMessage("Buscando documento seleccionado...")
                        Dim NewBAL As New CLS_Book
                        Dim book As CLS_BookInfo = NewBAL.GetBook("eFact_FacturasFijas")
                        ' SetNumDocto loads the document with that number into the book-document
                        ' object, and Delete then removes that loaded document.
                        Dim TemplateBAL As New CLS_Book_Document(book)
                        TemplateBAL.SetNumDocto(FacturasFijasId)
                        Me.SetProgramMessage("Borramos el documento...")
                        TemplateBAL.Delete()
                        MessageBox.Show("Documento borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        LoadData()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Moving focus to the ribbon takes it off the grid, so an open cell editor can
                ' close and post its value before Update runs.
                Me.RibbonControl.Focus()
                BookDataset.Update()
                ' Closing is offered only after Update succeeds. An exception skips this question
                ' and shows the error instead.
                If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?",
                                  "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies each checked fixed document into the book of a chosen series, then advances its
    ''' schedule. The order is: confirm, load series, pick one, and check that the series book
    ''' shares the fixed book's template. Then, for each checked row: validate, copy, stamp
    ''' UltimaEjecucion, compute SiguienteFecha and save.
    ''' </summary>
    Private Sub AplicarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If CheckMarkGridSelection IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                    If MessageBox.Show(String.Format("¿Confirma que desea aplicar los {0} documentos seleccionados?", CheckMarkGridSelection.SelectedCount),
                                       "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim NewBAL As New CLS_SerieBAL
                        Dim SeriesList As List(Of CLS_SerieInfo)
                        SeriesList = NewBAL.GetSeries()
                        If SeriesList IsNot Nothing AndAlso SeriesList.Count > 0 Then
                            Using SelectorForm As New PROCNASA.Forms.Generic.xFrmSimpleLookUpSelector
                                SelectorForm.InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                SelectorForm.LabelControl.Text = "Serie:"
                                SelectorForm.LookUpEdit.Properties.DataSource = SeriesList
                                SelectorForm.LookUpEdit.Properties.DisplayMember = "Serie"
                                SelectorForm.LookUpEdit.Properties.ValueMember = "Id"
                                SelectorForm.LookUpEdit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Serie"))
                                If SelectorForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    If SelectorForm.LookUpEdit.EditValue IsNot Nothing Then
                                        Dim SerieId As Integer = CInt(SelectorForm.LookUpEdit.EditValue)
                                        Dim SerieInfo As CLS_SerieInfo = NewBAL.GetSerie(SerieId)
                                        Dim NewBookBAL As New CLS_Book
                                        Dim SerieBook As CLS_BookInfo = NewBookBAL.GetBook(SerieInfo.BookId)
                                        Dim FacturasFijas As CLS_BookInfo = NewBookBAL.GetBook("eFact_FacturasFijas")
                                        ' Only a series book whose TemplateId equals the fixed
                                        ' book's may receive the copies. Otherwise nothing is
                                        ' copied and the user must pick another series.
                                        If SerieBook.TemplateId = FacturasFijas.TemplateId Then
                                            XtraProgressControl1.Visible = True
                                            XtraProgressControl1.BringToFront()
                                            XtraProgressControl1.Reset()
                                            ' The checked rows are read once, so a check box clicked
                                            ' while DoEvents runs does not shift the rows applied.
                                            Dim selectedRows As New List(Of Object)
                                            For j As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                                                selectedRows.Add(CheckMarkGridSelection.GetSelectedRow(j))
                                            Next
                                            ' The progress bar steps once per checked row, whether
                                            ' the row is copied or refused by ValidateDocument.
                                            XtraProgressControl1.MaxValue = selectedRows.Count
                                            Application.DoEvents()
                                            Dim FacturasFijasCut As Integer = 0
                                            For i As Integer = 0 To selectedRows.Count - 1
                                                Me.SetProgramMessage(String.Format("Aplicando factura {0} de {1}...", i + 1, selectedRows.Count))
                                                ' A new book-document object is created for each row
                                                ' and loaded by that row's num_doc.
                                                Dim NewPrefacturaFija As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(FacturasFijas)
                                                NewPrefacturaFija.SetNumDocto(CInt(selectedRows(i)("num_doc")))
                                                ' ValidateDocument may show a message box and return
                                                ' False. Such a row is skipped: it is not copied,
                                                ' not rescheduled and not counted.
                                                If ValidateDocument(NewPrefacturaFija.dtEnc.Rows(0)) Then
                                                    NewPrefacturaFija.CopyDocumentTo(SerieBook.Id)
                                                    ' UltimaEjecucion records this run, so a later
                                                    ' ValidateDocument refuses a second application in
                                                    ' the same month, year, or at all for single
                                                    ' documents.
                                                    NewPrefacturaFija.dtEnc.Rows(0).Item("UltimaEjecucion") = Now
                                                    ' The next date counts from the stored
                                                    ' SiguienteFecha when it holds a date, else from
                                                    ' now. Example: for a monthly row dated the 31st,
                                                    ' AddMonths clamps the day, so it moves to the last
                                                    ' day of a shorter next month.
                                                    Dim ProximaFecha As Date = Now
                                                    If Not IsDBNull(NewPrefacturaFija.dtEnc.Rows(0)("SiguienteFecha")) AndAlso IsDate(NewPrefacturaFija.dtEnc.Rows(0)("SiguienteFecha")) Then
                                                        ProximaFecha = CDate(NewPrefacturaFija.dtEnc.Rows(0)("SiguienteFecha"))
                                                    End If
                                                    ' The codes match the Id column built in
                                                    ' LoadPeriodicidad. Code 0 adds one month, 1 adds
                                                    ' one year and 3 adds three months. Code 2 clears
                                                    ' the date because a single document has no next
                                                    ' run. Any other code leaves SiguienteFecha
                                                    ' unchanged.
                                                    Select Case NewPrefacturaFija.dtEnc.Rows(0)("Periodicidad").ToString
                                                        Case "0"
                                                            NewPrefacturaFija.dtEnc.Rows(0).Item("SiguienteFecha") = ProximaFecha.AddMonths(1)  'Mensual
                                                        Case "1"
                                                            NewPrefacturaFija.dtEnc.Rows(0).Item("SiguienteFecha") = ProximaFecha.AddYears(1)   'Anual
                                                        Case "2"
                                                            NewPrefacturaFija.dtEnc.Rows(0).Item("SiguienteFecha") = DBNull.Value    'Unico
                                                        Case "3"
                                                            NewPrefacturaFija.dtEnc.Rows(0).Item("SiguienteFecha") = ProximaFecha.AddMonths(3)  'Trimestral
                                                    End Select
                                                    ' Save writes the new UltimaEjecucion and
                                                    ' SiguienteFecha back to the fixed document.
                                                    NewPrefacturaFija.Save()
                                                    FacturasFijasCut += 1
                                                End If
                                                XtraProgressControl1.PerformStep()
                                                Application.DoEvents()
                                            Next
                                            ' The grid is reloaded once, after the loop, so it
                                            ' shows the new schedule values for every applied row.
                                            LoadData()
                                            MessageBox.Show(String.Format("Proceso terminado correctamente. {0} documentos copiados.", FacturasFijasCut),
                                                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                MessageBox.Show(String.Format("AplicarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Runs on every path, including cancel and error. It hides the progress bar and
                ' unchecks all rows, so a retry needs the rows checked again.
                XtraProgressControl1.Visible = False
                If Me.CheckMarkGridSelection IsNot Nothing Then Me.CheckMarkGridSelection.ClearSelection()
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Habiltando el panel de búsqueda...")
                FacturasFijasBandedGridView.ShowFindPanel()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Abiendo la vista preliminar...")
                FacturasFijasBandedGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Exportando la hoja a excel...")
                ' The export is taken from the grid control, not from BookDataset.
                CLS_Excel.ExportAndOpenExcelFile(Me.PrefacturasGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles all groups between expanded and collapsed. The caption then names the action the
    ''' next click will take.
    ''' </summary>
    Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
        If Me.isExpanded = False Then
            FacturasFijasBandedGridView.ExpandAllGroups()
            Me.ExpandBarButtonItem.LargeImageIndex = 11
            Me.ExpandBarButtonItem.Caption = "colapsar"
            Me.isExpanded = True
        Else
            FacturasFijasBandedGridView.CollapseAllGroups()
            Me.ExpandBarButtonItem.LargeImageIndex = 12
            Me.ExpandBarButtonItem.Caption = "Expandir"
            Me.isExpanded = False
        End If
    End Sub

    ''' <summary>
    ''' Starts description mode. It hides this button, shows BarEditItem1 with a popup CTRL_FacFija,
    ''' and disables the grid so the checked set cannot change. It then fills the editor with the
    ''' current descriptions of the checked documents. AceptChanges or CancelChanges ends the mode.
    ''' </summary>
    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Cursor = Cursors.WaitCursor
            ' Needs a bound grid and at least one checked row; otherwise the click does nothing.
            If Me.PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                If Me.BarEditItem1.Visibility = BarItemVisibility.Never Then
                    Me.ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Never
                    Dim NewBookBAL As New CLS_Book
                    Dim NewFactFija = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(NewBookBAL.GetBook("eFact_FacturasFijas"))
                    Me.BarEditItem1.Visibility = BarItemVisibility.Always
                    Me.PrefacturasGridControl.Enabled = False
                    Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 15

                    Me.ChangeDescriptionBarButtonItem.Caption = "Terminar"

                    'Instanciamos el control 
                    If Me.RepositoryItemPopupContainerEdit3.PopupControl IsNot Nothing Then Me.RepositoryItemPopupContainerEdit3.PopupControl.Dispose()
                    Dim NewControlPOPUP As New PopupContainerControl()

                    Me.CTRL_FactFija = New CTRL_FacFija()
                    Me.CTRL_FactFija.Dock = DockStyle.Fill
                    NewControlPOPUP.Size = New System.Drawing.Size(370, 250)
                    NewControlPOPUP.Controls.Add(CTRL_FactFija)
                    Me.RepositoryItemPopupContainerEdit3.PopupControl = NewControlPOPUP
                    ' Se agrega el manejado del evento, ya que al agregarlo desde el manejador directamente se pierde el evento al seleccionar la linadef
                    AddHandler CTRL_FactFija.Acept, New CTRL_FacFija.AceptEventHandler(AddressOf AceptChanges)
                    AddHandler CTRL_FactFija.Cancel, New CTRL_FacFija.CancelEventHandler(AddressOf CancelChanges)

                    ' Each checked document is loaded in turn into the same object, and the
                    ' Descripcion of its first detail row is appended. Example: two checked
                    ' documents with descriptions A and B give A, then a new line, then * B. The
                    ' first entry has no bullet.
                    For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                        NewFactFija.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))
                        If Me.BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(CStr(Me.BarEditItem1.EditValue)) Then
                            Me.BarEditItem1.EditValue = String.Format("{0}", NewFactFija.dtDet.Rows(0)("Descripcion"))
                        Else
                            Me.BarEditItem1.EditValue = String.Format("{0}{1}* {2}", Me.BarEditItem1.EditValue, vbNewLine, NewFactFija.dtDet.Rows(0)("Descripcion"))
                        End If
                    Next
                    ' The combined text is kept in DbDescriptiontext and handed to the popup
                    ' control as its old text.
                    DbDescriptiontext = CStr(Me.BarEditItem1.EditValue)
                    CTRL_FactFija.SetOldText(DbDescriptiontext)

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Starts replace mode in the same way. It shows ReplaceBarEditItem with a popup
    ''' CTRL_ReemplazarTexto, disables the grid, and passes the check-mark selection to the control,
    ''' which works on the checked rows itself. Replacetext or CancelReplaceTetx ends the mode.
    ''' </summary>
    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            If Me.PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                If Me.ReplaceBarEditItem.Visibility = BarItemVisibility.Never Then
                    Me.RemplaseBarButtonItem.Visibility = BarItemVisibility.Never
                    Dim NewBookBAL As New CLS_Book
                    Dim NewFactFija = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(NewBookBAL.GetBook("eFact_FacturasFijas"))
                    Me.ReplaceBarEditItem.Visibility = BarItemVisibility.Always
                    Me.PrefacturasGridControl.Enabled = False
                    Me.RemplaseBarButtonItem.LargeImageIndex = 15
                    Me.RemplaseBarButtonItem.Caption = "Terminar"
                    'Instanciamos el control 
                    Dim NewControlPOPUP As New PopupContainerControl()

                    Me.CTRL_Replacetext = New CTRL_ReemplazarTexto()
                    Me.CTRL_Replacetext.Dock = DockStyle.Fill
                    NewControlPOPUP.Size = New System.Drawing.Size(300, 150)
                    NewControlPOPUP.Controls.Add(CTRL_Replacetext)
                    Me.RepositoryItemPopupContainerEdit4.PopupControl = NewControlPOPUP
                    ' Se agrega el manejado del evento, ya que al agregarlo desde el manejador directamente se pierde el evento al seleccionar la linadef
                    AddHandler CTRL_Replacetext.Acept, New CTRL_ReemplazarTexto.AceptEventHandler(AddressOf Replacetext)
                    AddHandler CTRL_Replacetext.Cancel, New CTRL_ReemplazarTexto.CancelEventHandler(AddressOf CancelReplaceTetx)
                    Me.CTRL_Replacetext.GridChekMarkSelection = Me.CheckMarkGridSelection
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

#Region "Metodos Privados"
    ''' <summary>
    ''' Replaces BookDataset with the whole fixed book (empty filter) and rebinds the grid. The date
    ''' pickers keep their values, so the grid can show all rows while the pickers still show a
    ''' range.
    ''' </summary>
    Private Sub LoadData()
        Me.SetProgramMessage("Cargando las prefacturas fijas actuales...")
        BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eFact_FacturasFijas", "")
        PrefacturasGridControl.DataSource = BookDataset.HeaderTable
        PrefacturasGridControl.RefreshDataSource()
        FacturasFijasBandedGridView.BestFitColumns()
    End Sub

    ''' <summary>
    ''' Builds the in-memory lookup for the Periodicidad column. AplicarBarButtonItem and
    ''' ValidateDocument compare the same Ids 0 to 3 as strings, so a new code needs matching cases
    ''' in both.
    ''' </summary>
    Private Sub LoadPeriodicidad()
        Me.SetProgramMessage("Se carga la tabla de periodicidad...")
        Dim FacturacionFijaByEmpresa As New DataTable("Periodicidad")
        FacturacionFijaByEmpresa.Columns.Add("Id", GetType(Integer))
        FacturacionFijaByEmpresa.Columns.Add("Nombre", GetType(String))
        Dim Row As DataRow = FacturacionFijaByEmpresa.NewRow
        Row(0) = 0
        Row(1) = "Mensual"
        FacturacionFijaByEmpresa.Rows.Add(Row)
        Row = FacturacionFijaByEmpresa.NewRow
        Row(0) = 1
        Row(1) = "Anual"
        FacturacionFijaByEmpresa.Rows.Add(Row)
        Row = FacturacionFijaByEmpresa.NewRow
        Row(0) = 2
        Row(1) = "Unico"
        FacturacionFijaByEmpresa.Rows.Add(Row)
        Row = FacturacionFijaByEmpresa.NewRow
        Row(0) = 3
        Row(1) = "Trimestral"
        FacturacionFijaByEmpresa.Rows.Add(Row)
        Me.PeriodicidadRepositoryItemLookUpEdit.DataSource = FacturacionFijaByEmpresa
        Me.PeriodicidadRepositoryItemLookUpEdit.DisplayMember = "Nombre"
        Me.PeriodicidadRepositoryItemLookUpEdit.ValueMember = "Id"
    End Sub
    ''' <summary>
    ''' Decides whether a fixed document may be applied now, showing a message that names num_doc
    ''' for each refusal. A Nothing row is refused without a message, and code 3 or an unknown code
    ''' returns True without checks.
    ''' </summary>
    Private Function ValidateDocument(ByVal Row As DataRow) As Boolean
        If Row IsNot Nothing Then
            Select Case Row("Periodicidad").ToString
                Case "0"  'Mensual
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim NextDate As Date = CDate(Row("SiguienteFecha"))
                        ' Monthly rows are refused when the next date falls in a later month.
                        ' Example: with now in month 5, a SiguienteFecha in month 6 of the same
                        ' year is refused. Month 5 or earlier passes this test, and any month of
                        ' the next year is refused.
                        If NextDate.Year > Now.Year OrElse (NextDate.Year = Now.Year AndAlso NextDate.Month > Now.Month) Then
                            MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente mes.", Row("num_doc")))
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        Dim LastDate As Date = CDate(Row("UltimaEjecucion"))
                        ' A monthly row is also refused when it already ran in the current
                        ' calendar month, whatever the next date says.
                        If LastDate.Year = Now.Year AndAlso LastDate.Month = Now.Month Then
                            MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                            Return False
                        End If
                    End If
                Case "1"   'Anual
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        ' Annual rows compare only years: a next date in a later year, or a last
                        ' run in this year, is refused.
                        If CDate(Row("SiguienteFecha")).Year > Now.Year Then
                            MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente año.", Row("num_doc")))
                            Return False
                        End If
                    End If
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        If CDate(Row("UltimaEjecucion")).Year = Now.Year Then
                            MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo año.", Row("num_doc")))
                            Return False
                        End If
                    End If
                Case "2"   'Unica
                    ' A single document may run only once, so any stored UltimaEjecucion date
                    ' refuses it.
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        MessageBox.Show(String.Format("El documento {0} ya fue aplicado.", Row("num_doc")))
                        Return False
                    End If
                Case "3" 'Trimestal


            End Select
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Reloads only rows whose SiguienteFecha lies between the two picked days, both included.
    ''' Dates are formatted yyyyMMdd with the invariant culture, so the SQL cast reads them the same
    ''' on any locale. The upper bound is the day after the final date, compared with &lt;, so times
    ''' on the final day are included.
    ''' </summary>
    Private Sub FilterGrid()
        Try
            If InitialDateBarEditItem.EditValue IsNot Nothing AndAlso FinalDateBarEditItem.EditValue IsNot Nothing Then
                Dim InitialDate As String = CDate(InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                Dim FinalDate As String = CDate(FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eFact_FacturasFijas",
                           String.Format("SiguienteFecha >= cast('{0}' as datetime) and SiguienteFecha < dateadd(day, 1, cast('{1}' as datetime))", InitialDate, FinalDate))
                PrefacturasGridControl.DataSource = BookDataset.HeaderTable
                PrefacturasGridControl.RefreshDataSource()
                FacturasFijasBandedGridView.BestFitColumns()
            End If
        Catch ex As Exception
            ' Failures are rethrown as a new Exception carrying only the message, which the date
            ' handler shows in a box.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accept handler for description mode. If the popup control reports a valid configuration and
    ''' the editor is not blank, a Yes writes the popup's new text to the first detail row of every
    ''' checked document. After Yes or No, CancelChanges ends the mode; a blank editor only closes
    ''' the popup.
    ''' </summary>
    Private Sub AceptChanges()
        If CTRL_FactFija.ConfigurationIsValid Then
            If Not String.IsNullOrWhiteSpace(CStr(Me.BarEditItem1.EditValue)) Then
                If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?",
                                "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Me.SplashScreenManager1.ShowWaitForm()
                    Try
                        Me.SplashScreenManager1.SetWaitFormCaption("Esperando conexion")
                        Me.SplashScreenManager1.SetWaitFormDescription("Cambiando descripciones...")
                        Dim NewBookBAL As New CLS_Book
                        Dim NewFactFija = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(NewBookBAL.GetBook("eFact_FacturasFijas"))
                        ' Every checked document receives this same text.
                        Me.BarEditItem1.EditValue = Me.CTRL_FactFija.getNewtext
                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Modificando {0} de {1}", i + 1, CheckMarkGridSelection.SelectedCount))
                            ' DoEvents lets the wait form repaint between saves.
                            Application.DoEvents()
                            NewFactFija.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))
                            NewFactFija.dtDet.Rows(0)("Descripcion") = Me.BarEditItem1.EditValue
                            NewFactFija.Save()
                        Next
                    Finally
                        ' The wait form closes even when a save fails, and the exception still
                        ' leaves this method.
                        Me.SplashScreenManager1.CloseWaitForm()
                    End Try
                End If
                CancelChanges()
            End If
            Me.RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
        Else
            MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
        End If
    End Sub

    ''' <summary>
    ''' Leaves description mode: clears the editor and DbDescriptiontext, closes the popup, hides
    ''' the editor, re-enables the grid and restores the button.
    ''' </summary>
    Private Sub CancelChanges()
        Me.BarEditItem1.EditValue = String.Empty
        Me.ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Always
        Me.RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
        Me.BarEditItem1.Visibility = BarItemVisibility.Never
        Me.PrefacturasGridControl.Enabled = True
        Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        Me.ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"
        Me.BarEditItem1.EditValue = Nothing
        DbDescriptiontext = String.Empty
    End Sub

    ''' <summary>
    ''' Accept handler for replace mode. The success message appears only when the control's
    ''' itSaveInfo is False, and replace mode ends either way.
    ''' </summary>
    Private Sub Replacetext()
        If Not Me.CTRL_Replacetext.itSaveInfo Then
            MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CancelReplaceTetx()
    End Sub

    ''' <summary>
    ''' Leaves replace mode: clears the control's inputs, swaps the editor back for the button and
    ''' re-enables the grid. The popup is closed only when it has an owner editor.
    ''' </summary>
    Private Sub CancelReplaceTetx()
        CTRL_Replacetext.CleanControls()
        Me.ReplaceBarEditItem.Visibility = BarItemVisibility.Never
        Me.RemplaseBarButtonItem.Visibility = BarItemVisibility.Always
        Me.PrefacturasGridControl.Enabled = True
        Me.RemplaseBarButtonItem.LargeImageIndex = 16
        Me.RemplaseBarButtonItem.Caption = "Reemplazar texto"
        Me.ReplaceBarEditItem.EditValue = Nothing
        If Me.RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit IsNot Nothing Then
            Me.RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit.ClosePopup()
        End If
    End Sub
#End Region
End Class
End Namespace
