' Lets the user link the receptor's advance-payment invoices to one operation and set how much of
' each is applied. On load the form reads the series' voucher type. For an existing operation it
' also puts the receptor RFC and total into labels. InitData then uses that RFC label to fill a
' check-mark grid with advance invoices, their balances and the amount already applied to this
' operation. Grid edits and check clicks keep the running total label in step with the Monto
' column. Saving rebuilds the operation's link rows from the checked rows and writes the UUID list
' and relation type back to the operation.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasLayer
Imports DevExpress.XtraEditors.Controls
Public Class xFEC590111

    ''' <summary>
    ''' Must be set before the form loads: Load reads its operation type and series without a null
    ''' check, and saving uses its book id for every link row.
    ''' </summary>
    Public Property SerieInfo As CLS_SerieInfo
    ''' <summary>
    ''' Held as Double but passed on through CInt; above zero selects the existing-operation path on
    ''' load, and saving always reloads the operation under this id.
    ''' </summary>
    Public Property OperationId As Double
    ''' <summary>
    ''' Set from OperationId when saving; it decides whether the operation is saved and is shown in
    ''' the success message.
    ''' </summary>
    Public Property IdPrefactura As Double
    ''' <summary>
    ''' Check-mark selection over GridView1, created in Load before InitData uses it; the checked
    ''' rows are the ones saved as links.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    Private m_OperacionInfo As CLS_OperacionInfo
    ''' <summary>
    ''' Replaced by LoadDocumentosRelacionados with the operation's stored links.
    ''' </summary>
    Dim dr As New List(Of CLS_DocumentoRelacionInfo)
    Dim SubtotalCalculado As Double = 0
    Private Sub xFEC590010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = "xFEC590111"
        SubtotalCalculado = 0
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)
        Dim bal As New CLS_OperacionBAL
        Dim tcBal As CLS_TipoComprobanteBAL
        Dim tcinfo As CLS_TipoComprobanteInfo
        m_OperacionInfo = New CLS_OperacionInfo

        tcBal = New CLS_TipoComprobanteBAL
        tcinfo = New CLS_TipoComprobanteInfo
        ' The voucher type drives both the relation-code choice below and the type label.
        tcinfo = tcBal.GetTipoComprobante(SerieInfo.OperationType)

        Dim b As New CLS_TipoRelacionBAL
        Dim dt As DataTable = New DataTable
        ' Only relation code 07 is offered; setting ItemIndex to 0 selects it, which also raises
        ' EditValueChanged and loads its note.
        Dim filters As String = "Code in ('07')"
        Dim selectFields As String = "Code,Code + '-' + Description as Description"
        dt = b.GetTiposRelacionesTable(selectFields, filters)
        TipoRelacionLookUpEdit.Properties.DataSource = dt
        TipoRelacionLookUpEdit.Properties.ValueMember = "Code"
        TipoRelacionLookUpEdit.Properties.DisplayMember = "Description"
        TipoRelacionLookUpEdit.ItemIndex = 0

        ' An existing operation fills the RFC and total labels; InitData later reads the RFC from
        ' that label, so this branch must run before it.
        If OperationId > 0 Then
            m_OperacionInfo = bal.GetOperacion(SerieInfo, CInt(OperationId))
            RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc
            SubTotalLabelControl_1.Text = CStr(m_OperacionInfo.TotalImporte)
            GeneraNotaCheckEdit.Checked = True
            LoadDocumentosRelacionados()
        Else
            RFCLabelControl_1.Text = ""
            SubTotalLabelControl_1.Text = ""
            ' With no operation, expense, free-transfer and advance types get a fixed relation
            ' code and a locked lookup; the other types keep the first row.
            Select Case tcinfo.TipoOperacion
                Case TipoOperacion.Ingreso
                Case TipoOperacion.Egreso
                    TipoRelacionLookUpEdit.EditValue = "01"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.TrasladoGratuito
                    TipoRelacionLookUpEdit.EditValue = "02"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.AnticipoClientes
                    TipoRelacionLookUpEdit.EditValue = "05" 'Anticipo
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.TrasladoComodoContable
                Case TipoOperacion.TrasladoComodoDop
            End Select
        End If

        Dim tipo As TypeCFD = tcinfo.TipoCfd
        TipoLabelControl_1.Text = tipo.ToString
        SerieLabelControl_1.Text = SerieInfo.Serie
        ' Runs last so the RFC label and the check selection are ready when the grid is filled.
        InitData()
    End Sub

    Private Sub TipoRelacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged
        Dim b As New CLS_TipoRelacionBAL
        Dim dt As DataTable = New DataTable
        ' The selected code is placed into the filter text, so the Note row read is the one for
        ' whatever code the lookup holds.
        Dim filters As String = $"Code in ('{TipoRelacionLookUpEdit.EditValue}')"
        Dim selectFields As String = "Note"
        dt = b.GetTiposRelacionesTable(selectFields, filters)

        ' A cleared lookup or a code without a note row leaves the note empty.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            MemoEdit1.Text = CStr(dt.Rows(0).Item("Note"))
        Else
            MemoEdit1.Text = ""
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' Moving focus out of the grid closes any open cell editor, so its value reaches the
            ' row before the checked rows are read.
            TipoRelacionLookUpEdit.Focus()
            Dim balComprobante2 As New BusinessLayer.CLS_ComprobanteBAL
            Dim infoComprobante As CLS_ComprobanteInfo
            Dim balserie As BusinessLayer.CLS_SerieBAL
            Dim infoSerie As CLS_SerieInfo = Nothing
            Dim infododr As CLS_DocumentoRelacionInfo
            Dim balDocumentoRelacion As CLS_DocumentoRelacionBAL
            Dim uuids As String = ""
            Dim TipoRelacion As String = CStr(Me.TipoRelacionLookUpEdit.EditValue)
            Dim oplistbal As New CLS_OperacionBAL
            Dim UpdInfo As New CLS_OperacionInfo

            ' The operation is reloaded, so only the series, id and relation fields set below
            ' differ from what is stored before it is saved again.
            UpdInfo = oplistbal.GetOperacion(SerieInfo, CInt(OperationId))
            UpdInfo.Serie = New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(SerieLabelControl_1.Text)
            IdPrefactura = OperationId
            UpdInfo.Id = CInt(IdPrefactura)
            ' Cleared first so that an empty selection saves the operation with no related UUIDs.
            UpdInfo.UUIDCFDIRelacionado = ""
            UpdInfo.TipoRelacionCFDIRelacionado = ""

            Dim relacionesNuevas As New List(Of CLS_DocumentoRelacionInfo)

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim num_doc As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioNumber"))
                    Dim serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries"))
                    Dim uuid As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID"))
                    Dim Monto As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Monto"))
                    ' Builds a comma list: a first UUID A gives "A", a second B gives "A,B".
                    uuids = $"{uuids}{If(String.IsNullOrEmpty(uuids), "", ",")}{uuid}"
                    balserie = New BusinessLayer.CLS_SerieBAL
                    infoSerie = balserie.GetSeriesBySerie(serie)
                    infoComprobante = New CLS_ComprobanteInfo
                    ' Each link copies its data from the stored voucher found by series and folio
                    ' rather than from the grid; only Monto comes from the amount in the grid.
                    infoComprobante = balComprobante2.GetComprobanteBySerieFolio(serie, CStr(num_doc))
                    balDocumentoRelacion = New CLS_DocumentoRelacionBAL
                    infododr = New CLS_DocumentoRelacionInfo
                    infododr.ComprobanteBookId = infoComprobante.ComprobanteBookId
                    infododr.ComprobanteId = infoComprobante.Id
                    infododr.FechaTimbrado = infoComprobante.FechaTimbrado
                    infododr.FolioNumber = infoComprobante.FolioNumber
                    infododr.FolioSeries = infoComprobante.FolioSeries
                    infododr.InvoiceDate = infoComprobante.InvoiceDate
                    infododr.IVA = infoComprobante.Iva
                    infododr.Moneda = infoComprobante.Moneda
                    infododr.OperationBookId = SerieInfo.BookId
                    infododr.OperationId = OperationId
                    infododr.Paridad = infoComprobante.Paridad
                    infododr.ReceptorName = infoComprobante.ReceptorName
                    infododr.ReceptorRFC = infoComprobante.ReceptorRfc
                    infododr.SubTotal = infoComprobante.SubTotal
                    infododr.Total = infoComprobante.Total
                    infododr.UUID = infoComprobante.UUID
                    infododr.TipoRelacion = CStr(TipoRelacionLookUpEdit.EditValue)
                    infododr.Monto = CDbl(Monto)
                    relacionesNuevas.Add(infododr)
                Next
                UpdInfo.UUIDCFDIRelacionado = uuids
                UpdInfo.TipoRelacionCFDIRelacionado = If(String.IsNullOrEmpty(uuids), "", TipoRelacion)
                ' Only set when at least one row is checked; otherwise the value loaded with the
                ' operation is kept.
                UpdInfo.GenNotaAnticipo = CBool(If(GeneraNotaCheckEdit.Checked, 1, 0))
            End If
            ' All links stored for this operation are deleted, so the selected rows replace them.
            ' The voucher lookups run first, so a failed lookup leaves the stored links as they
            ' were. With no row selected the operation keeps the empty UUID and relation type set
            ' above.
            balDocumentoRelacion = New CLS_DocumentoRelacionBAL
            balDocumentoRelacion.Delete(SerieInfo.BookId, CInt(OperationId))
            For Each relacionNueva As CLS_DocumentoRelacionInfo In relacionesNuevas
                balDocumentoRelacion.Save(relacionNueva)
            Next
            ' The link rows have already been replaced at this point; the operation itself is
            ' saved only for a positive id.
            If IdPrefactura > 0 Then
                oplistbal.Save(UpdInfo)
            End If


            MessageBox.Show($"Pre Factura {IdPrefactura.ToString} guardada correctamente.", "Informacion", MessageBoxButtons.OK)

            ' The form closes only after a full save; on an exception the message is shown and the
            ' form stays open with its marks as they were.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show($"Problemas al guardar Documento: {ex.Message}.", "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with this receptor's advance invoices and their balances. Any exception is
    ''' shown and the function then returns False.
    ''' </summary>
    Public Function InitData() As Boolean
        Try
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim b As New CLS_DocumentoRelacionBAL
            Dim a As New BusinessLayer.CLS_ComprobanteBAL
            Dim where As String = "isnull(EstatusRelacion,0) = 0"
            ' Fetches issued advance invoices for the receptor whose relation status is zero or
            ' null, passes each row to CheckEstatusRelacion, then runs the same query again so the
            ' grid is built from the status after those checks.
            Dim t As DataTable = a.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, PROCNASA.GLOBAL.CONFIG.DbSystem, TipoOperacion.Anticipos, where)
            For Each dr As DataRow In t.Rows
                b.CheckEstatusRelacion(dr)
            Next
            t = a.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, PROCNASA.GLOBAL.CONFIG.DbSystem, TipoOperacion.Anticipos, where)
            ' Columns added by name alone are String columns, so the values stored here are read
            ' back through CDec or late-bound conversion.
            t.Columns.Add("Saldo")
            t.Columns.Add("Monto")
            t.Columns.Add("Referencia")
            t.Columns.Add("Propina")
            t.Columns.Add("GranTotal")
            Dim total As Double = 0

            For Each row As DataRow In t.Rows
                ' Stored links for this advance invoice, looked up by its book and document
                ' number.
                Dim montoSaldos As DataTable = b.GetDocumentoRelacionTableAnticipos(row("BookID"), row("NUM_DOC"))
                If montoSaldos IsNot Nothing AndAlso montoSaldos.Rows.Count > 0 Then
                    Dim monto As Double = 0
                    For Each rowSaldos As DataRow In montoSaldos.Rows
                        ' The link belonging to this operation supplies the amount already applied
                        ' here.
                        If (OperationId = rowSaldos("OperationId")) Then
                            row("Monto") = rowSaldos("Monto")
                        End If
                        ' Only generated links reduce the balance: Total 1000 with generated links
                        ' of 300 and 200 gives Saldo 500; links not generated leave it unchanged.
                        If (Not IsDBNull(rowSaldos("IsGenerated")) AndAlso CBool(rowSaldos("IsGenerated") = 1)) Then
                            monto += rowSaldos("Monto")
                            row("Saldo") = (row("Total") - monto)
                        End If
                    Next
                Else
                    row("Monto") = "0"
                    row("Saldo") = row("Total")
                End If
                Dim opr As New CLS_OperacionBAL
                ' The operation that issued the advance supplies the reference, tip and grand
                ' total columns.
                Dim oprOpr As CLS_OperacionInfo = opr.GetOperacionByComprobante(Nothing, row("OperationBookId"), row("operationid"))
                If oprOpr IsNot Nothing Then
                    row("Referencia") = oprOpr.Observaciones2
                    row("Propina") = oprOpr.ExtraNumerico1
                    row("GranTotal") = oprOpr.ExtraNumerico5

                End If

                ' Defaults cover rows whose links exist but none matched this operation or was
                ' generated.
                If IsDBNull(row("Saldo")) Then row("Saldo") = row("Total")
                If IsDBNull(row("Monto")) Then row("Monto") = 0
                ' A positive grand total shifts a positive balance by its difference from Total:
                ' Saldo 500, Total 1000 and GranTotal 1100 give 600.
                If Not IsDBNull(row("GranTotal")) AndAlso (CDec(row("GranTotal"))) > 0 AndAlso CDec(row("Saldo")) > 0 Then
                    Dim difGranTotal As Decimal = CDec(row("GranTotal")) - CDec(row("Total"))
                    row("Saldo") = CDec(row("Saldo")) + difGranTotal
                End If

                ' The total label starts as the sum of Monto over every row.
                total += row("Monto")
            Next

            GridControl1.DataSource = t
            ' Everything is checked, then each row stays checked only if it already carries an
            ' amount for this operation, so the marks start out matching the stored links.
            TempGridCheckMarksSelection.SelectAll()
            For i = TempGridCheckMarksSelection.SelectedCount - 1 To 0 Step -1
                Dim value As Double = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Monto")
                If value > 0 Then
                    TempGridCheckMarksSelection.SelectRow(i, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(i, False)
                End If
            Next
            TotalLabelControl.Text = total.ToString
            Application.DoEvents()

            Return True
        Catch ex As System.Exception
            MessageBox.Show($"Problemas al cargar Documentos: {ex.Message}.", "Informacion", MessageBoxButtons.OK)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces dr with the operation's stored links and returns True; an exception is swallowed
    ''' and the function then returns False, its default value.
    ''' </summary>
    Public Function LoadDocumentosRelacionados() As Boolean
        Try
            Dim d As New CLS_DocumentoRelacionBAL
            dr.Clear()
            dr = d.GetDocumentoRelacionTable(SerieInfo.BookId, CInt(OperationId))
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Checks an edited Monto cell against the row's balance and keeps the row's check mark and the
    ''' total label in line with it.
    ''' </summary>
    Private Sub GridView1_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor
        If GridView1.FocusedColumn.FieldName = "Monto" Then
            Dim montoActual As Double = GridView1.FocusedValue
            Dim DiferenciaMonto As Double = 0
            Dim SaldoActual As Double = CDbl(GridView1.GetFocusedRowCellValue(Saldo))
            Dim mensaje As Object = Nothing
            ' An empty, zero or negative amount unchecks the row and becomes 0; the total drops by
            ' the old amount, so total 500 with an old amount of 200 becomes 300.
            If IsNothing(e.Value) OrElse CObj(e.Value).ToString = "" OrElse CObj(e.Value) <= 0 Then
                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, False)
                e.Value = 0
                e.Valid = True
                Dim dif As Double = CObj(e.Value) - montoActual
                DiferenciaMonto = CDbl(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + dif
            Else
                ' An amount above Saldo, the balance from InitData including the grand-total
                ' adjustment, is rejected, and the cell, mark and total stay unchanged.
                If CDbl(e.Value) > SaldoActual Then
                    e.Valid = False
                    e.ErrorText = "El monto no puede ser mayor al saldo del anticipo"
                    mensaje = e.ErrorText
                    Exit Sub
                End If
                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, True)
                e.Value = CDbl(e.Value)
                e.Valid = True
                ' The total moves by new minus old: total 500, old 200 and new 350 give 650.
                Dim dif As Double = CObj(e.Value) - montoActual
                DiferenciaMonto = CDbl(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + dif
            End If
            ' The accepted value is written to the row so later reads of Monto, including the
            ' save, see it.
            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, "Monto", e.Value)
            TotalLabelControl.Text = DiferenciaMonto.ToString

        End If
    End Sub

    Private Sub GridView1_RowCellClick(sender As System.Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Clicking the Mark cell of a row the selection reports as unchecked takes the focused
        ' row's Monto off the total and sets that row's Monto to 0; total 650 with Monto 350
        ' leaves 300.
        If e.Column.Caption = "Mark" And TempGridCheckMarksSelection.IsRowSelected(e.RowHandle) = False Then
            Dim precio As Double = GridView1.GetFocusedRowCellValue(Monto)
            Dim total As Double = CDbl(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) - precio
            TotalLabelControl.Text = total.ToString
            GridView1.SetRowCellValue(e.RowHandle, "Monto", 0)
        End If

    End Sub
End Class
