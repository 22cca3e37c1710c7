' Lists invoices still waiting to be emailed and lets the user preview them, view their XML, edit
' their addenda, email them or mark them as sent. The form loads the pending table once, shows it
' through a filtered and sorted DataView, and tracks ticked rows with a check-mark selection
' helper bound to GridView1. Each toolbar handler rebuilds the full comprobante from the ticked
' row's num_doc, BookId and FolioSeries before acting on it. Sending and discarding set IsSent to
' 1 on the in-memory rows and then rebuild the view, so those rows drop out without the table
' being queried again. Load must finish before any toolbar handler runs, because the handlers use
' the selection helper and the table it sets up.
Imports CFDLib
Imports CFDLib.Common.Classes.UI
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.XMLParser.v3._3
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA.Classes

Public Class xFEC510010
    ''' <summary>
    ''' Re-entry guard used only by the addenda handler; it is cleared while that handler works and
    ''' restored in its Finally block.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Created in Load over GridView1 and Nothing until then; handlers read ticked rows from it by
    ''' index and clear it when they finish.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Filled once by InitData; LoadGridDatasource only re-filters this table, so IsSent values
    ''' changed on its rows decide what stays visible.
    ''' </summary>
    Private dtPendingToSend As DataTable
    Private FacturakPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Read only for its ErrorMessage in the failure summary of the send handler.
    ''' </summary>
    Private InvoiceFunctions As eFacturasWinForms.CLS_Invoices

    ''' <summary>
    ''' Permissions are applied before data is bound, and the selection helper is created after
    ''' InitData has bound the grid; each step catches its own errors, so loading continues if one
    ''' fails.
    ''' </summary>
    Private Sub xFEC510010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        InitData()
        SetCFDVersionColumns()

        ' The helper starts with no rows ticked.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)

        ' The progress control stays hidden until a batch send or discard shows it; it is centred
        ' now and on every resize.
        Me.XtraProgressControl1.Visible = False
        CenterControls()

        sbpVersion.Caption = $"v{My.Application.Info.Version.ToString}"

        ' Saved grid layout is restored here and written back in FormClosing.
        MOD_General.RestoreDevexpressLayout(Me, GridView1)

        InvoiceFunctions = New eFacturasWinForms.CLS_Invoices
    End Sub

    Private Sub xFEC510010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        MOD_General.SaveDevexpressLayout(Me, GridView1)
    End Sub

