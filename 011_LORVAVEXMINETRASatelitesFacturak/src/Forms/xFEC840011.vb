' Manages a list of recurring invoice documents kept in the eFact_FacturasFijas book. It loads
' them into a banded grid, lets the user create, edit, delete and filter them by next date, and
' applies checked ones by copying them into the book of a chosen folio series. Load runs once,
' checks that series exist, and only then loads the periodicity lookup, the header rows and the
' check-mark selection that the apply, description and replace actions depend on. LoadData and
' FilterGrid both replace the shared BookDataset and rebind the grid, and every action that
' changes documents calls LoadData afterwards. Handlers that touch documents clear bEnableEvents
' while they run and restore it in Finally, so another guarded event cannot start work
' mid-operation.
Imports System.IO
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA.Forms.Generic

Namespace Forms
Public Class xFEC840011

#Region "Declarations"
    ''' <summary>
    ''' Holds the header rows shown in the grid. LoadData and FilterGrid each replace it with a new
    ''' dataset, so Save writes whichever instance the last load or filter produced.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Check-mark column over the banded view. It stays Nothing when Load finds no series, which is
    ''' why the apply handler tests it before use.
    ''' </summary>
    Private CheckMarkGridSelection As GridBandedCheckMarksSelection
    ''' <summary>
    ''' Built from the process's current working directory, so the saved column layout goes wherever
    ''' the program is started from, not beside the executable.
    ''' </summary>
    Private LayoutPath As String = String.Format("{0}\{1}", Environment.CurrentDirectory, "eFact_Fijas.xml")
    ''' <summary>
    ''' Template id for the capture dialog, read from general configuration at load. While it is 0,
    ''' the new and edit dialogs open without a TemplateId.
    ''' </summary>
    Private Viewid As Integer = 0
    ''' <summary>
    ''' Combined description text gathered when description edit mode opens; CancelChanges empties
    ''' it again.
    ''' </summary>
    Private DbDescriptiontext As String = String.Empty

#End Region

#Region "Events"
    ''' <summary>
    ''' Shared by both date editors. FilterGrid does nothing until both have a value, so setting
    ''' only one date leaves the grid as it was. Any failure arrives here as a plain exception
    ''' message and is shown as information.
    ''' </summary>
    Private Sub InitialDateBarEditItem_EditValueChanged(sender As Object, e As EventArgs) Handles FinalDateBarEditItem.EditValueChanged,
                                                                                        InitialDateBarEditItem.EditValueChanged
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
    ''' Reloads every fixed-invoice header with an empty filter, which drops any date filter in
    ''' effect.
    ''' </summary>
    Private Sub AllBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AllBarButtonItem.ItemClick
        LoadData()
    End Sub
    ''' <summary>
    ''' Writes the current column layout on every close, so the next Load restores it.
    ''' </summary>
    Private Sub xFEC840010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
    End Sub
    ''' <summary>
    ''' The body runs only on the first Load, because bStart is cleared at once, and only when
    ''' events are enabled. bEnableEvents stays False until Finally, so no guarded handler runs
    ''' during setup.
    ''' </summary>
    Private Sub xFEC840010_Load(sender As Object, e As EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Application.DoEvents()
                FormNameBarStaticItem.Caption = Me.Name
                UserNameBarStaticItem.Caption = ""
                Try

                    ' The form is shown and sized first, with DoEvents above letting the wait
                    ' cursor and captions paint before the slower loading below.
                    Me.Show()
                    Me.Size = New Size(790, 580)
                    ' When no layout file exists yet, the designer layout is written out, so the
                    ' file exists after the first load and the close handler overwrites it later.
                    If File.Exists(LayoutPath) Then
                        FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
                    Else
                        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
                    End If
                    ' Series must exist before anything else happens. With none, the grid stays
                    ' unbound and CheckMarkGridSelection and Viewid keep their defaults.
                    Dim series As New CLS_SerieBAL
                    Dim serieinfo As List(Of CLS_SerieInfo) = series.GetSeries()
                    If (serieinfo IsNot Nothing AndAlso serieinfo.Count > 0) Then
                        Dim BAL As New CLS_FacturasFijasBAL
                        SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                        ' Verification, lookup loading and data loading all come before the
                        ' check-mark selection is created, so the selection wraps a view that
                        ' already has its data source.
                        BAL.VerifyFacturasFijas()
                        ' The periodicity lookup is bound before rows arrive, so the Periodicidad
                        ' column can show names for the stored codes.
                        LoadPeriodicidad()
                        LoadData()
                        CheckMarkGridSelection = New GridBandedCheckMarksSelection(FacturasFijasBandedGridView)

                        ' Configuration is read with the system connection string. Only
                        ' IdVistaFacturasFijas is used here, and it feeds TemplateId in the new
                        ' and edit dialogs.
                        Dim configBal As New CLS_GeneralConfigBAL With {.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}
                        Dim ginfo As CLS_GeneralConfigInfo = configBal.LoadGeneralConfiguracion()
                        Viewid = ginfo.IdVistaFacturasFijas
                    Else
                        MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
                    End If
                Catch ex As Exception
                    ' Any setup failure is shown with the handler name. Finally still re-enables
                    ' events, so the form remains usable.
                    MessageBox.Show(String.Format("xFEC840010_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the capture dialog on the fixed-invoice book in single-document mode with no document
    ''' number, so it starts a new document. The grid reloads only when the dialog returns OK.
    ''' </summary>
    Private Sub NuevaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NuevaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Abriendo el formulario de captura de documentos...")
                Dim book As New CLS_Book()
                Dim bookid As Integer = book.GetId("eFact_FacturasFijas")
                Using form As New xEBC110014
                    form.BookId = bookid
                    form.OnlyOneDocument = True
                    form.WindowState = FormWindowState.Maximized
                    If Viewid > 0 Then
                        form.TemplateId = Viewid
                    End If
                    If form.ShowDialog() = DialogResult.OK Then
                        LoadData()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("NuevaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Uses the same dialog as the new button, but DocumentNumber comes from the focused row's Id
    ''' cell, so an existing document opens. With no focused row nothing happens.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If (FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing) Then
                    Dim docid As Integer = CType(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn), Integer)
                    Dim book As New CLS_Book()
                    Dim bookid As Integer = book.GetId("eFact_FacturasFijas")
                    Using form As New xEBC110014
                        form.BookId = bookid
                        form.OnlyOneDocument = True
                        form.DocumentNumber = docid
                        If Viewid > 0 Then
                            form.TemplateId = Viewid
                        End If
                        form.WindowState = FormWindowState.Maximized
                        If form.ShowDialog() = DialogResult.OK Then
                            LoadData()
                        End If
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EditarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, the document is located by book info and number, deleted, and the grid
    ''' reloaded so the removed row disappears.
    ''' </summary>
    Private Sub EliminarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If (FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing) Then
                    Dim docid As Integer = CType(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn), Integer)
                    If MessageBox.Show(String.Format("Confirma que desea eliminar el documento {0}?", docid), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        SetProgramMessage("Buscando documento seleccionado...")
                        Dim book As New CLS_Book()
                        Dim binfo As CLS_BookInfo = book.GetBook("eFact_FacturasFijas")
                        Dim doc As New CLS_Book_Document(binfo)
                        doc.SetNumDocto(docid)
                        SetProgramMessage("Borramos el documento...")
                        doc.Delete()
                        MessageBox.Show("Documento borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        LoadData()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Moving focus to the ribbon takes it off the grid first, so an open cell editor
                ' ends its edit before Update writes the dataset.
                RibbonControl.Focus()
                BookDataset.Update()
                ' After a save, the user may close the form, and closing also triggers the layout
                ' save in FormClosing.
                If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Copies each checked document into the book behind a chosen series. It first checks that
    ''' documents are checked, that series exist and that the templates match, and then applies each
    ''' document's periodicity rules.
    ''' </summary>
    Private Sub AplicarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' CheckMarkGridSelection is created in Load only when series exist. Without series
                ' no document can be checked.
                If CheckMarkGridSelection IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                    If MessageBox.Show(String.Format("¿Confirma que desea aplicar los {0} documentos seleccionados?", CheckMarkGridSelection.SelectedCount), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        'Buscamos el serieid
                        Dim BAL As New CLS_SerieBAL()
                        Dim series As List(Of CLS_SerieInfo) = BAL.GetSeries()
                        If series IsNot Nothing AndAlso series.Count > 0 Then
                            ' The lookup lists series by their Serie text and returns the chosen
                            ' series' Id as its edit value.
                            Using form As New xFrmSimpleLookUpSelector()
                                form.InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                form.LabelControl.Text = "Serie:"
                                form.LookUpEdit.Properties.DataSource = series
                                form.LookUpEdit.Properties.DisplayMember = "Serie"
                                form.LookUpEdit.Properties.ValueMember = "Id"
                                form.LookUpEdit.Properties.Columns.Add(New LookUpColumnInfo("Serie"))
                                If form.ShowDialog(Me) = DialogResult.OK Then
                                    If form.LookUpEdit.EditValue IsNot Nothing Then
                                        Dim serieid As Integer = CType(form.LookUpEdit.EditValue, Integer)
                                        Dim serieinfo As CLS_SerieInfo = BAL.GetSerie(serieid)
                                        Dim book As New CLS_Book()
                                        Dim bookinfo As CLS_BookInfo = book.GetBook(serieinfo.BookId)
                                        Dim facturasfijasinfo As CLS_BookInfo = book.GetBook("eFact_FacturasFijas")
                                        ' The target book must share the fixed-invoice book's
                                        ' template. Otherwise nothing is copied and the user is
                                        ' asked to pick another series.
                                        If bookinfo.TemplateId = facturasfijasinfo.TemplateId Then
                                            XtraProgressControl1.Visible = True
                                            XtraProgressControl1.BringToFront()
                                            XtraProgressControl1.Reset()
                                            ' The checked rows are read once, so a check box clicked
                                            ' while DoEvents runs does not shift the rows applied.
                                            Dim selectedRows As New List(Of Object)
                                            For j As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                                                selectedRows.Add(CheckMarkGridSelection.GetSelectedRow(j))
                                            Next
                                            ' The progress maximum equals the snapshot count, and
                                            ' PerformStep runs for every row, including skipped
                                            ' ones, so the bar always reaches its end.
                                            XtraProgressControl1.MaxValue = selectedRows.Count
                                            Application.DoEvents()
                                            Dim successcount As Integer = 0
                                            For i As Integer = 0 To selectedRows.Count - 1
                                                SetProgramMessage(String.Format("Aplicando factura {0} de {1}...", (i + 1), selectedRows.Count))
                                                Dim doc As New CLS_Book_Document(facturasfijasinfo)
                                                doc.SetNumDocto(selectedRows(i)("num_doc"))
                                                ' Only the first header row is checked. A failing
                                                ' document shows its own message and is skipped
                                                ' without stopping the loop.
                                                If ValidateDocument(doc.dtEnc.Rows(0)) Then
                                                    ' The copy is made before the header fields below
                                                    ' are changed.
                                                    doc.CopyDocumentTo(bookinfo.Id)
                                                    doc.dtEnc.Rows(0)("UltimaEjecucion") = Now
                                                    ' The next date advances from the stored
                                                    ' SiguienteFecha when it holds a date, and from the
                                                    ' current time otherwise.
                                                    Dim siguientefecha As Date = Now
                                                    If Not IsDBNull(doc.dtEnc.Rows(0)("SiguienteFecha")) AndAlso IsDate(doc.dtEnc.Rows(0)("SiguienteFecha")) Then
                                                        siguientefecha = CDate(doc.dtEnc.Rows(0)("SiguienteFecha"))
                                                    End If
                                                    Dim periodicidad As String = doc.dtEnc.Rows(0)("Periodicidad").ToString()
                                                    ' Monthly from 31 January gives the last day of
                                                    ' February, because AddMonths clamps to the month's
                                                    ' end. Quarterly from 31 January gives 30 April,
                                                    ' annual adds one year and unico clears the date.
                                                    ' Any other code leaves SiguienteFecha unchanged.
                                                    Select Case periodicidad
                                                        Case "0" 'Mensual 
                                                            doc.dtEnc.Rows(0)("SiguienteFecha") = siguientefecha.AddMonths(1)
                                                        Case "1" 'anual
                                                            doc.dtEnc.Rows(0)("SiguienteFecha") = siguientefecha.AddYears(1)
                                                        Case "2" 'unico
                                                            doc.dtEnc.Rows(0)("SiguienteFecha") = DBNull.Value
                                                        Case "3" 'Trimestral
                                                            doc.dtEnc.Rows(0)("SiguienteFecha") = siguientefecha.AddMonths(3)
                                                    End Select
                                                    ' Save stores both new stamps. successcount counts
                                                    ' only documents that passed validation and were
                                                    ' saved.
                                                    doc.Save()
                                                    successcount += 1
                                                End If
                                                XtraProgressControl1.PerformStep()
                                                Application.DoEvents()
                                            Next
                                            ' The grid reloads once, after the loop. The count
                                            ' then reports copied documents: for example, 5
                                            ' checked with 2 blocked reports 3.
                                            LoadData()
                                            MessageBox.Show(String.Format("Proceso terminado correctamente. {0} documentos copiados.", successcount), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                ' Runs on every exit path, including a No answer or a failure. It hides the
                ' progress bar and clears all check marks, so the next apply starts from an empty
                ' selection.
                XtraProgressControl1.Visible = False
                If CheckMarkGridSelection IsNot Nothing Then
                    CheckMarkGridSelection.ClearSelection()
                End If
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Opens the grid view's built-in find panel for searching the loaded rows.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Habiltando el panel de búsqueda...")
                FacturasFijasBandedGridView.ShowFindPanel()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Opens the grid view's print preview of the rows as currently shown.
    ''' </summary>
    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Abiendo la vista preliminar...")
                FacturasFijasBandedGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Passes the whole grid control to CLS_Excel for export.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Exportando la hoja a excel...")
                CLS_Excel.ExportAndOpenExcelFile(PrefacturasGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Tracks which action the expand button performs next. It flips on each click, together with
    ''' the caption and image.
    ''' </summary>
    Private isExpanded As Boolean = False
    Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
        If Not isExpanded Then
            'if collapsed, now expand
            FacturasFijasBandedGridView.ExpandAllGroups()
            ExpandBarButtonItem.LargeImageIndex = 11
            ExpandBarButtonItem.Caption = "colapsar"
            isExpanded = True
        Else
            'if expanded, now collapse
            FacturasFijasBandedGridView.CollapseAllGroups()
            ExpandBarButtonItem.LargeImageIndex = 12
            ExpandBarButtonItem.Caption = "Expandir"
            isExpanded = False
        End If
    End Sub

    ''' <summary>
    ''' Enters description edit mode. It shows BarEditItem1 with the combined descriptions of the
    ''' checked documents, disables the grid, and attaches a CTRL_FacFija popup whose Acept and
    ''' Cancel events run AceptChanges and CancelChanges.
    ''' </summary>
    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As Object, e As ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Cursor = Cursors.WaitCursor
            If PrefacturasGridControl.DataSource IsNot Nothing Then
                If CheckMarkGridSelection.SelectedCount > 0 Then
                    ' Entry happens only while the editor is hidden, that is, when not already in
                    ' edit mode. CancelChanges hides it again so the mode can be re-entered.
                    If BarEditItem1.Visibility = BarItemVisibility.Never Then
                        ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Never
                        Dim bkbl = New CLS_Book()
                        Dim doc = New CLS_Book_Document(bkbl.GetBook("eFact_FacturasFijas"))
                        BarEditItem1.Visibility = BarItemVisibility.Always
                        PrefacturasGridControl.Enabled = False
                        ChangeDescriptionBarButtonItem.LargeImageIndex = 15

                        ChangeDescriptionBarButtonItem.Caption = "Terminar"


                        ' A new popup container and control are built, and new handlers attached,
                        ' on every entry into edit mode.
                        Dim _ctrlContainer As New PopupContainerControl
                        CTRL_FactFija = New CTRL_FacFija
                        CTRL_FactFija.Dock = DockStyle.Fill
                        _ctrlContainer.Size = New Size(370, 250)
                        _ctrlContainer.Controls.Add(CTRL_FactFija)
                        RepositoryItemPopupContainerEdit3.PopupControl = _ctrlContainer
                        AddHandler CTRL_FactFija.Acept, AddressOf AceptChanges
                        AddHandler CTRL_FactFija.Cancel, AddressOf CancelChanges
                        ' Only the first detail row of each checked document is read. For example,
                        ' descriptions A and B give A, a line break, then "* B"; a third, C, adds
                        ' another line break and "* C".
                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            doc.SetNumDocto(CheckMarkGridSelection.GetSelectedRow(i)("num_doc"))

                            If BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(BarEditItem1.EditValue) Then
                                BarEditItem1.EditValue = String.Format("{0}", doc.dtDet.Rows(0).Item("Descripcion"))
                            Else
                                BarEditItem1.EditValue = String.Format("{0}{1}* {2}",
                                                                        BarEditItem1.EditValue,
                                                                        vbNewLine,
                                                                        doc.dtDet.Rows(0).Item("Descripcion"))
                            End If

                        Next
                        ' The combined text is kept and handed to the control as its old text.
                        DbDescriptiontext = BarEditItem1.EditValue
                        CTRL_FactFija.SetOldText(DbDescriptiontext)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            ' Closes a wait form if one is visible; this handler itself opens none.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enters replace mode in the same way as the description button, using CTRL_ReemplazarTexto in
    ''' the second popup. The control is handed the check-mark selection, and its Acept and Cancel
    ''' events run Replacetext and CancelReplaceTetx.
    ''' </summary>
    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Cursor = Cursors.WaitCursor
            If PrefacturasGridControl.DataSource IsNot Nothing Then
                If CheckMarkGridSelection.SelectedCount > 0 Then
                    If ReplaceBarEditItem.Visibility = BarItemVisibility.Never Then
                        RemplaseBarButtonItem.Visibility = BarItemVisibility.Never
                        Dim bkbl = New CLS_Book()
                        Dim doc = New CLS_Book_Document(bkbl.GetBook("eFact_FacturasFijas"))
                        ReplaceBarEditItem.Visibility = BarItemVisibility.Always
                        PrefacturasGridControl.Enabled = False
                        RemplaseBarButtonItem.LargeImageIndex = 15

                        RemplaseBarButtonItem.Caption = "Terminar"
                        Dim _ctrlContainer As New PopupContainerControl
                        CTRL_Replacetext = New CTRL_ReemplazarTexto
                        CTRL_Replacetext.Dock = DockStyle.Fill
                        _ctrlContainer.Size = New Size(300, 150)
                        _ctrlContainer.Controls.Add(CTRL_Replacetext)
                        RepositoryItemPopupContainerEdit4.PopupControl = _ctrlContainer
                        AddHandler CTRL_Replacetext.Acept, AddressOf Replacetext
                        AddHandler CTRL_Replacetext.Cancel, AddressOf CancelReplaceTetx
                        CTRL_Replacetext.GridChekMarkSelection = CheckMarkGridSelection

                    End If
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

#End Region

#Region "Private"
    ''' <summary>
    ''' Rebuilds BookDataset with an empty filter, rebinds its header table and best-fits the
    ''' columns. It is called after every change so the grid shows stored data.
    ''' </summary>
    Private Sub LoadData()
        SetProgramMessage("Cargando las prefacturas fijas actuales...")
        BookDataset = New CLS_BookDataset("eFact_FacturasFijas", "")
        PrefacturasGridControl.DataSource = BookDataset.HeaderTable
        PrefacturasGridControl.RefreshDataSource()
        FacturasFijasBandedGridView.BestFitColumns()
    End Sub
    ''' <summary>
    ''' Builds the code-to-name table for the Periodicidad lookup: 0 Mensual, 1 Anual, 2 Unico, 3
    ''' Trimestral. These are the same codes the apply loop and ValidateDocument compare as strings.
    ''' </summary>
    Private Sub LoadPeriodicidad()
        SetProgramMessage("Se carga la tabla de periodicidad...")
        Dim dt As New DataTable("Periodicidad")
        dt.Columns.Add("Id", GetType(Integer))
        dt.Columns.Add("Nombre", GetType(String))
        Dim dr As DataRow = dt.NewRow
        dr(0) = 0
        dr(1) = "Mensual"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 1
        dr(1) = "Anual"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 2
        dr(1) = "Unico"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 3
        dr(1) = "Trimestral"
        dt.Rows.Add(dr)

        PeriodicidadRepositoryItemLookUpEdit.DataSource = dt
        PeriodicidadRepositoryItemLookUpEdit.DisplayMember = "Nombre"
        PeriodicidadRepositoryItemLookUpEdit.ValueMember = "Id"
    End Sub
    ''' <summary>
    ''' Decides whether a header row may be applied now. It shows a message and returns False on the
    ''' first rule the row breaks; a Nothing row returns False without a message.
    ''' </summary>
    Private Function ValidateDocument(Row As DataRow) As Boolean
        If Row Is Nothing Then
            Return False
        End If
        Dim periodicidad As String = Row("Periodicidad").ToString()
        Select Case periodicidad
            ' Monthly: blocked when the next date falls in a later month or year. A last run
            ' earlier in this same month also blocks.
            Case "0" 'Mensual
                If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                    Dim fecha As Date = Row("SiguienteFecha")
                    ' A later year, or a later month of this year, blocks. With today in March, a
                    ' next date in May of this year is blocked, while a next date in March is allowed.
                    If fecha.Year > Now.Year OrElse (fecha.Year = Now.Year AndAlso fecha.Month > Now.Month) Then
                        MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente mes.", Row("num_doc")))
                        Return False
                    End If
                End If
                If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                    Dim fecha As Date = Row("UltimaEjecucion")
                    If fecha.Year = Now.Year AndAlso fecha.Month = Now.Month Then
                        MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                        Return False
                    End If
                End If
            ' Annual: blocked when the next date is in a later year, or when the last run was
            ' anywhere in the current year, whatever the month.
            Case "1" 'anual
                If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                    Dim fecha As Date = Row("SiguienteFecha")
                    If fecha.Year > Now.Year Then
                        MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente año.", Row("num_doc")))
                        Return False
                    End If
                End If
                If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                    Dim fecha As Date = Row("UltimaEjecucion")
                    If fecha.Year = Now.Year Then
                        MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo año.", Row("num_doc")))
                        Return False
                    End If
                End If
            ' Unico: any recorded last run blocks, so such a document applies at most once. Its
            ' next date is not checked.
            Case "2" 'unico
                If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                    MessageBox.Show(String.Format("El documento {0} ya fue aplicado.", Row("num_doc")))
                    Return False
                End If
        End Select
        ' Codes other than 0, 1 and 2, including 3 (Trimestral), reach this line without any date
        ' check.
        Return True
    End Function
    ''' <summary>
    ''' Keeps rows whose SiguienteFecha falls from the start date through the whole final day. For
    ''' example, 1 March to 31 March keeps dates from 1 March 00:00 up to, but not including, 1
    ''' April 00:00, so a time late on 31 March still matches.
    ''' </summary>
    Private Sub FilterGrid()
        Try
            If InitialDateBarEditItem.EditValue IsNot Nothing AndAlso FinalDateBarEditItem.EditValue IsNot Nothing Then
                ' Dates are formatted as yyyyMMdd with the invariant culture. SQL Server reads
                ' that unseparated form the same under any language setting, so the cast does not
                ' depend on regional formats.
                Dim currentdate As String = CDate(InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                Dim finaldate As String = CDate(FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                BookDataset = New CLS_BookDataset("eFact_FacturasFijas", $"SiguienteFecha >= cast('{currentdate}' as datetime) and SiguienteFecha < dateadd(day, 1, cast('{finaldate}' as datetime))")
                PrefacturasGridControl.DataSource = BookDataset.HeaderTable
                PrefacturasGridControl.RefreshDataSource()
                FacturasFijasBandedGridView.BestFitColumns()
            End If
        Catch ex As Exception
            ' Only the message is carried to the caller, which shows it.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The current description popup control, replaced on every entry into description mode.
    ''' </summary>
    Private CTRL_FactFija As CTRL_FacFija
    ''' <summary>
    ''' When the control's configuration is valid and the editor is not blank, and after
    ''' confirmation, the control's new text is written into the first detail row of every checked
    ''' document. Each document is saved under a wait form.
    ''' </summary>
    Private Sub AceptChanges()

        If CTRL_FactFija.ConfigurationIsValid Then
            If Not String.IsNullOrWhiteSpace(BarEditItem1.EditValue) Then
                If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' The wait form is closed and disposed in Finally, so it does not stay on
                    ' screen if a save fails.
                    Dim _spl = New SplashScreenManager(Me, GetType(WaitForm1), False, False)
                    Try
                        _spl.ShowWaitForm()
                        _spl.SetWaitFormCaption("Esperando conexion")
                        _spl.SetWaitFormDescription("Cambiando descripciones...")
                        Dim bkbl = New CLS_Book()
                        Dim doc = New CLS_Book_Document(bkbl.GetBook("eFact_FacturasFijas"))
                        ' The editor value is replaced by the control's new text before the loop,
                        ' so every checked document receives the same text.
                        BarEditItem1.EditValue = CTRL_FactFija.getNewtext()
                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            _spl.SetWaitFormCaption($"Modificando {i + 1} de {CheckMarkGridSelection.SelectedCount}")
                            ' DoEvents lets the wait form caption repaint between saves.
                            System.Windows.Forms.Application.DoEvents()

                            'edit the field of row
                            doc.SetNumDocto(CheckMarkGridSelection.GetSelectedRow(i)("num_doc"))
                            doc.dtDet.Rows(0).Item("Descripcion") = BarEditItem1.EditValue
                            'save the changes
                            doc.Save()
                        Next
                    Finally
                        If _spl.IsSplashFormVisible Then
                            _spl.CloseWaitForm()
                        End If
                        _spl.Dispose()
                        _spl = Nothing
                    End Try
                End If
                ' Reached after either answer to the confirmation, so declining also leaves edit
                ' mode.
                CancelChanges()
            End If
            ' Closes the popup when it has an owner editor, both after leaving edit mode and when
            ' the editor text was blank.
            If CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit) IsNot Nothing Then
                CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit).ClosePopup()
            End If
        Else
            MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
        End If
    End Sub
    ''' <summary>
    ''' Leaves description mode. It restores the button, hides and clears the editor, re-enables the
    ''' grid, closes the popup and empties DbDescriptiontext. It is called from AceptChanges and
    ''' from the control's Cancel event.
    ''' </summary>
    Private Sub CancelChanges()
        BarEditItem1.EditValue = String.Empty
        ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Always
        If CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit) IsNot Nothing Then
            CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit).ClosePopup()
        End If
        BarEditItem1.Visibility = BarItemVisibility.Never
        PrefacturasGridControl.Enabled = True
        ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"
        BarEditItem1.EditValue = Nothing
        DbDescriptiontext = String.Empty
    End Sub
    ''' <summary>
    ''' The current replace popup control, replaced on every entry into replace mode.
    ''' </summary>
    Private CTRL_Replacetext As CTRL_ReemplazarTexto
    ''' <summary>
    ''' Runs on the replace control's Acept event. It shows the completion message only when
    ''' itSaveInfo is False, and then leaves replace mode.
    ''' </summary>
    Private Sub Replacetext()
        If Not CTRL_Replacetext.itSaveInfo Then
            MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CancelReplaceTetx()
    End Sub
    ''' <summary>
    ''' Leaves replace mode. It clears the control, swaps the edit item back for the button,
    ''' re-enables the grid and closes the popup when it has an owner editor.
    ''' </summary>
    Private Sub CancelReplaceTetx()
        CTRL_Replacetext.CleanControls()
        ReplaceBarEditItem.Visibility = BarItemVisibility.Never
        RemplaseBarButtonItem.Visibility = BarItemVisibility.Always
        PrefacturasGridControl.Enabled = True
        RemplaseBarButtonItem.LargeImageIndex = 16
        RemplaseBarButtonItem.Caption = "Reemplazar texto"
        ReplaceBarEditItem.EditValue = Nothing
        If CType(RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit) IsNot Nothing Then
            CType(RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit, DevExpress.XtraEditors.PopupBaseEdit).ClosePopup()
        End If
    End Sub
#End Region

End Class
End Namespace
