' Runs the ribbon buttons of a form that lists fixed invoices in a DevExpress banded grid. Each
' checked row can be applied as a copy into a chosen series, which then moves the source row's
' schedule forward. Other buttons open the find panel, the print preview and an Excel export,
' expand or collapse groups, and open popup panels that change descriptions or replace text across
' the checked rows. Most handlers share the bEnableEvents flag as a re-entry guard.
' CheckMarkGridSelection supplies the checked rows, and LoadData rebinds the grid after an apply
' run. The periodicity codes 0 to 4 built in LoadPeriodicidad are the same codes the apply loop
' uses to compute the next date.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace Forms
Partial Public Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Definicione InLine

    'indicamos cuando esta expandido

    'Eventos InLine
    Private Sub AplicarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AplicarBarButtonItem.ItemClick
        ' The flag is cleared for the whole run and restored in Finally, so a second click is
        ' ignored while Application.DoEvents pumps messages. That includes the message boxes
        ' inside the loop.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' A missing selection object or zero checked rows skips straight to the "select
                ' documents" message. No series lookup or dialog is opened.
                If Me.CheckMarkGridSelection IsNot Nothing AndAlso Me.CheckMarkGridSelection.SelectedCount > 0 Then
                    If MessageBox.Show(String.Format("¿Confirma que desea aplicar los {0} documentos seleccionados?", Me.CheckMarkGridSelection.SelectedCount), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        Dim businessFactory As New BusinessLayer.CLS_SerieBAL

                        ' A Nothing or empty series list ends the action with the "configure
                        ' folios" message before any dialog is shown.
                        Dim SeriesList As List(Of CLS_SerieInfo) = businessFactory.GetSeries

                        If SeriesList IsNot Nothing AndAlso SeriesList.Count > 0 Then
                            ' The Using block disposes the selector dialog once the apply run or
                            ' any of its messages has finished.
                            Using xFrmSLS As New PROCNASA.Forms.Generic.xFrmSimpleLookUpSelector
                                xFrmSLS.Text = "Selección de serie"
                                xFrmSLS.StartPosition = FormStartPosition.CenterScreen

                                xFrmSLS.InstructionsLabelControl.Text = "Seleccione la serie a la cual desea aplicar los documentos."
                                xFrmSLS.LabelControl.Text = "Serie:"

                                With xFrmSLS.LookUpEdit
                                    ' Properties is cast to the lookup repository base to bind the
                                    ' series list. The text shown is the Serie member, while
                                    ' EditValue becomes the Id member, which is later converted
                                    ' with CInt.
                                    DirectCast(DirectCast(xFrmSLS.LookUpEdit, DevExpress.XtraEditors.LookUpEdit).Properties, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DataSource = SeriesList
                                    DirectCast(DirectCast(xFrmSLS.LookUpEdit, DevExpress.XtraEditors.LookUpEdit).Properties, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DisplayMember = "Serie"
                                    DirectCast(DirectCast(xFrmSLS.LookUpEdit, DevExpress.XtraEditors.LookUpEdit).Properties, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).ValueMember = "Id"

                                    ' Only one column is added, so the dropdown lists the series
                                    ' text alone.
                                    xFrmSLS.LookUpEdit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Serie"))
                                End With

                                If xFrmSLS.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    ' Pressing OK with nothing picked leaves EditValue as Nothing
                                    ' and leads to the "no series selected" message.
                                    If xFrmSLS.LookUpEdit.EditValue IsNot Nothing Then
                                        Dim SerieId As Integer = CInt(xFrmSLS.LookUpEdit.EditValue)
                                        Dim prmSerie As CLS_SerieInfo = businessFactory.GetSerie(SerieId)

                                        Dim prmFacFijasBook As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                                        ' The book of the chosen series is the destination of
                                        ' every copy in this run.
                                        Dim prmFacFijasBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = prmFacFijasBook.GetBook(prmSerie.BookId)

                                        ' The source book is always looked up by this fixed name,
                                        ' whatever series was picked.
                                        Dim prmFacturasBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = prmFacFijasBook.GetBook("eFact_FacturasFijas")

                                        ' Copies go ahead only when source and destination books
                                        ' share a TemplateId. Otherwise the user is told to pick
                                        ' another series and nothing is written.
                                        If prmFacFijasBookInfo.TemplateId = prmFacturasBookInfo.TemplateId Then
                                            Me.XtraProgressControl1.Visible = True
                                            Me.XtraProgressControl1.BringToFront()
                                            Me.XtraProgressControl1.Reset()
                                            ' The checked rows are read once, so a check box clicked
                                            ' while DoEvents runs does not shift the rows applied.
                                            Dim selectedRows As New List(Of Object)
                                            ' GetSelectedRow is read by position into a list
                                            ' before any processing, so later loop indexes do not
                                            ' depend on the live check-mark state.
                                            For j As Integer = 0 To Me.CheckMarkGridSelection.SelectedCount - 1
                                                selectedRows.Add(Me.CheckMarkGridSelection.GetSelectedRow(j))
                                            Next
                                            ' MaxValue equals the row count, so one PerformStep
                                            ' per row fills the bar. For example, 4 rows give 4
                                            ' steps.
                                            Me.XtraProgressControl1.MaxValue = selectedRows.Count
                                            Application.DoEvents()

                                            Dim lFacturasCopiadas As Integer = 0
                                            For i As Integer = 0 To selectedRows.Count - 1
                                                ' The shown position is 1-based. The third of five
                                                ' rows reads "Aplicando factura 3 de 5".
                                                SetProgramMessage(String.Format("Aplicando factura {0} de {1}...", i + 1, selectedRows.Count))

                                                ' A new document object is created per row against
                                                ' the source book. After SetNumDocto, dtEnc.Rows(0)
                                                ' is treated as that document's header.
                                                Dim prmFacturasBook_Document As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(prmFacturasBookInfo)
                                                prmFacturasBook_Document.SetNumDocto(CInt(selectedRows(i)("num_doc")))
                                                Dim prmBusinessFacGenerico As New BusinessLayer.CLS_FacturasFijasBAL

                                                'Validación para generar el pedido
                                                If FolioPedido > 0 AndAlso prmFacturasBook_Document.dtEnc.Columns.Contains("Pedido") Then
                                                    ' A positive FolioPedido is written into every row's
                                                    ' Pedido column, provided that column exists, and no
                                                    ' question is asked.
                                                    prmFacturasBook_Document.dtEnc.Rows(0).Item("Pedido") = FolioPedido
                                                Else
                                                    ' When FolioPedido is not used, the periodicity code
                                                    ' decides. For any code other than 0 or 2 the user
                                                    ' is asked once per row whether to generate an
                                                    ' order, and codes 0 and 2 get an information
                                                    ' message instead. Either way the row still goes on
                                                    ' to be copied.
                                                    If prmFacturasBook_Document.dtEnc.Rows(0).Item("Periodicidad").ToString <> "0" AndAlso prmFacturasBook_Document.dtEnc.Rows(0).Item("Periodicidad").ToString <> "2" Then
                                                        If MessageBox.Show("¿Confirma que desea general Pedido?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                                            ' The value returned by GeneratePedido for this
                                                            ' document number is stored as the header's Pedido.
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("Pedido") = prmBusinessFacGenerico.GeneratePedido(CInt(selectedRows(i)("num_doc")))
                                                        End If
                                                    Else
                                                        MessageBox.Show("No aplicable a facturas con periodicidad Mensual o Unico", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If

                                                End If

                                                ' Stores the source document number in the header so
                                                ' the copy can be traced back to its fixed invoice.
                                                prmFacturasBook_Document.dtEnc.Rows(0).Item("IDFacturaFija") = selectedRows(i)("num_doc")

                                                'Validamos si existe algun cliente..
                                                If ValidateDocument(prmFacturasBook_Document.dtEnc.Rows(0)) Then

                                                    ' Pedido and IDFacturaFija are written to the header
                                                    ' before this copy. UltimaEjecucion and
                                                    ' SiguienteFecha are changed only after it, and then
                                                    ' saved on the source document.
                                                    prmFacturasBook_Document.CopyDocumentTo(prmFacFijasBookInfo.Id)

                                                    'Parche para guardar la fecha de ultima ejecución del sistema..
                                                    prmFacturasBook_Document.dtEnc.Rows(0).Item("UltimaEjecucion") = Now()
                                                    ' The base date is the stored SiguienteFecha when it
                                                    ' holds a date, and the current time otherwise. The
                                                    ' schedule therefore advances from the previous due
                                                    ' date, not from the run day.
                                                    Dim FechaEjecutar As DateTime = Now()
                                                    ' IsDBNull is checked first so a null next date
                                                    ' falls back to Now instead of being converted.
                                                    If Not IsDBNull(prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha")) AndAlso IsDate(prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha")) Then
                                                        FechaEjecutar = CType(prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha"), Date)
                                                    End If

                                                    'Guardamos la siguiente fecha apartir de la periodicidad
                                                    'Mensual
                                                    'Anual
                                                    'Unica
                                                    'Semestral
                                                    'Trimestral
                                                    Select Case prmFacturasBook_Document.dtEnc.Rows(0).Item("Periodicidad").ToString
                                                        ' AddMonths clamps to the month's length. Day 31
                                                        ' plus one month lands on the last day of a 30-day
                                                        ' month, and later runs then step from that shorter
                                                        ' day.
                                                        Case "0" 'Mensual
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha") = FechaEjecutar.AddMonths(1)
                                                        ' An annual row with a stored due date moves exactly
                                                        ' one year ahead of that date.
                                                        Case "1" 'Anual
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha") = FechaEjecutar.AddYears(1)
                                                        ' A single-run row gets a null next date, which the
                                                        ' fallback to Now above will pick up on any later
                                                        ' run.
                                                        Case "2" 'Unica
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha") = DBNull.Value
                                                        ' Code 3 adds 3 months and code 4 adds 6. Any code
                                                        ' outside 0 to 4 leaves SiguienteFecha unchanged.
                                                        Case "3" 'Trimestral
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha") = FechaEjecutar.AddMonths(3)
                                                        Case "4" 'Semestral
                                                            prmFacturasBook_Document.dtEnc.Rows(0).Item("SiguienteFecha") = FechaEjecutar.AddMonths(6)
                                                    End Select

                                                    'Guardamos..
                                                    prmFacturasBook_Document.Save()

                                                    'Eliminar las preguntas pendientes..
                                                    Dim prmPreguntasRenovacionBAL As New BusinessLayer.CLS_PreguntasRenovacionBAL
                                                    ' Only after the save succeeds are the pending
                                                    ' renewal answers for this document deleted and the
                                                    ' grid's Respuesta cell cleared.
                                                    prmPreguntasRenovacionBAL.DeleteEncuestaResp(CInt(selectedRows(i)("num_doc")))
                                                    ' The selected row is cast to DataRowView so the
                                                    ' bound grid row shows the cleared answer before the
                                                    ' reload.
                                                    TryCast(selectedRows(i), DataRowView)("Respuesta") = ""
                                                    ' Counts only rows that passed ValidateDocument.
                                                    ' Skipped rows still advance the progress bar but
                                                    ' are not counted.
                                                    lFacturasCopiadas += 1
                                                End If
                                                ' Steps for every row, valid or not, so the bar
                                                ' always ends at MaxValue.
                                                Me.XtraProgressControl1.PerformStep()
                                                ' Lets the progress bar and status message repaint
                                                ' between rows. This is also why the re-entry flag
                                                ' is needed.
                                                Application.DoEvents()
                                            Next

                                            ' Rebinds the grid so the new next dates and order
                                            ' numbers show before the summary message.
                                            LoadData()
                                            MessageBox.Show(String.Format("Proceso terminado correctamente. {0} documentos copiados.", lFacturasCopiadas), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                ' An exception stops the remaining rows. Rows already saved stay saved, and the
                ' message is prefixed with the handler name.
                MessageBox.Show(String.Format("AplicarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Finally runs on every path, including cancel and validation messages. It hides
                ' the progress control, clears all check marks, resets the status text and
                ' restores the guard flag and cursor.
                Me.XtraProgressControl1.Visible = False
                If Me.CheckMarkGridSelection IsNot Nothing Then Me.CheckMarkGridSelection.ClearSelection()
                SetProgramMessage()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shares the guard-flag pattern of the apply handler, with the status message set for the
    ''' duration of the call.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Habiltando el panel de búsqueda...")
                ' Opens the grid view's built-in find panel, through which the user filters the
                ' listed rows.
                Me.FacturasFijasBandedGridView.ShowFindPanel()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        If bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Abiendo la vista preliminar...")
                ' Shows the grid view's built-in print preview for the rows currently listed.
                Me.FacturasFijasBandedGridView.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            Me.bEnableEvents = False
            Try
                SetProgramMessage("Exportando la hoja a excel...")
                ' Hands the grid control to the shared Excel helper, which exports it and opens
                ' the resulting file.
                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.PrefacturasGridControl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles between expanding and collapsing all groups without the bEnableEvents guard. The
    ''' isExpanded flag decides which way the next click goes.
    ''' </summary>
    Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
        'en caso de no tener la bandera de expand la activamos
        If Not isExpanded Then
            FacturasFijasBandedGridView.ExpandAllGroups()
            ' Image indexes 11 and 12 select the collapse and expand icons from the ribbon image
            ' list.
            Me.ExpandBarButtonItem.LargeImageIndex = 11
            Me.ExpandBarButtonItem.Caption = "colapsar"
            isExpanded = True
        Else
            'en caso de que si este expandida
            FacturasFijasBandedGridView.CollapseAllGroups()
            Me.ExpandBarButtonItem.LargeImageIndex = 12
            Me.ExpandBarButtonItem.Caption = "Expandir"
            isExpanded = False
        End If
    End Sub

    ''' <summary>
    ''' Enters description-edit mode for the checked rows. It needs a bound grid and at least one
    ''' checked row, and does nothing when the edit item is already showing.
    ''' </summary>
    Private Sub ChangeDescriptionBarButtonItem_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangeDescriptionBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            If Me.PrefacturasGridControl.DataSource IsNot Nothing Then
                If Me.CheckMarkGridSelection.SelectedCount > 0 Then
                    If Me.BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                        ' Hiding this button and disabling the grid keeps the checked set fixed
                        ' while the edit panel is open.
                        Me.ChangeDescriptionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Dim prmFacFijasBook As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        ' A single document object over the source book is reused and repositioned
                        ' for each checked row.
                        Dim prmFacFijasBookDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(prmFacFijasBook.GetBook("eFact_FacturasFijas"))

                        Me.BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                        Me.PrefacturasGridControl.Enabled = False
                        Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 15
                        Me.ChangeDescriptionBarButtonItem.Caption = "Terminar"


                        Dim oPopupContainerControl As New DevExpress.XtraEditors.PopupContainerControl

                        ' A new edit control is created on each entry, hosted in a 370 by 250
                        ' popup that fills the repository popup editor.
                        Me.CTRL_FactFija = New CTRL_FacFija()
                        Me.CTRL_FactFija.Dock = DockStyle.Fill

                        oPopupContainerControl.Size = New Size(370, 250)
                        oPopupContainerControl.Controls.Add(Me.CTRL_FactFija)

                        Me.RepositoryItemPopupContainerEdit3.PopupControl = oPopupContainerControl

                        ' Accept and cancel from the control are routed to AceptChanges and
                        ' CancelChanges on this form.
                        AddHandler Me.CTRL_FactFija.Acept, AddressOf AceptChanges
                        AddHandler Me.CTRL_FactFija.Cancel, AddressOf CancelChanges

                        ' Builds one combined text from the first detail row's Descripcion of each
                        ' checked document. Descriptions A, B and C become "A", a new line, "* B",
                        ' a new line, then "* C".
                        For i As Integer = 0 To Me.CheckMarkGridSelection.SelectedCount - 1
                            prmFacFijasBookDoc.SetNumDocto(CInt(Me.CheckMarkGridSelection.GetSelectedRow(i)("num_doc")))

                            ' If the edit item still holds text when this runs, the first
                            ' description is appended to that text instead of replacing it.
                            If Me.BarEditItem1.EditValue Is Nothing OrElse String.IsNullOrEmpty(CType(Me.BarEditItem1.EditValue, String)) Then
                                Me.BarEditItem1.EditValue = String.Format("{0}", prmFacFijasBookDoc.dtDet.Rows(0).Item("Descripcion"))
                            Else
                                Me.BarEditItem1.EditValue = String.Format("{0}{1}* {2}", Me.BarEditItem1.EditValue, vbNewLine, prmFacFijasBookDoc.dtDet.Rows(0).Item("Descripcion"))
                            End If
                        Next

                        ' The combined text is kept in DbDescriptiontext and also passed to the
                        ' control as its old text.
                        Me.DbDescriptiontext = CType(Me.BarEditItem1.EditValue, String)
                        Me.CTRL_FactFija.SetOldText(Me.DbDescriptiontext)

                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            ' Closes the splash wait form only if one is showing, on every exit path.
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Enters text-replace mode the same way as the description edit. It uses a 300 by 150 popup,
    ''' and the check-mark selection is handed to the control so it works on the checked rows.
    ''' </summary>
    Private Sub RemplaseBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RemplaseBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            If Me.PrefacturasGridControl.DataSource IsNot Nothing Then
                If Me.CheckMarkGridSelection.SelectedCount > 0 Then
                    If Me.ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                        Me.RemplaseBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Dim prmFacFijasBook As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim prmFacFijasBookDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(prmFacFijasBook.GetBook("eFact_FacturasFijas"))

                        Me.ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                        Me.PrefacturasGridControl.Enabled = False
                        Me.RemplaseBarButtonItem.LargeImageIndex = 15
                        Me.RemplaseBarButtonItem.Caption = "Terminar"

                        Dim oPopupContainerControl As New DevExpress.XtraEditors.PopupContainerControl

                        Me.CTRL_Replacetext = New CTRL_ReemplazarTexto()
                        Me.CTRL_Replacetext.Dock = DockStyle.Fill

                        oPopupContainerControl.Size = New Size(300, 150)
                        oPopupContainerControl.Controls.Add(Me.CTRL_Replacetext)

                        Me.RepositoryItemPopupContainerEdit4.PopupControl = oPopupContainerControl

                        AddHandler Me.CTRL_Replacetext.Acept, AddressOf CTRL_Replacetext_Acept
                        AddHandler Me.CTRL_Replacetext.Cancel, AddressOf CTRL_Replacetext_Cancel

                        ' The control receives the live selection object itself, while the grid
                        ' stays disabled so the checks cannot change.
                        CTRL_Replacetext.GridChekMarkSelection = CheckMarkGridSelection
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    'Metodos InLine
    Private Sub LoadData()
        ' Each call creates a new dataset for the fixed-invoice book, replacing the previous
        ' header table.
        SetProgramMessage("Cargando las prefacturas fijas actuales...")
        Me.BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eFact_FacturasFijas", "")
        Dim businessFactory As New BusinessLayer.CLS_FacturasFijasBAL

        ' With an RFC set, the header table is filtered as "<header table>.RFC ='value'" with
        ' single quotes doubled. For example, AB'C becomes 'AB''C'. An empty or Nothing RFC loads
        ' all rows.
        If Me.RFC IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.RFC) Then
            Dim prmBookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim prmFacturasBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = prmBookBAL.GetBook("eFact_FacturasFijas")
            Dim prmHeaderTable As String = prmFacturasBook.HeaderTableName
            Me.BookDataset.HeaderTable = businessFactory.GetFacturasFijas(String.Format("{0}.RFC ='{1}'", prmHeaderTable, Me.RFC.Replace("'", "''")))
        Else
            Me.BookDataset.HeaderTable = businessFactory.GetFacturasFijas(Nothing)
        End If

        ' RefreshDataSource and BestFitColumns run after the bind so the new rows show with sized
        ' columns.
        Me.PrefacturasGridControl.DataSource = Me.BookDataset.HeaderTable
        Me.PrefacturasGridControl.RefreshDataSource()
        Me.FacturasFijasBandedGridView.BestFitColumns()
    End Sub

    ''' <summary>
    ''' Builds the periodicity lookup in memory with codes 0 Mensual, 1 Anual, 2 Unico, 3 Trimestral
    ''' and 4 Semestral. These codes must stay aligned with the Select Case in the apply loop.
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

        dr = dt.NewRow
        dr(0) = 4
        dr(1) = "Semestral"
        dt.Rows.Add(dr)

        ' The grid shows Nombre while the cell stores the integer Id, which the apply loop reads
        ' back as its string code.
        DirectCast(Me.PeriodicidadRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DataSource = dt
        DirectCast(Me.PeriodicidadRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DisplayMember = "Nombre"
        DirectCast(Me.PeriodicidadRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).ValueMember = "Id"

    End Sub

End Class
End Namespace