#Region "Metodos BarItems"
    ''' <summary>
    ''' Only the first ticked row is previewed even when several are ticked; the selection is
    ''' cleared afterwards whether or not the preview succeeded.
    ''' </summary>
    Private Sub bbtnPreview_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnPreview.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim numDoc As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Integer)
                Dim bookid As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("BookId"), Integer)
                Dim serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString

                Dim cbll = New CLS_ComprobanteBAL
                Dim comp = New CLS_ComprobanteInfo() With {.Id = numDoc, .ComprobanteBookId = bookid, .FolioSeries = serie}
                ' The three values from the grid are the lookup key; GetComprobante returns the
                ' full record that is then previewed.
                comp = cbll.GetComprobante(comp)

                eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(comp, 0)
            Else
                MessageBox.Show("Debe seleccionar una factura para visualizar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Emails every ticked invoice, counts successes and failures, and reports a summary. Rows that
    ''' were sent are flagged IsSent = 1 in memory, so they drop out when the view is rebuilt.
    ''' </summary>
    Private Sub bbtnEnviar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnEnviar.ItemClick
        Dim emailstatus As String = ""
        Dim facturastotal As Integer = 0
        Dim facturasenviadas As Integer = 0
        Dim facturasnoenviadas As Integer = 0

        Try

            ' Taking focus and committing the current row pushes any pending grid edit into the
            ' data before the selection is read.
            Focus()

            GridView1.UpdateCurrentRow()

            Dim _cbll As New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show($"¿Desea enviar la(s) [{TempGridCheckMarksSelection.SelectedCount}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim facturainfo As String = ""
                    Dim enviostatus As Integer
                    Dim numDoc As Integer
                    Dim bookid As Integer
                    Dim serie As String
                    Dim email As String
                    Dim cinfo As CLS_ComprobanteInfo

                    Me.XtraProgressControl1.Visible = True
                    Me.XtraProgressControl1.BringToFront()

                    Me.XtraProgressControl1.Reset()
                    Me.XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    ' The ticked rows are copied into a fixed array up front. Setting IsSent to 1
                    ' inside the loop removes a row from the filtered view, so the loop works from
                    ' this list rather than from the live view.
                    Dim SelectedRows(TempGridCheckMarksSelection.SelectedCount - 1) As DataRowView
                    For i As Integer = 0 To SelectedRows.Length - 1
                        SelectedRows(i) = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)
                    Next
                    Application.DoEvents()

                    For i As Integer = 0 To SelectedRows.Length - 1

                        numDoc = CType(SelectedRows(i).Item("num_doc"), Integer)
                        bookid = CType(SelectedRows(i).Item("BookId"), Integer)
                        serie = SelectedRows(i).Item("FolioSeries").ToString
                        email = SelectedRows(i).Item("Email").ToString
                        ' Label in the form "Series FolioNumber", for example "A 1203"; it is used
                        ' only in the failure text.
                        emailstatus = $"{serie} {SelectedRows(i).Item("FolioNumber")}"

                        cinfo = New CLS_ComprobanteInfo With {.Id = numDoc, .ComprobanteBookId = bookid, .FolioSeries = serie}
                        cinfo = _cbll.GetComprobante(cinfo)

                        Dim _addenda_bll = New CLS_AddendaTypeBAL
                        ' A non-empty addenda type code sends the invoice through the
                        ' special-customer path, which returns a Boolean. Otherwise the grid's
                        ' email is copied onto the comprobante and SendByMailSelector returns an
                        ' integer, where any value above zero counts as sent.
                        Dim addendatype As String = _addenda_bll.GetAddendaTypeCode(cinfo)

                        'Validacion para revisar si el cliente es especial
                        If Not String.IsNullOrEmpty(addendatype) Then
                            If CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(addendatype, cinfo) Then
                                SelectedRows(i).Item("IsSent") = 1
                                enviostatus = 1
                            Else
                                enviostatus = 0
                            End If
                        Else
                            cinfo.Email = email

                            Dim _cinv = New eFacturasWinForms.CLS_Invoices
                            enviostatus = _cinv.SendByMailSelector(cinfo)

                            If enviostatus > 0 Then SelectedRows(i).Item("IsSent") = 1
                        End If

                        ' Example: three ticked invoices with two sent gives total 3, sent 2, not
                        ' sent 1, and one line added to facturainfo.
                        facturastotal += 1
                        If enviostatus > 0 Then
                            facturasenviadas += 1
                        Else
                            facturasnoenviadas += 1
                            facturainfo &= vbNewLine & $"La factura {emailstatus} no pudo ser enviada: {InvoiceFunctions.ErrorMessage}"
                        End If
                        Me.XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    Me.XtraProgressControl1.Visible = False

                    ' Rebuilding the view hides the rows flagged IsSent = 1 above.
                    LoadGridDatasource()

                    Dim mostrarinfo As String
                    mostrarinfo = "Total de Facturas: " & facturastotal.ToString
                    mostrarinfo &= vbNewLine & "Total de Facturas Enviadas: " & facturasenviadas.ToString
                    ' The not-sent section appears only when there was a failure; each failure
                    ' also adds a line to facturainfo, so both conditions hold together.
                    If (facturainfo IsNot Nothing AndAlso facturainfo <> "") AndAlso facturasnoenviadas > 0 Then
                        mostrarinfo &= vbNewLine & "Total de Facturas NO Enviadas: " & facturasnoenviadas.ToString
                        mostrarinfo &= vbNewLine & facturainfo
                    End If

                    MessageBox.Show(mostrarinfo, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Debe seleccionar al menos una factura para enviar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Also runs on errors and when the user answers No, so the progress bar is hidden,
            ' ticks are cleared and the grid is redrawn in every case.
            Me.XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            GridControl1.RefreshDataSource()
        End Try
    End Sub

    ''' <summary>
    ''' Marks ticked invoices as sent without emailing them, by saving IsSent = True through
    ''' SetStatusEnvio. Here each row is read live from the selection helper on every pass.
    ''' </summary>
    Private Sub bbtnDescartar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnDescartar.ItemClick
        Try
            If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim _cbll = New CLS_ComprobanteBAL

                If MessageBox.Show($"¿Desea marcar como enviadas la(s) [{TempGridCheckMarksSelection.SelectedCount}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim numDoc As Integer
                    Dim bookid As Integer
                    Dim serie As String
                    Dim email As String
                    Dim cinfo As CLS_ComprobanteInfo

                    Me.XtraProgressControl1.Visible = True
                    Me.XtraProgressControl1.BringToFront()

                    Me.XtraProgressControl1.Reset()
                    Me.XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        numDoc = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("num_doc"), Integer)
                        bookid = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("BookId"), Integer)
                        serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("FolioSeries").ToString
                        ' A DBNull email becomes an empty string before it is assigned to the
                        ' comprobante.
                        email = IIf(IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("Email")), "", TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("Email"))

                        cinfo = New CLS_ComprobanteInfo With {.Id = numDoc, .ComprobanteBookId = bookid, .FolioSeries = serie}
                        cinfo = _cbll.GetComprobante(cinfo)
                        cinfo.Email = email
                        cinfo.IsSent = True

                        ' A result above zero is taken as saved, and only then is the in-memory
                        ' row flagged so it leaves the view.
                        If _cbll.SetStatusEnvio(cinfo) > 0 Then
                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("IsSent") = 1
                        End If

                        Me.XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    Me.XtraProgressControl1.Visible = False

                    LoadGridDatasource()

                    ' Shown after the loop regardless of how many rows SetStatusEnvio actually
                    ' updated.
                    MessageBox.Show("Estatus de envio actualizado", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Debe seleccionar al menos una factura para descartar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Exports whatever the grid currently shows, after its filter and sort.
    ''' </summary>
    Private Sub bbtnExportar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnExportar.ItemClick
        'Exportando a Excel
        CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
    End Sub
    Private Sub bbtnAutoFiltro_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnAutoFiltro.ItemClick
        Try
            ' Opens the grid's search panel.
            Me.GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the progress control centred when the form is resized.
    ''' </summary>
    Private Sub xFEC510010_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        CenterControls()
    End Sub

    ''' <summary>
    ''' Opens a modal XML viewer for the first ticked invoice; the selection is cleared afterwards.
    ''' </summary>
    Private Sub ViewXMLBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ViewXMLBarLargeButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim numDoc As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Integer)
                Dim bookid As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("BookId"), Integer)
                Dim serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString

                Dim cbll = New CLS_ComprobanteBAL
                Dim comp = New CLS_ComprobanteInfo() With {.Id = numDoc, .ComprobanteBookId = bookid, .FolioSeries = serie}
                comp = cbll.GetComprobante(comp)

                'Abriendo el formulario de previsualizacion del XML
                Dim x = New eFacturasWinForms.xFEC750010(comp)
                x.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")
        Finally
            Me.XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick

        ' Ignores clicks while a previous addenda edit is still running.
        If Not bEnableEvents Then Return

        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try
            ' The early Return still runs Finally, so the guard flag and cursor are restored.
            ' Unlike the other handlers, this one does not clear the ticks afterwards.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para editar su addenda.")
                Return
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim numDoc As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Integer)
                Dim bookid As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("BookId"), Integer)
                Dim serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString

                Dim cbll = New CLS_ComprobanteBAL
                Dim comp = New CLS_ComprobanteInfo() With {.Id = numDoc, .ComprobanteBookId = bookid, .FolioSeries = serie}
                comp = cbll.GetComprobante(comp)

                'Abriendo el formulario para la adenda
                CLS_Addenda.VerifyAddenda(comp)
                ' Shown whenever VerifyAddenda returns without throwing.
                MessageBox.Show("Addenda agregada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show($"AddendaBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub


    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        ' Closing raises FormClosing, which saves the grid layout.
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        Process.Start("")
    End Sub


#Region "Interactuar con Base("
    'Load User Permission
    Private Sub LoadUserPermissions()
        ' Each button is enabled from one indexed entry of the permission set; if no set is
        ' returned, the buttons keep their designer state. An error is shown, but Load still
        ' continues.
        Try
            Dim _bll = New CLS_PermissionBAL
            FacturakPermissions = _bll.GetUserPermissionsOverFacturak

            If FacturakPermissions IsNot Nothing Then
                bbtnPreview.Enabled = FacturakPermissions(10)
                bbtnEnviar.Enabled = FacturakPermissions(11)
                bbtnDescartar.Enabled = FacturakPermissions(12)
                ViewXMLBarLargeButtonItem.Enabled = FacturakPermissions(13)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
            End If
        Catch ex As Exception
            MessageBox.Show($"LoadUserPermissions: {ex.Message}")
        End Try
    End Sub
#End Region

#Region "Devexpres"
    ''' <summary>
    ''' Fetches the pending invoices once and binds them; later refreshes reuse this table.
    ''' </summary>
    Private Sub InitData()
        Try

            Dim _cbll = New CLS_ComprobanteBAL

            dtPendingToSend = _cbll.GetComprobantesPendientesEnvioTable
            LoadGridDatasource()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub LoadGridDatasource()
        Try
            ' The source is cleared before a new DataView is assigned, so the grid rebinds instead
            ' of keeping the old view.
            Me.GridControl1.DataSource = Nothing
            Application.DoEvents()

            Dim _dview As New DataView(dtPendingToSend)
            ' A null isSent compared with <> 1 does not match in a DataView filter, so "is null"
            ' is needed. Rows with 0 or DBNull are shown; rows with 1 are hidden.
            _dview.RowFilter = "(isSent<>1 or isSent is null)"
            ' Rows are ordered by series, then by folio number within each series.
            _dview.Sort = "FolioSeries,FolioNumber"

            Me.GridControl1.DataSource = _dview
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show($"LoadGridDatasource: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the UUID and stamping-date columns when the configured CFD version is CFDI32. A
    ''' missing configuration, or one with Id 0 or less, leaves the columns unchanged.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            Dim _cbll = New CLS_GeneralConfigBAL
            Dim generalinfo = _cbll.LoadGeneralConfiguracion

            If generalinfo IsNot Nothing AndAlso generalinfo.Id > 0 Then
                If generalinfo.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                    Me.UUIDGridColumn.Visible = False
                    Me.FechaTimbradoGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"SetCFDVersionColumns: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report data for one invoice: the comprobante by Id and BookId, the company, the
    ''' series by name, the comprobante type by OperationType, and the operation by series and
    ''' OperationId. If any lookup throws, it shows the message and returns Nothing.
    ''' </summary>
    Private Function SetDataSourceToReport(ComprobanteId As Integer, BookId As Integer, Serie As String) As CLS_InformeInfo
        SetDataSourceToReport = Nothing
        Try
            Dim _cbllc As New CLS_ComprobanteBAL
            Dim _cbllo As New CLS_OperacionBAL
            Dim _cbllcm As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim _cbllse As New CLS_SerieBAL
            Dim _cbllt As New CLS_TipoComprobanteBAL

            Dim _comp As CLS_ComprobanteInfo
            Dim _comp_info As New CLS_ComprobanteInfo() With {.Id = ComprobanteId, .ComprobanteBookId = BookId}
            _comp = _cbllc.GetComprobante(_comp_info)

            Dim _cia As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _cbllcm.GetCompaniaInfo()
            Dim _ser As CLS_SerieInfo = _cbllse.GetSeriesBySerie(Serie)
            Dim _tco As CLS_TipoComprobanteInfo = _cbllt.GetTipoComprobante(_comp.OperationType)
            Dim _opr As CLS_OperacionInfo = _cbllo.GetOperacion(_ser, _comp.OperationId) 'NOTA: IMPORTANTE, buscar por la ID de la operacion y no por el tipo, ya que puede haber 2 operaciones con un mismo tipo de hoja.

            SetDataSourceToReport = New CLS_InformeInfo() With {.Compania = _cia, .Comprobante = _comp, .Operacion = _opr, .TipoComprobante = _tco}

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
#End Region

#Region "UserMethods"
    Private Sub CenterControls()
        ' The / operator gives a Double that is rounded when assigned to Top and Left. Example:
        ' client height 501 and control height 100 give 250.5 − 50 = 200.5, which rounds to 200.
        Me.XtraProgressControl1.Top = ((Me.ClientSize.Height / 2) - (Me.XtraProgressControl1.Height / 2))
        Me.XtraProgressControl1.Left = ((Me.ClientSize.Width / 2) - (Me.XtraProgressControl1.Width / 2))
    End Sub
#End Region


End Class
