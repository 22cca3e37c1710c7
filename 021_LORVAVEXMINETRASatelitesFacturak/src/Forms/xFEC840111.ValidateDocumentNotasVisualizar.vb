' Supports a form that manages recurring fixed invoices kept in the "eFact_FacturasFijas" book. It
' decides whether a row may be applied now from its periodicity and dates, reloads the grid for a
' SiguienteFecha range, and bulk-edits the descriptions of checked rows. It also resets the
' description and replace-text toolbar states and applies user permissions. Ribbon handlers add
' notes, preview one document under a chosen series, update status and start mail sending. The
' handlers share the banded grid view, the CheckMarkGridSelection checked rows and the
' bEnableEvents flag: notes and preview set it back to True in their Finally blocks, while the
' custom-service handler sets it False before sending.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.xFEC840111
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports DevExpress.XtraEditors

Namespace Forms

    Partial Public Class xFEC840111
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "FACTURAS FIJAS"

#Region "FACTURAS FIJAS"

#End Region

        ''' <summary>
        ''' Returns False and shows a message when the row's recurring document must not be applied
        ''' now; returns True otherwise. Dates are compared only by year and month, never by day. A
        ''' Nothing row, or a Periodicidad other than "0" to "4", passes with no checks. A
        ''' SiguienteFecha or UltimaEjecucion that is DBNull or not a date skips its own check, so a
        ''' row with neither field set passes every periodicity except the ones that find a reason
        ''' to reject.
        ''' </summary>
        Public Function ValidateDocument(Row As DataRow) As Boolean
            If Not IsNothing(Row) Then
                'Definimos "tmpFecha"
                Select Case Row("Periodicidad").ToString
                    ' Monthly rows pass only when SiguienteFecha is not in a later month and the
                    ' document was not already applied in the current calendar month.
                    Case "0" 'Mensual
                        'Revisa si la siguiente fecha de aplicacion ya expiro
                        Dim tmpFecha As Date
                        If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                            tmpFecha = CType(Row("SiguienteFecha"), Date)
                            ' A later year, or a later month of this year, is rejected. For example,
                            ' today in March 2024, SiguienteFecha in April 2024 or January 2025 is
                            ' rejected.
                            If tmpFecha.Year > Now.Year OrElse (tmpFecha.Year = Now.Year AndAlso tmpFecha.Month > Now.Month) Then
                                MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente mes.", Row("num_doc")))
                                Return False
                            End If
                        End If

                        'Revisa si la ultima ejecucion se hizo en este mes
                        If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                            tmpFecha = CType(Row("UltimaEjecucion"), Date)
                            ' Same year and same month means already applied this month. With
                            ' today in month 3, an UltimaEjecucion in month 3 of this year is
                            ' rejected. One in month 2 passes, and so does month 3 of last year.
                            If tmpFecha.Year = Now.Year AndAlso tmpFecha.Month = Now.Month Then
                                MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                                Return False
                            End If
                        End If

                    ' Annual rows compare the year alone. A SiguienteFecha in any later year is
                    ' rejected, and any UltimaEjecucion in the current year is rejected, whatever
                    ' its month.
                    Case "1" 'Anual
                        'Revisa si la siguiente fecha de aplicacion ya expiro
                        Dim tmpFecha As Date
                        If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                            tmpFecha = CType(Row("SiguienteFecha"), Date)
                            If tmpFecha.Year > Now.Year Then
                                MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} es hasta el siguiente año.", Row("num_doc")))
                                Return False
                            End If
                        End If

                        'Revisa si la ultima ejecucion se hizo en este año
                        If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                            tmpFecha = CType(Row("UltimaEjecucion"), Date)
                            If tmpFecha.Year = Now.Year Then
                                MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo año.", Row("num_doc")))
                                Return False
                            End If
                        End If

                    ' Runs only once: any valid UltimaEjecucion at all means the document was
                    ' applied, and SiguienteFecha is not consulted.
                    Case "2" 'Solo 1 Vez
                        If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                            MessageBox.Show(String.Format("El documento {0} ya fue aplicado.", Row("num_doc")))
                            Return False
                        End If

                    ' The checks here are the same as the monthly case. The three-month interval
                    ' is not computed here; only the stored SiguienteFecha and UltimaEjecucion are
                    ' compared against the current month.
                    Case "3" 'Cada Tres meses
                        Dim tmpFecha As Date
                        'Revisa si la siguiente fecha de aplicacion ya expiro
                        If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                            tmpFecha = CType(Row("SiguienteFecha"), Date)
                            If tmpFecha.Year > Now.Year OrElse (tmpFecha.Year = Now.Year AndAlso tmpFecha.Month > Now.Month) Then
                                MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} en en tres meses.", Row("num_doc")))
                                Return False
                            End If
                        End If

                        'Revisa si la ultima ejecucion se hizo en este mes
                        If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                            tmpFecha = CType(Row("UltimaEjecucion"), Date)
                            If tmpFecha.Year = Now.Year AndAlso tmpFecha.Month = Now.Month Then
                                MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                                Return False
                            End If
                        End If

                    ' Same month-level checks as the three-month case. The six-month spacing is
                    ' not derived here either, only read from the stored dates.
                    Case "4" 'Cada Seis Meses
                        Dim tmpFecha As Date
                        'Revisa si la siguiente fecha de aplicacion ya expiro
                        If Not IsDBNull(Row("SiguienteFecha")) AndAlso IsDate(Row("SiguienteFecha")) Then
                            tmpFecha = CType(Row("SiguienteFecha"), Date)
                            If tmpFecha.Year > Now.Year OrElse (tmpFecha.Year = Now.Year AndAlso tmpFecha.Month > Now.Month) Then
                                MessageBox.Show(String.Format("La siguiente fecha para aplicar el documento {0} en en seis meses.", Row("num_doc")))
                                Return False
                            End If
                        End If

                        'Revisa si la ultima ejecucion se hizo en este mes
                        If Not IsDBNull(Row("UltimaEjecucion")) AndAlso IsDate(Row("UltimaEjecucion")) Then
                            tmpFecha = CType(Row("UltimaEjecucion"), Date)
                            If tmpFecha.Year = Now.Year AndAlso tmpFecha.Month = Now.Month Then
                                MessageBox.Show(String.Format("La ultima aplicacion del documento {0} fue en este mismo mes.", Row("num_doc")))
                                Return False
                            End If
                        End If
                End Select
            End If
            ' Reached for a Nothing row, an unmatched Periodicidad, or a row that cleared every
            ' check of its case.
            Return True
        End Function

        ''' <summary>
        ''' Reloads the header grid with the fixed invoices whose SiguienteFecha falls in the range
        ''' chosen in the two date bar items. Nothing is reloaded unless both dates are set.
        ''' Failures reach the caller as a new exception that carries only the original message.
        ''' </summary>
        Private Sub FilterGrid()
            Try
                ' Formatting with the invariant culture gives unseparated digits such as 20240105,
                ' which SQL Server casts to datetime regardless of its language settings. An empty
                ' value yields an empty string, but the check below prevents that string from ever
                ' reaching the query.
                Dim InitialDate As String = If(InitialDateBarEditItem.EditValue Is Nothing, String.Empty, CDate(InitialDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))
                Dim FinalDate As String = If(FinalDateBarEditItem.EditValue Is Nothing, String.Empty, CDate(FinalDateBarEditItem.EditValue).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))

                If Not IsNothing(InitialDateBarEditItem.EditValue) AndAlso Not IsNothing(FinalDateBarEditItem.EditValue) Then

                    Dim BAL As New CLS_FacturasFijasBAL
                    ' The column is qualified with the header table name of the book, because
                    ' GetFacturasFijas receives only a condition string, not a table.
                    Dim TableName As String = (New CLS_Book()).GetBook("eFact_FacturasFijas").HeaderTableName

                    ' Both bounds are inclusive days: anything before the day after the final
                    ' date is in range. Single quotes are doubled so each value stays inside its
                    ' SQL string literal.
                    BookDataset.HeaderTable = BAL.GetFacturasFijas(String.Format("{0}.SiguienteFecha >= cast('{1}' as datetime) and {0}.SiguienteFecha < dateadd(day, 1, cast('{2}' as datetime))", TableName, InitialDate.Replace("'", "''"), FinalDate.Replace("'", "''")))
                    ' The freshly loaded table is rebound, and the columns are re-fitted so their
                    ' widths match the new data.
                    PrefacturasGridControl.DataSource = BookDataset.HeaderTable
                    PrefacturasGridControl.RefreshDataSource()
                    FacturasFijasBandedGridView.BestFitColumns()
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes new text into the Descripcion of every checked document. It requires a valid
        ''' CTRL_FactFija configuration, non-blank text in BarEditItem1 and a Yes answer. Otherwise
        ''' it saves nothing and shows a message only when the configuration is invalid. Both Yes
        ''' and No end in CancelChanges, which restores the toolbar and grid.
        ''' </summary>
        Private Sub AceptChanges()
            If CTRL_FactFija.ConfigurationIsValid Then
                If Not String.IsNullOrWhiteSpace(BarEditItem1.EditValue) Then
                    If MessageBox.Show("Confirma que desea modificar las descripciones de los registros seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        SplashScreenManager1.ShowWaitForm()
                        Try
                        SplashScreenManager1.SetWaitFormCaption("Esperando conexion")
                        SplashScreenManager1.SetWaitFormDescription("Cambiando descripciones...")

                        Dim cBook As New CLS_Book
                        ' One document object is reused for every checked row. Each pass points it
                        ' at the row's num_doc, edits it and saves it before moving to the next
                        ' row.
                        Dim cBookDocument = New CLS_Book_Document(cBook.GetBook("eFact_FacturasFijas"))
                        ' The text actually saved comes from CTRL_FactFija.getNewtext, which
                        ' replaces what the user typed in BarEditItem1 after the blank check has
                        ' already passed.
                        BarEditItem1.EditValue = CTRL_FactFija.getNewtext

                        For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Modificando {0} de {1}", i + 1, CheckMarkGridSelection.SelectedCount))
                            ' Pumps messages so the wait form can repaint its "n of m" caption
                            ' between saves that run on the UI thread.
                            Application.DoEvents()
                            cBookDocument.SetNumDocto(CType(CheckMarkGridSelection.GetSelectedRow(i)("num_doc"), Integer))
                            ' Only the first detail row of each document receives the description.
                            ' A document with no detail rows throws here; the Finally still closes
                            ' the wait form, and the exception leaves this method.
                            cBookDocument.dtDet.Rows(0).Item("Descripcion") = BarEditItem1.EditValue
                            cBookDocument.Save()
                        Next
                        Finally
                            SplashScreenManager1.CloseWaitForm()
                        End Try
                    End If
                    CancelChanges()
                End If
                ' Closes the description popup whenever the configuration is valid, even when the
                ' text was blank and nothing else ran.
                CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
            Else
                MessageBox.Show("Debe establecer un texto para las descripciones seleccionadas.")
            End If
        End Sub

        ''' <summary>
        ''' Returns the change-description UI to its idle state. It shows the button with its
        ''' default caption and icon, hides the text editor, re-enables the grid and clears both the
        ''' editor value and DbDescriptiontext.
        ''' </summary>
        Private Sub CancelChanges()
            BarEditItem1.EditValue = String.Empty
            ChangeDescriptionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            CType(RepositoryItemPopupContainerEdit3.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
            BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            PrefacturasGridControl.Enabled = True
            ChangeDescriptionBarButtonItem.LargeImageIndex = 13
            ChangeDescriptionBarButtonItem.Caption = "Cambiar descripcion"
            BarEditItem1.EditValue = Nothing
            DbDescriptiontext = String.Empty
        End Sub

        ''' <summary>
        ''' Shows the success message only when CTRL_Replacetext.itSaveInfo returns False. In both
        ''' cases the replace-text UI is reset afterwards.
        ''' </summary>
        Private Sub Replacetext()
            If Not (CTRL_Replacetext.itSaveInfo) Then
                MessageBox.Show("Proceso de remplazo finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            CancelReplaceTetx()
        End Sub

        ''' <summary>
        ''' Resets the replace-text controls and toolbar items to idle. The popup is closed only
        ''' when it has an owner edit, so this can run before the popup was ever opened.
        ''' </summary>
        Private Sub CancelReplaceTetx()
            CTRL_Replacetext.CleanControls()
            ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            RemplaseBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            PrefacturasGridControl.Enabled = True
            RemplaseBarButtonItem.LargeImageIndex = 16
            RemplaseBarButtonItem.Caption = "Reemplazar texto"
            ReplaceBarEditItem.EditValue = Nothing
            If Not (RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit Is Nothing) Then
                CType(RepositoryItemPopupContainerEdit4.PopupControl.OwnerEdit, PopupBaseEdit).ClosePopup()
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Entry 20 of the returned permission set enables or disables the delete button. Entry 24,
        ''' when True, unlocks editing of the three scheduling columns; when it is False, those
        ''' columns keep whatever ReadOnly state they already had. A Nothing result changes nothing,
        ''' and errors are shown rather than rethrown.
        ''' </summary>
        Private Sub LoadUserPermissions()
            Try
                Dim _permisos As PROCNASA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL).GetUserPermissionsOverFacturak()

                If Not IsNothing(_permisos) Then
                    EliminarBarButtonItem.Enabled = _permisos(20)
                    If _permisos(24) Then
                        PeriodicidadGridColumn.OptionsColumn.ReadOnly = False
                        SiguienteFechaGridColumn.OptionsColumn.ReadOnly = False
                        UltimaEjecucionGridColumn.OptionsColumn.ReadOnly = False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Opens the notes dialog for the focused document and, on OK, saves the note and reloads
        ''' the grid.
        ''' </summary>
        Private Sub NotasBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotasBarButtonItem.ItemClick
            Try
                If Not IsNothing(PrefacturasGridControl.DataSource) AndAlso FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex >= 0 Then
                    Me.SetProgramMessage("Ejecutando el formulario para agregar una nota...")

                    'Verifica si se ha seleccionado un elemento del GridControl
                    Dim nNumDoc As Integer = IIf(FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim = "", 0, FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim)

                    'Creamos la pantalla que muestra la nota del documento seleccionado
                    If frmNotes Is Nothing OrElse frmNotes.DialogResult = DialogResult.Cancel Then frmNotes = New xEBN180021(TableName, nNumDoc)
                    ' The notes form is recreated only when there is none or the previous one was
                    ' cancelled. It is cleared after a save, so any other closing result reuses
                    ' the existing instance.
                    frmNotes.ShowDialog(Me)

                    'Si el formulario fue aceptado entonces se guardan los datos
                    If Not frmNotes Is Nothing AndAlso frmNotes.DialogResult = DialogResult.OK Then

                        Me.Cursor = Cursors.WaitCursor
                        'Ejecutamos el metodo para la captura de la informacion de la nota.
                        frmNotes.Num_Doc = nNumDoc
                        ' Num_Doc is assigned again before SaveNote, so the note is stored against
                        ' the document focused on this click.
                        frmNotes.SaveNote()

                        'Reiniciamos el formulario de notas
                        frmNotes = Nothing

                        'Recargamos el grid
                        LoadData()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("NotasBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>
        ''' Previews one fixed invoice as a voucher of a series that the user picks. It needs a
        ''' focused row and at most one checked row. If no series exist, or the dialog is not
        ''' confirmed with a value, the method ends with no message. The progress control shown at
        ''' the start is hidden again in Finally.
        ''' </summary>
        Private Sub VisualizarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VisualizarBarButtonItem.ItemClick
            Try
                XtraProgressControl1.Visible = True
                XtraProgressControl1.BringToFront()

                'Reiniciamos el objeto de progreso
                XtraProgressControl1.Reset()
                ' A maximum of 1 with no further progress calls only shows the control as a busy
                ' indicator while the series list loads.
                XtraProgressControl1.MaxValue = 1
                Application.DoEvents()
                If FacturasFijasBandedGridView.GetFocusedDataSourceRowIndex >= 0 Then
                    ' With no checked rows, the focused row is previewed. With exactly one checked
                    ' row, the checked one is read.
                    If CheckMarkGridSelection.SelectedCount > 1 Then
                        MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualiza,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbCrLf), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        Dim OperacionBAL As New CLS_OperacionBAL
                        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                        Dim fSerie As New CLS_SerieBAL
                        Dim _seriesCollection As List(Of CLS_SerieInfo) = fSerie.GetSeries

                        If Not IsNothing(_seriesCollection) AndAlso _seriesCollection.Count > 0 Then
                            Using frmSeriesSelector As New PROCNASA.Forms.Generic.xFrmSimpleLookUpSelector

                                frmSeriesSelector.InstructionsLabelControl.Text = "Seleccione una serie, para visualizar el comprobante."
                                frmSeriesSelector.LabelControl.Text = "Serie:"
                                frmSeriesSelector.LookUpEdit.Properties.DataSource = _seriesCollection
                                frmSeriesSelector.LookUpEdit.Properties.DisplayMember = "Serie"
                                frmSeriesSelector.LookUpEdit.Properties.ValueMember = "Id"
                                frmSeriesSelector.LookUpEdit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Serie"))

                                If frmSeriesSelector.ShowDialog(Me) = DialogResult.OK Then
                                    If Not IsNothing(frmSeriesSelector.LookUpEdit.EditValue) Then
                                        'Tipo Pre-Factura
                                        Dim nSerieId As Integer = CType(frmSeriesSelector.LookUpEdit.EditValue, Integer)
                                        Dim cSerieObject As CLS_SerieInfo = fSerie.GetSerie(nSerieId)

                                        Dim cBook As New CLS_Book

                                        'Obtenemos el libro relacionado con la serie seleccionado.
                                        Dim cBookSerie As CLS_BookInfo = cBook.GetBook(cSerieObject.BookId)

                                        'Obtenemos el libro relaciona con las pre-facturas
                                        Dim cBookFacturasFijas As CLS_BookInfo = cBook.GetBook("eFact_FacturasFijas")
                                        ' The chosen series is accepted only when its book uses
                                        ' the same template as the fixed-invoice book; any other
                                        ' series gets the message below and no preview.
                                        If cBookSerie.TemplateId = cBookFacturasFijas.TemplateId Then
                                            'Obtenemos la informacion de la tabla y libro de las pre-facturas
                                            Dim TableNamePreFacturas As String = cBookFacturasFijas.HeaderTableName
                                            Dim nBookPreFacturaId As Integer = cBookFacturasFijas.Id 'Id de libro de prefacturas
                                            Dim nNumDoc As Integer = IIf(FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim = "", 0, FacturasFijasBandedGridView.GetFocusedRowCellValue("NUM_DOC").ToString.Trim)
                                            ' A single checked row overrides the focused row. For
                                            ' example, with row 10 focused and row 25 checked,
                                            ' document 25 is previewed.
                                            If CheckMarkGridSelection.SelectedCount = 1 Then nNumDoc = CInt(CheckMarkGridSelection.GetSelectedRow(0)("num_doc"))

                                            'Cambiamos el libro efectivo para obtener pre-facturas
                                            cSerieObject.BookId = nBookPreFacturaId
                                            Dim cTipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(cSerieObject.OperationType)
                                            Dim cOperacionObject As CLS_OperacionInfo = OperacionBAL.GetOperacion(cSerieObject, nNumDoc)

                                            ' The invoice date is set to the current moment, so
                                            ' the preview shows the date of viewing rather than
                                            ' any date stored on the document.
                                            cOperacionObject.InvoiceDate = Now
                                            cOperacionObject.TipoComprobante = cTipoComprobanteInfo
                                            cOperacionObject.Serie = cSerieObject
                                            CLS_FacturaPreview.ShowPreviewSelector(cOperacionObject, cSerieObject, cTipoComprobanteInfo)
                                        Else
                                            MessageBox.Show("Debe seleccionar otra serie debido a que la serie que seleccionó no tiene la misma plantilla que las facturas fijas.")
                                        End If
                                    End If
                                End If
                            End Using
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("VisualizarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
                XtraProgressControl1.Visible = False
            End Try
        End Sub

        ''' <summary>
        ''' Builds a comma-separated list of the checked NUM_DOC values, for example "12,15,20". It
        ''' passes the list with the fixed-invoice book id to frmGrabaCampo. After the dialog
        ''' closes, the grid is reloaded and the success message is shown, whatever the dialog
        ''' returned.
        ''' </summary>
        Private Sub EstatusBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EstatusBarButtonItem.ItemClick
            Try
                If CheckMarkGridSelection.SelectedCount > 0 Then
                    Dim LstDocs As String = String.Empty

                    'Libro de prefacturas Fijas
                    Dim IDFacturaFija As Integer = (New CLS_Book).GetId("eFact_FacturasFijas")
                    For i As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                        ' The first value is added without a comma and every later value with a
                        ' leading comma. TryCast yields Nothing for a row that is not a
                        ' DataRowView, so Item then throws and the Catch shows the error.
                        LstDocs = LstDocs & IIf(String.IsNullOrEmpty(LstDocs), TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView).Item("NUM_DOC"), String.Format(",{0}", TryCast(CheckMarkGridSelection.GetSelectedRow(i), DataRowView).Item("NUM_DOC")))
                    Next

                    If Not String.IsNullOrEmpty(LstDocs) Then
                        Dim Form As New frmGrabaCampo
                        Form.IdFactura = LstDocs
                        Form.IDFacturaFija = IDFacturaFija
                        Form.ShowDialog()
                        Form.Close()
                        Form.Dispose()

                        'Refresh Data
                        LoadData()
                        MessageBox.Show("Estatus actualizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("Debe seleccionar al menos un registro.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                ' The checkmarks are cleared on success, on error and when nothing was selected,
                ' so the next action always starts with an empty selection.
                CheckMarkGridSelection.ClearSelection()
            End Try
        End Sub

        ''' <summary>
        ''' bEnableEvents stops a second click from calling SendEmail again while the flag is False.
        ''' This handler never sets it back to True; only the notes and preview handlers shown here
        ''' reset it, in their Finally blocks.
        ''' </summary>
        Private Sub CustomServiceBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CustomServiceBarButtonItem.ItemClick
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SendEmail(False)
                Catch ex As Exception
                    MessageBox.Show(String.Format("CustomServiceBarButtonItem_ItemClick: {0}", ex.Message))
                End Try
            End If
        End Sub

    End Class

End Namespace
