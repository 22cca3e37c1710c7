' Lists pre-invoices in GridView1 and acts on the single row the user ticks: it starts a new
' operation, opens the matching editor, previews the printed invoice or edits its addenda. Each
' action reads the ticked row through TempGridCheckMarksSelection, which Load builds right after
' InitData fills the grid. The row's serie and num_doc columns are resolved through the business
' layer into a series record, its voucher type and the stored operation, which are then handed to
' dialogs or preview helpers. The grid layout is restored on load and saved on close through
' ModGlobal.
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraBars

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Atributos"
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Operation and series handed to ModGlobal when the user starts a new operation from this
    ''' list.
    ''' </summary>
    Public Property ViewOperation As String
    Public Property ViewSeries As String
    Public Property FieldOperation As String
    ''' <summary>
    ''' When greater than zero, Load shows the attach button; zero or a negative value leaves it as
    ''' designed.
    ''' </summary>
    Public Property Pedido As Integer
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Starts a new operation through ModGlobal, then clears the ticks before InitData reloads the
    ''' grid, so no tick survives the reload.
    ''' </summary>
    Private Sub bbtnNuevo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        Call ModGlobal.PerformMenuNuevaOperacionClick(ViewOperation, ViewSeries)
        TempGridCheckMarksSelection.ClearSelection()
        Call InitData()
    End Sub

    ''' <summary>
    ''' Any exception while saving the layout is caught, so a failed save never stops the form from
    ''' closing.
    ''' </summary>
    Private Sub xFEC500110_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Call ModGlobal.SaveDevexpressLayout(Me, Me.GridView1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Permissions and extra operation columns are set up before InitData loads rows, and the
    ''' checkmark selector is created only after the data is in place.
    ''' </summary>
    Private Sub xFEC500110_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Me.Name
        Call LoadUserPermissions()
        Call VerifyExtraColumnsOfOperation()
        Call InitData()
        ' All three toolbar actions below read their row through this selector, so it must exist
        ' before any of them can run.
        TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)
        XtraProgressControl1.Visible = False
        GridView1.ShowFindPanel()
        CenterControls()

        ' Each column gets a Contains auto-filter: typing "A1" in the filter row matches "SA10" as
        ' well as "A1".
        Dim iContador As Integer = Convert.ToInt32(GridView1.Columns.Count)
        For I As Integer = 0 To iContador - 1
            'propiedad que aplica el autofiltro al aplicar el filtro en los grid (al dar un clic se filtra)
            GridView1.Columns(I).OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains
        Next
        ' Restored after the filter settings, so the saved layout is the last thing applied to the
        ' view.
        ModGlobal.RestoreDevexpressLayout(Me, Me.GridView1)

        If Pedido > 0 Then
            AdjuntarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor for exactly one ticked pre-invoice, choosing the dialog from the voucher
    ''' type of its series.
    ''' </summary>
    Private Sub bbtnEditar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' With several ticks, all of them are cleared, so the user has to start the selection
            ' again.
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para editar,{0}" +
                                              "Debe seleccionar únicamente una pre-factura a editar.{0}" +
                                              "No se realizará ninguna acción.", vbCrLf), "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' Both values come from the first ticked row, which by now is the only one;
                ' num_doc is converted implicitly to Int32.
                Dim iNumDoc As Int32 = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim sSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                Dim oSerieInfo As CLS_SerieInfo = oSerieBAL.GetSeriesBySerie(sSerie)
                Dim oOperacionBAL As New CLS_OperacionBAL
                Dim oOperacion As CLS_OperacionInfo = oOperacionBAL.GetOperacion(oSerieInfo, iNumDoc)
                ' A series whose BookId is zero or less opens nothing and leaves both the
                ' selection and the grid as they are.
                If oSerieInfo.BookId > 0 Then
                    Dim objTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo = objTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)
                    ' Advance-payment vouchers open their own dialog; every other type opens the
                    ' general book editor. Both dialogs are modal and limited to this one
                    ' document.
                    If (oTipoComprobanteInfo.TipoOperacion() = TipoOperacion.Anticipo) Then
                        Dim xFEC501011Instance As New xFEC501011 With {.BookId = oSerieInfo.BookId, .OnlyOneDocument = True, .DocumentNumber = iNumDoc}
                        Call xFEC501011Instance.ShowDialog()
                    Else
                        Dim xEBC110014Instance As New eBook.xEBC110014 With {.BookId = oSerieInfo.BookId, .DocumentNumber = iNumDoc, .OnlyOneDocument = True}
                        Call xEBC110014Instance.ShowDialog()
                    End If

                    ' Runs only after the modal dialog closes, so the grid is reloaded with any
                    ' changes the editor saved.
                    TempGridCheckMarksSelection.ClearSelection()
                    Call InitData()
                End If
            End If
        Catch ex As Exception
            ' Any failure in the lookups or the dialogs is reported in a message box instead of
            ' being raised.
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the print preview for one ticked pre-invoice.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim oOperacionBAL As New CLS_OperacionBAL
            Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
            Dim objTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            ' The progress bar appears before the selection is checked; an early Exit Sub inside
            ' Try still runs Finally, which hides it again.
            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Visualizar.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para visualizar,{0}" +
                                              "Debe seleccionar únicamente una factura a visualizar.{0}" +
                                              "No se realizará ninguna acción.", vbCrLf), "Aviso",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' num_doc is read as text and converted with CInt further down, so a value of
                ' "125" becomes the document number 125.
                Dim iNumDoc As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim sSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                Dim oSerieInfo As CLS_SerieInfo = oSerieBAL.GetSeriesBySerie(sSerie)
                Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo = objTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)
                Dim oOperacion As CLS_OperacionInfo = oOperacionBAL.GetOperacion(oSerieInfo, CInt(iNumDoc))
                ' The date is overwritten only on the in-memory operation, so the preview shows
                ' the current time and not the stored date.
                oOperacion.InvoiceDate = Now
                oOperacion.TipoComprobante = oTipoComprobanteInfo
                CLS_FacturaPreview.ShowPreviewSelector(oOperacion, oSerieInfo, oTipoComprobanteInfo)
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

    ''' <summary>
    ''' Opens the addenda editor for one ticked pre-invoice.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        ' bEnableEvents acts as a guard against re-entry: a second click while this handler runs
        ' is ignored, and Finally sets the flag back.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para addenda.", "Información",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Try leaves the block but still runs Finally, which clears the ticks,
                    ' re-enables events and restores the cursor.
                    Exit Try
                End If

                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para addenda,{0}" +
                                                  "Debe seleccionar únicamente una pre-factura para agregar addenda.{0}" +
                                                  "No se realizará ninguna acción.", vbCrLf), "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                End If

                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim iNumDoc As Int32 = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim sSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                    Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                    Dim oSerieInfo As CLS_SerieInfo = oSerieBAL.GetSeriesBySerie(sSerie)

                    Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo = oTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)

                    Dim oOperacionBAL As New CLS_OperacionBAL
                    Dim oOperacion As CLS_OperacionInfo = oOperacionBAL.GetOperacion(oSerieInfo, iNumDoc)
                    oOperacion.TipoComprobante = oTipoComprobanteInfo

                    ' The addenda is looked up by the receiver's RFC, the operation type and the
                    ' order number; the type is an enum turned into its number as text, so a value
                    ' of 2 is passed as "2".
                    Dim oAddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(oOperacion.Receptor.Rfc, CStr(CInt(oOperacion.TipoComprobante.TipoOperacion)), oOperacion.NumeroOrden)
                    Call CLS_Addenda.PerformAddendaEditForm(oOperacion, oAddendaInfo)
                Else
                    MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

#End Region

End Class ' xFEC500110
