' Shows the documents of the "eFact_FacturasFijas" book in a banded grid with check marks, and
' lets the user create, edit, delete, filter by next date, save grid edits, and copy the checked
' documents into the book of a chosen folio series while advancing each one's next date by its
' periodicity. Load runs once: it requires at least one series, verifies the book, fills the
' periodicity lookup, loads the data and only then attaches the check-mark selection. BookDataset
' is the shared state: LoadData and FilterGrid replace it, the grid binds to its HeaderTable, and
' Save writes it back. Most handlers share the same guard: they clear bEnableEvents and show a
' wait cursor while working, and restore both in Finally. Description change and text replacement
' are two-step modes: a button click disables the grid and opens a popup control, and that
' control's Acept and Cancel events run the methods that apply the change and leave the mode.
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA.Forms.Generic
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace Forms
Public Class xFEC840011
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Replaced on every LoadData or FilterGrid call, so edits made in the grid and not yet written
    ''' by SaveBarButtonItem are lost on reload.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Created only in Load, and only when at least one folio series exists; until then it is
    ''' Nothing, which AplicarBarButtonItem checks before use.
    ''' </summary>
    Private CheckMarkGridSelection As GridBandedCheckMarksSelection
    ''' <summary>
    ''' Resolved against the current directory when the form is constructed; Load restores the grid
    ''' layout from this file and FormClosing overwrites it.
    ''' </summary>
    Dim LayoutPath As String = String.Format("{0}\{1}", System.Environment.CurrentDirectory, "eFact_Fijas.xml")
    ''' <summary>
    ''' Zero means no template override; Load fills it from the general configuration, and the New
    ''' and Edit dialogs receive it as TemplateId only when it is positive.
    ''' </summary>
    Dim Viewid As Integer = 0
    ''' <summary>
    ''' Holds the combined descriptions captured when description mode starts; it is handed to
    ''' CTRL_FactFija as the old text and cleared by CancelChanges.
    ''' </summary>
    Dim DbDescriptiontext As String = String.Empty
    ''' <summary>
    ''' Built anew each time description mode starts, and its Acept and Cancel events are wired to
    ''' AceptChanges and CancelChanges.
    ''' </summary>
    Private CTRL_FactFija As CTRL_FacFija
    ''' <summary>
    ''' Built anew each time replace mode starts, and its Acept and Cancel events are wired to
    ''' Replacetext and CancelReplaceTetx.
    ''' </summary>
    Private CTRL_Replacetext As CTRL_ReemplazarTexto

    ''' <summary>
    ''' Handles both date editors, so changing either bound re-runs FilterGrid, which only acts once
    ''' both dates hold a value; any error is rethrown by FilterGrid and shown here.
    ''' </summary>
    Private Sub InitialDateBarEditItem_EditValueChanged(sender As Object, e As EventArgs) Handles InitialDateBarEditItem.EditValueChanged, FinalDateBarEditItem.EditValueChanged
        Cursor = Cursors.WaitCursor

        Try
            Call FilterGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Reloads the whole book with no condition, undoing any date filter applied through
    ''' FilterGrid.
    ''' </summary>
    Private Sub AllBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AllBarButtonItem.ItemClick

        Call LoadData()

    End Sub

    ''' <summary>
    ''' Saving the layout on every close is what lets the next Load restore column order and widths
    ''' from LayoutPath.
    ''' </summary>
    Private Sub xFEC840010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)

    End Sub

    ''' <summary>
    ''' bStart makes the body run only once, and clearing bEnableEvents keeps the other guarded
    ''' handlers from running while the data is being loaded.
    ''' </summary>
    Private Sub xFEC840010_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False

                Cursor = Cursors.WaitCursor
                Application.DoEvents()

                FormNameBarStaticItem.Caption = Name
                UserNameBarStaticItem.Caption = ""

                Try

                    ' The form is made visible before the slower steps so the status messages set
                    ' below can be seen.
                    Show()
                    Size = New Size(790, 580)

                    ' When no layout file exists yet, the current grid layout is written to it, so
                    ' every later load has a file to restore from.
                    If System.IO.File.Exists(LayoutPath) Then
                        Me.FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
                    Else
                        Me.FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)

                    End If

                    Dim Facturabal As New BusinessLayer.CLS_SerieBAL
                    Dim series As List(Of CLS_SerieInfo) = Facturabal.GetSeries

                    ' Without series nothing is loaded and CheckMarkGridSelection and Viewid keep
                    ' their initial values, so applying documents stays unavailable.
                    If series IsNot Nothing AndAlso series.Count > 0 Then
                        Dim _facturasfijas As New BusinessLayer.CLS_FacturasFijasBAL

                        SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                        ' The book check runs before LoadData so it precedes the first read of
                        ' "eFact_FacturasFijas".
                        _facturasfijas.VerifyFacturasFijas()
                        ' The periodicity lookup is filled before binding the data so the
                        ' Periodicidad column can show names instead of codes.
                        Call LoadPeriodicidad()

                        Call LoadData()

                        ' The check-mark selection is attached after the first LoadData has bound
                        ' the grid.
                        CheckMarkGridSelection = New GridBandedCheckMarksSelection(FacturasFijasBandedGridView)
                        Dim _generalconfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL() With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.LoadGeneralConfiguracion
                        Viewid = _generalconfig.IdVistaFacturasFijas

                    Else
                        MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
                    End If

                Catch ex As Exception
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
    ''' Opens the capture dialog for a new document of the book; OnlyOneDocument is set and no
    ''' DocumentNumber is given, and the grid is reloaded only when the dialog returns OK.
    ''' </summary>
    Private Sub NuevaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NuevaBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Abriendo el formulario de captura de documentos...")
                ' The book id is looked up by name on every click rather than cached.
                Dim BookId As Integer = New CLS_Book().GetId("eFact_FacturasFijas")

                Using Newform As New xEBC110014() With {.BookId = BookId, .OnlyOneDocument = True}
                    Newform.WindowState = FormWindowState.Maximized
                    If Viewid > 0 Then Newform.TemplateId = Viewid
                    If Newform.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Call LoadData()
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
    ''' Opens the same capture dialog as New, but passes the focused row's IdGridColumn value as
    ''' DocumentNumber; with no focused row nothing happens.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim Id As Integer = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))

                    Dim BookId As Integer = New CLS_Book().GetId("eFact_FacturasFijas")

                    Using Newform As New xEBC110014() With {.BookId = BookId, _
                                                            .OnlyOneDocument = True, _
                                                            .DocumentNumber = Id}
                        If Viewid > 0 Then Newform.TemplateId = Viewid
                        Newform.WindowState = FormWindowState.Maximized
                        If Newform.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Call LoadData()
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
    ''' Deletes the focused row's document after a Yes confirmation; the document is loaded by
    ''' number into a CLS_Book_Document bound to the book, deleted, and the grid is reloaded.
    ''' </summary>
    Private Sub EliminarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim numdoc As Integer = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))

                    If MessageBox.Show(String.Format("Confirma que desea eliminar el documento {0}?", numdoc), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                        SetProgramMessage("Buscando documento seleccionado...")
                        Dim _bookinfo As CLS_BookInfo = New CLS_Book().GetBook("eFact_FacturasFijas")
                        Dim _bookdocument As New CLS_Book_Document(_bookinfo)
                        _bookdocument.SetNumDocto(numdoc)
                        SetProgramMessage("Borramos el documento...")
                        _bookdocument.Delete()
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

    ''' <summary>
    ''' Writes the bound HeaderTable back through BookDataset.Update, then offers to close the form.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' Moving focus off the grid lets an open cell editor post its value into the table
                ' before Update runs.
                RibbonControl.Focus()

                BookDataset.Update()
                If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    Close()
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
    ''' Copies every checked document into the book of a series the user picks, after validating
    ''' each one's dates, then records the run and moves each document's SiguienteFecha forward
    ''' according to its periodicity.
    ''' </summary>
    Private Sub AplicarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                'Si hay algún registro checado entonces
                If CheckMarkGridSelection IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 Then
                    ' The count in the question is the number of checked rows, which is also the
                    ' number of documents the loop below processes.
                    If MessageBox.Show(String.Format("¿Confirma que desea aplicar los {0} documentos seleccionados?", CheckMarkGridSelection.SelectedCount), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                        'Se checa si hay series
                        Dim _seriebal As New BusinessLayer.CLS_SerieBAL
                        ' Series are read again here, since the lookup below needs them as its
                        ' data source.
                        Dim series As List(Of CLS_SerieInfo) = _seriebal.GetSeries

                        If series IsNot Nothing AndAlso series.Count > 0 Then

                            Using _form As New xFrmSimpleLookUpSelector
                                _form.InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                _form.LabelControl.Text = "Serie:"
                                ' The lookup shows the Serie text and returns the series Id as
                                ' EditValue.
                                _form.LookUpEdit.Properties.DataSource = series
                                _form.LookUpEdit.Properties.DisplayMember = "Serie"
                                _form.LookUpEdit.Properties.ValueMember = "Id"
                                _form.LookUpEdit.Properties.Columns.Add(New LookUpColumnInfo("Serie"))

                                If _form.ShowDialog(Me) = DialogResult.OK Then
                                    'Tomamos la serie seleccionada
                                    If _form.LookUpEdit.EditValue IsNot Nothing Then

                                        'Tomamos su identificador y obtenemos el id del book al que corresponde
                                        Dim idserie As Integer = CInt(_form.LookUpEdit.EditValue)
                                        ' The chosen series leads to its book through BookId; that
                                        ' book is the copy target.
                                        Dim serieinfo As CLS_SerieInfo = _seriebal.GetSerie(idserie)
                                        Dim _book As New CLS_Book
                                        Dim bookinfo As CLS_BookInfo = _book.GetBook(serieinfo.BookId)
                                        Dim bookfacturasfijas As CLS_BookInfo = _book.GetBook("eFact_FacturasFijas")

                                        ' Copying goes ahead only when the target book and the
                                        ' fixed-invoice book share a TemplateId; otherwise a
                                        ' message asks for another series and nothing is copied.
                                        If bookinfo.TemplateId = bookfacturasfijas.TemplateId Then

                                            'Se procede a realizar el proceso de aplicacion de facturas
                                            XtraProgressControl1.Visible = True
                                            XtraProgressControl1.BringToFront()
                                            XtraProgressControl1.Reset()
                                            ' The checked rows are read once, so a check box clicked
                                            ' while DoEvents runs does not shift the rows applied.
                                            Dim selectedRows As New List(Of Object)
                                            For j As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                                                selectedRows.Add(CheckMarkGridSelection.GetSelectedRow(j))
                                            Next
                                            ' The progress bar gets one step per checked row,
                                            ' whether or not that row passes validation.
                                            XtraProgressControl1.MaxValue = selectedRows.Count
                                            Application.DoEvents()

                                            Dim TotalArchivos As Integer = 0

                                            For i = 0 To selectedRows.Count - 1
                                                'notificamos la factura con la que estamos
                                                SetProgramMessage(String.Format("Aplicando factura {0} de {1}...", i + 1, selectedRows.Count))
                                                ' A fresh document object per row; after SetNumDocto
                                                ' its dtEnc.Rows(0) is that document's header, which
                                                ' both validation and the date update use.
                                                Dim bookdocumentbal As New CLS_Book_Document(bookfacturasfijas)
                                                bookdocumentbal.SetNumDocto(CInt(selectedRows(i)("num_doc")))

                                                'validamos que se haga la aplicacion con fecha correcta
                                                If ValidateDocument(bookdocumentbal.dtEnc.Rows(0)) Then
                                                    ' The copy happens before the header dates change,
                                                    ' and a row failing ValidateDocument is skipped
                                                    ' without being counted in TotalArchivos.
                                                    bookdocumentbal.CopyDocumentTo(bookinfo.Id)

                                                    'modificamos la ultima ejecucion con la fecha actual
                                                    bookdocumentbal.dtEnc.Rows(0)("UltimaEjecucion") = Now
                                                    'modificamos la siguiente fecha
                                                    Dim NextDate As DateTime = Now


                                                    ' The new date is built from the stored
                                                    ' SiguienteFecha when it is a valid date, otherwise
                                                    ' from the current time, so a missed period moves
                                                    ' forward by one step and does not jump to today.
                                                    If Not IsDBNull(bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha")) AndAlso IsDate(bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha")) Then
                                                        NextDate = CDate(bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha"))
                                                    End If

                                                    ' Codes match LoadPeriodicidad: 0 adds one month, 1
                                                    ' one year, 3 three months, and 2 clears the date;
                                                    ' any other value leaves SiguienteFecha unchanged.
                                                    ' AddMonths clamps to the month's last day, so a
                                                    ' quarterly document dated the 31st of January moves
                                                    ' to the 30th of April.
                                                    Select Case bookdocumentbal.dtEnc.Rows(0)("Periodicidad").ToString
                                                        Case "0"
                                                            bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha") = NextDate.AddMonths(1)
                                                        Case "1"
                                                            bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha") = NextDate.AddYears(1)
                                                        Case "2"
                                                            bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha") = System.DBNull.Value
                                                        Case "3"
                                                            bookdocumentbal.dtEnc.Rows(0)("SiguienteFecha") = NextDate.AddMonths(3)
                                                    End Select

                                                    'Guarda la informacion del documento
                                                    bookdocumentbal.Save()
                                                    ' Counts only documents actually copied and saved;
                                                    ' this is the number reported at the end.
                                                    TotalArchivos += 1

                                                End If

                                                XtraProgressControl1.PerformStep()
                                                ' Lets the progress bar and the status message
                                                ' repaint between documents.
                                                Application.DoEvents()

                                            Next

                                            ' Reloading shows the new UltimaEjecucion and
                                            ' SiguienteFecha values of the processed rows.
                                            Call LoadData()
                                            MessageBox.Show(String.Format("Proceso terminado correctamente. {0} documentos copiados.", TotalArchivos), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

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
                ' Runs on every exit path, so after success, cancel or error the progress control
                ' is hidden and all check marks are cleared.
                XtraProgressControl1.Visible = False
                If CheckMarkGridSelection IsNot Nothing Then CheckMarkGridSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Opens the grid's find panel for searching inside the loaded rows.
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
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows the grid's print preview, using its current layout.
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
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Exportando la hoja a excel...")

                ' Exports the grid control to an Excel file and opens it.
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
    ''' Tracks the state shown by ExpandBarButtonItem; image index 11 pairs with the collapse
    ''' caption and 12 with the expand caption.
    ''' </summary>
    Private isExpanded As Boolean = False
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
    ''' Enters description mode: only when data is bound, rows are checked and BarEditItem1 is
    ''' hidden, meaning the mode is not already active. The grid is disabled until AceptChanges or
    ''' CancelChanges restores it.
    ''' </summary>
    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Cursor = Cursors.WaitCursor
            'Comprobamos que la grilla tenga cargada información y que la grilla tenga registros checados y que no estemos en modo de edición de la descripción
            If PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 AndAlso BarEditItem1.Visibility = BarItemVisibility.Never Then
                ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Never
                Dim BAL As New CLS_Book
                Dim Bookdocument As New CLS_Book_Document(BAL.GetBook("eFact_FacturasFijas"))

                BarEditItem1.Visibility = BarItemVisibility.Always
                PrefacturasGridControl.Enabled = False

                ChangeDescriptionBarButtonItem.LargeImageIndex = 15
                ChangeDescriptionBarButtonItem.Caption = "Terminar"

                'Creamos un nuevo popupcontrol caja de texto
                Dim _popupcontrol As New PopupContainerControl
                CTRL_FactFija = New CTRL_FacFija
                CTRL_FactFija.Dock = DockStyle.Fill
                _popupcontrol.Size = New Size(370, 250)
                _popupcontrol.Controls.Add(CTRL_FactFija)
                ' The popup with CTRL_FactFija is built on each entry and attached to the editor
                ' that BarEditItem1 shows.
                RepositoryItemPopupContainerEdit3.PopupControl = _popupcontrol
                AddHandler CTRL_FactFija.Acept, AddressOf AceptChanges
                AddHandler CTRL_FactFija.Cancel, AddressOf CancelChanges


                'verificamos que los registros seleccionados tengan el mismo comentario.
                For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                    ' One document object is reused; each SetNumDocto loads the next checked
                    ' document, and only the first detail row's Descripcion is read.
                    Bookdocument.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))
                    ' The first description is taken as is and later ones are appended on a new
                    ' line after "* "; checked rows with descriptions A and B give "A", a line
                    ' break, then "* B".
                    If BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(CStr(BarEditItem1.EditValue)) Then
                        BarEditItem1.EditValue = String.Format("{0}", Bookdocument.dtDet.Rows(0)("Descripcion"))
                    Else
                        BarEditItem1.EditValue = String.Format("{0}{1}* {2}", BarEditItem1.EditValue, vbNewLine, Bookdocument.dtDet.Rows(0)("Descripcion"))
                    End If
                Next

                'Este texto servira unicamente para saber si hubo cambios o no,es como una base, por cuestiones tecnicas no teniamos caja de texto a la
                'cual le pudieramos consultar los datos, solo devolvia string.empty en texto
                DbDescriptiontext = CStr(BarEditItem1.EditValue)
                ' The combined text becomes the control's old text, which it can compare with what
                ' the user types.
                CTRL_FactFija.SetOldText(DbDescriptiontext)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            ' Closes any wait form the shared splash manager may be showing.
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Enters replace mode under the same conditions as description mode, but with
    ''' CTRL_ReemplazarTexto in the popup; the grid stays disabled until Replacetext or
    ''' CancelReplaceTetx runs.
    ''' </summary>
    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Cursor = Cursors.WaitCursor
            'Comprobamos que la grilla tenga cargada información y que la grilla tenga registros checados y que no estemos en modo de reemplazo
            If PrefacturasGridControl.DataSource IsNot Nothing AndAlso CheckMarkGridSelection.SelectedCount > 0 AndAlso ReplaceBarEditItem.Visibility = BarItemVisibility.Never Then
                RemplaseBarButtonItem.Visibility = BarItemVisibility.Never
                Dim BAL As New CLS_Book
                Dim Bookdocument As New CLS_Book_Document(BAL.GetBook("eFact_FacturasFijas"))

                ReplaceBarEditItem.Visibility = BarItemVisibility.Always
                PrefacturasGridControl.Enabled = False

                RemplaseBarButtonItem.LargeImageIndex = 15
                RemplaseBarButtonItem.Caption = "Terminar"

                'Creamos un nuevo popupcontrol caja de texto
                Dim _popupcontrol As New PopupContainerControl
                CTRL_Replacetext = New CTRL_ReemplazarTexto
                CTRL_Replacetext.Dock = DockStyle.Fill
                _popupcontrol.Size = New Size(300, 150)
                _popupcontrol.Controls.Add(CTRL_Replacetext)
                RepositoryItemPopupContainerEdit4.PopupControl = _popupcontrol
                AddHandler CTRL_Replacetext.Acept, AddressOf Replacetext
                AddHandler CTRL_Replacetext.Cancel, AddressOf CancelReplaceTetx

                ' The control receives the check-mark selection itself, so it works on the checked
                ' rows directly.
                CTRL_Replacetext.GridChekMarkSelection = CheckMarkGridSelection

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

#Region "Functions"

    ''' <summary>
    ''' An empty condition loads every document of the book; the new dataset's HeaderTable becomes
    ''' the grid's data source and the columns are refitted to it.
    ''' </summary>
    Private Sub LoadData()
        SetProgramMessage("Cargando las prefacturas fijas actuales...")
        'cargamso las facturas fijas en el dataset detable
        BookDataset = New CLS_BookDataset("eFact_FacturasFijas", "")
        PrefacturasGridControl.DataSource = BookDataset.HeaderTable
        PrefacturasGridControl.RefreshDataSource()
        FacturasFijasBandedGridView.BestFitColumns()
    End Sub

    'Se carga la tabla de periodicidad
    Private Sub LoadPeriodicidad()
        SetProgramMessage("Se carga la tabla de periodicidad...")
        ' These ids are the Periodicidad codes that ValidateDocument and AplicarBarButtonItem test
        ' as strings "0" to "3".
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

        ' Binds the grid's lookup editor so stored integer codes display as these names.
        PeriodicidadRepositoryItemLookUpEdit.DataSource = dt
        PeriodicidadRepositoryItemLookUpEdit.DisplayMember = "Nombre"
        PeriodicidadRepositoryItemLookUpEdit.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' Returns True when a document may be applied now, showing a message naming num_doc for each
    ''' refusal; a Nothing row returns False.
    ''' </summary>
    Private Function ValidateDocument(Row As DataRow) As Boolean
        If Row IsNot Nothing Then
            'validamos emptily o dbnull

            Select Case Row("Periodicidad").ToString
                ' Monthly: refused when SiguienteFecha falls in a later month or year, or when
                ' UltimaEjecucion is in the current month; with today in March, a next date in
                ' April of this year blocks but one in March or earlier passes.
                Case "0"
                    'Recurrente
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim siguientefecha As DateTime = Row("SiguienteFecha")
                        If (siguientefecha.Year > Now.Year OrElse (siguientefecha.Year = Now.Year AndAlso siguientefecha.Month > Now.Month)) Then
                            MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente mes.", Row("num_doc")))
                            Return False
                        End If
                    End If


                    'Ultima ejecucion
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        'validamos si esta dentro del mes, de ser así entonces habría un error -> false
                        Dim ultimaejecucion As DateTime = Row("UltimaEjecucion")
                        If ultimaejecucion.Year = Now.Year AndAlso ultimaejecucion.Month = Now.Month Then
                            MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                            Return False
                        End If
                    End If

                ' Annual: refused when SiguienteFecha is in a later year or when UltimaEjecucion
                ' is in the current year; months are ignored.
                Case "1"
                    'Anual
                    If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                        Dim siguientefecha As DateTime = Row("SiguienteFecha")
                        If (siguientefecha.Year > Now.Year) Then
                            MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente año.", Row("num_doc")))
                            Return False
                        End If
                    End If


                    'Ultima ejecucion
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        'validamos si esta dentro del año, de ser así entonces habría un error -> false
                        Dim Ultimaejecucion As DateTime = Row("UltimaEjecucion")
                        If (Ultimaejecucion.Year = Now.Year) Then
                            MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo año.", Row("num_doc")))
                            Return False
                        End If
                    End If

                ' Single: refused once UltimaEjecucion holds a date, since AplicarBarButtonItem
                ' sets it on the first run.
                Case "2"
                    'Unico
                    'Siguiente fecha no aplica en este tipo de documento
                    'Ultima ejecucion. En este caso, si ya tiene fecha de ultima ejecucion entonces ya se aplicó
                    If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                        MessageBox.Show(String.Format("El documento {0} ya fue aplicado.", Row("num_doc")))
                        Return False
                    End If
                ' Any other code, including 3 for quarterly, gets no date check and is accepted.
                Case Else
                    'Otro caso
            End Select

            Return True
        End If

        Return False

    End Function

    Private Sub FilterGrid()
        Try

            ' Both dates are required; with only one set, the grid keeps its current data. Both
            ' bounds are inclusive days: anything before the day after the final date is in range.
            If InitialDateBarEditItem.EditValue IsNot Nothing AndAlso FinalDateBarEditItem.EditValue IsNot Nothing Then
                ' Both dates are written as year, month and day digits with no separators under
                ' the invariant culture, so the cast in the condition reads them the same way on
                ' any machine locale.
                Dim FechaInicial As String = CDate(InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                Dim FechaFinal As String = CDate(FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
                ' The condition is passed as text to CLS_BookDataset and filters on
                ' SiguienteFecha; the grid is then rebound just as in LoadData.
                BookDataset = New CLS_BookDataset("eFact_FacturasFijas", String.Format("SiguienteFecha >= cast('{0}' as datetime) and SiguienteFecha < dateadd(day, 1, cast('{1}' as datetime))", FechaInicial, FechaFinal))
                PrefacturasGridControl.DataSource = BookDataset.HeaderTable
                PrefacturasGridControl.RefreshDataSource()
                FacturasFijasBandedGridView.BestFitColumns()
            End If


        Catch ex As Exception
            ' Only the message is kept and rethrown, and the date-change handler shows it to the
            ' user.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on CTRL_FactFija.Acept. If the control reports an invalid configuration only a message
    ''' is shown; if BarEditItem1 is blank nothing is saved and the mode stays active, but the popup
    ''' still closes.
    ''' </summary>
    Private Sub AceptChanges()
        If CTRL_FactFija.ConfigurationIsValid Then
            'Si hay un valor para cambiar
            If Not String.IsNullOrWhiteSpace(CStr(BarEditItem1.EditValue)) Then
                'Confirmamos que en realidad desee realizar el cambio
                If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' A local splash manager shows progress and is disposed in Finally, even when
                    ' a save fails.
                    Dim rm = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WinForms.WaitForm1), False, False)
                    Try
                        rm.ShowWaitForm()
                        rm.SetWaitFormCaption("Esperando conexion")
                        rm.SetWaitFormDescription("Cambiando descripciones...")

                        Dim BAL As New CLS_Book
                        Dim Bookdocument As New CLS_Book_Document(BAL.GetBook("eFact_FacturasFijas"))
                        ' The control's new text replaces the combined preview and is the single
                        ' value written to every checked document.
                        BarEditItem1.EditValue = CTRL_FactFija.getNewtext
                        'Recorremos las filas seleccionadas y cambiamos el comentario
                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            rm.SetWaitFormCaption(String.Format("Modificando {0} de {1}", i + 1, CheckMarkGridSelection.SelectedCount))
                            Application.DoEvents()
                            Bookdocument.SetNumDocto(CInt(CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))
                            ' Only the first detail row of each document gets the new Descripcion,
                            ' mirroring the row that was read when the mode started.
                            Bookdocument.dtDet.Rows(0)("Descripcion") = BarEditItem1.EditValue
                            Bookdocument.Save()
                        Next

                    Finally
                        If rm.IsSplashFormVisible Then
                            rm.CloseWaitForm()
                        End If
                        rm.Dispose()
                        rm = Nothing
                    End Try
                End If
                ' The mode is left whether or not the user confirmed, so answering No discards the
                ' typed text.
                CancelChanges()
            End If

            'Si hay algún control del popup entonces lo cerramos
            If RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit IsNot Nothing Then
                RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
            End If
        Else
            MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
        End If


    End Sub
    ''' <summary>
    ''' Leaves description mode: it restores the button with image index 13 and its caption, hides
    ''' BarEditItem1, re-enables the grid and clears the text and its baseline.
    ''' </summary>
    Private Sub CancelChanges()
        BarEditItem1.EditValue = String.Empty
        ChangeDescriptionBarButtonItem.Visibility = BarItemVisibility.Always
        'Si hay algún control del popup entonces lo cerramos
        If RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit IsNot Nothing Then
            RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit.ClosePopup()
        End If
        BarEditItem1.Visibility = BarItemVisibility.Never
        PrefacturasGridControl.Enabled = True

        ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"

        BarEditItem1.EditValue = Nothing
        DbDescriptiontext = String.Empty
    End Sub

    ''' <summary>
    ''' Runs on CTRL_ReemplazarTexto.Acept; the completion message appears only when the control's
    ''' itSaveInfo is False, and the mode is left in either case.
    ''' </summary>
    Private Sub Replacetext()
        If Not CTRL_Replacetext.itSaveInfo Then
            MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CancelReplaceTetx()
    End Sub
    ''' <summary>
    ''' Leaves replace mode: it clears the control's inputs, restores the button with image index 16
    ''' and its caption, re-enables the grid and closes the popup if it is still open.
    ''' </summary>
    Private Sub CancelReplaceTetx()
        CTRL_Replacetext.CleanControls()
        ReplaceBarEditItem.Visibility = BarItemVisibility.Never
        RemplaseBarButtonItem.Visibility = BarItemVisibility.Always
        PrefacturasGridControl.Enabled = True
        RemplaseBarButtonItem.LargeImageIndex = 16
        RemplaseBarButtonItem.Caption = "Reemplazar texto"
        ReplaceBarEditItem.EditValue = Nothing
        If RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit IsNot Nothing Then
            RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit.ClosePopup()
        End If
    End Sub
#End Region
End Class
End Namespace
