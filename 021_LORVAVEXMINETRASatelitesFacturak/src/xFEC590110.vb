' Lets the user choose which issued advance-payment vouchers of the operation's receiver are
' linked to an operation, and how much of each is applied. SerieInfo and OperationId must be set
' before the form loads, because Load reads both. Load fills the relation-type lookup, reads the
' operation and then calls InitData. InitData builds the voucher grid with each voucher's
' remaining balance, the amount already applied by this operation, and a running total. Grid
' clicks and amount edits keep the tick marks and TotalLabelControl in step with the Monto column.
' Saving turns the ticked rows into relation records, replaces the operation's stored links with
' them and writes the joined UUIDs onto the operation.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.GLOBAL

Public Class xFEC590110
    ''' <summary>
    ''' Its BookId is the operation book under which links are deleted and saved, and its Serie
    ''' fills the series label.
    ''' </summary>
    Property SerieInfo As CLS_SerieInfo
    ''' <summary>
    ''' At 0 or less Load skips reading the operation, so the RFC label stays empty when InitData
    ''' queries vouchers.
    ''' </summary>
    Property OperationId As Double
    ''' <summary>
    ''' Set to OperationId on save; the operation itself is written back only when this is above 0.
    ''' </summary>
    Property IdPrefactura As Double
    ''' <summary>
    ''' Tick-mark helper over GridView1; its selected rows are the vouchers that saving links.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim m_OperacionInfo As CLS_OperacionInfo
#Region "Declaraciones"

    ''' <summary>
    ''' Links already stored for the operation, replaced by LoadDocumentosRelacionados. Inside
    ''' InitData the loop variables named dr are rows and hide this field.
    ''' </summary>
    Dim dr As New List(Of CLS_DocumentoRelacionInfo)
#End Region
    ' Variable global
    Dim SubtotalCalculado As Double = 0
    Private Sub xFEC590010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = "xFEC590110"
        SubtotalCalculado = 0
        ' The helper must exist before InitData, which ticks rows through it.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)

        Dim oOpeBal As New CLS_OperacionBAL
        m_OperacionInfo = New CLS_OperacionInfo

        Dim oTipBal As New CLS_TipoComprobanteBAL
        Dim oTipInfo As New CLS_TipoComprobanteInfo
        ' The voucher type decides below which relation type a new operation gets and what the
        ' type label shows.
        oTipInfo = oTipBal.GetTipoComprobante(SerieInfo.OperationType)

        Dim oTBal As New CLS_TipoRelacionBAL
        Dim dt As New DataTable
        ' The lookup shows code and description joined by a hyphen, while its stored value stays
        ' the bare code.
        Dim selectedFields = String.Format("{0},{0} + '-' + {1} as {1}", "Code", "Description")

        dt = oTBal.GetTiposRelacionesTable(selectedFields, String.Format("{0} in ('07')", "Code"))
        TipoRelacionLookUpEdit.Properties.DataSource = dt
        TipoRelacionLookUpEdit.Properties.ValueMember = "Code"
        TipoRelacionLookUpEdit.Properties.DisplayMember = "Description"

        TipoRelacionLookUpEdit.ItemIndex = 0


        ' An existing operation supplies the receiver RFC that InitData filters vouchers by, and
        ' the amount shown as subtotal.
        If OperationId > 0 Then
            m_OperacionInfo = oOpeBal.GetOperacion(SerieInfo, OperationId)
            RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc
            SubTotalLabelControl_1.Text = m_OperacionInfo.TotalImporte
            LoadDocumentosRelacionados()
        Else

            RFCLabelControl_1.Text = ""
            SubTotalLabelControl_1.Text = ""

            ' For a new operation, credit notes and advances fix the relation type and lock the
            ' lookup; invoices, withholdings and debit notes keep the preselected entry.
            Select Case oTipInfo.TipoOperacion
                Case TipoOperacion.Factura, TipoOperacion.Retencion, TipoOperacion.NotaCargo
                Case TipoOperacion.NotaCredito
                    TipoRelacionLookUpEdit.EditValue = "01"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.NotaCredito
                    TipoRelacionLookUpEdit.EditValue = "02"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.Anticipos
                    TipoRelacionLookUpEdit.EditValue = "05"
                    TipoRelacionLookUpEdit.Enabled = False
            End Select
        End If


        Dim x = oTipInfo.TipoCfd
        TipoLabelControl_1.Text = x.ToString
        SerieLabelControl_1.Text = SerieInfo.Serie
        ' InitData runs last because it reads the RFC label set above.
        InitData()
    End Sub

    Private Sub TipoRelacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged
        Dim oTipoRelacionBAL As New CLS_TipoRelacionBAL
        Dim selectedTable As New DataTable
        Dim selectedFields = String.Format("{0}", "Note")
        ' Single quotes in the code are doubled before it goes into the filter text.
        selectedTable = oTipoRelacionBAL.GetTiposRelacionesTable(selectedFields, String.Format("{0} in ('{1}')", "Code", Convert.ToString(TipoRelacionLookUpEdit.EditValue).Replace("'", "''")))

        ' A cleared lookup or a code without a note row leaves the note empty.
        If selectedTable IsNot Nothing AndAlso selectedTable.Rows.Count > 0 Then
            MemoEdit1.Text = selectedTable.Rows(0).Item("Note")
        Else
            MemoEdit1.Text = ""
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            TipoRelacionLookUpEdit.Focus()

            Dim oCompBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Dim oDocuBal As New CLS_DocumentoRelacionBAL
            Dim stringUUIDs As String = ""
            Dim tipoRelacion As String = TipoRelacionLookUpEdit.EditValue
            Dim oOpeBal As New CLS_OperacionBAL
            Dim oOperacionInfo As New CLS_OperacionInfo
            ' The operation is read again from storage, and its related-UUID fields are rebuilt
            ' from the ticked rows only.
            oOperacionInfo = oOpeBal.GetOperacion(SerieInfo, OperationId)
            ' The series is looked up again from the text on the series label.
            oOperacionInfo.Serie = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
            IdPrefactura = OperationId
            oOperacionInfo.Id = IdPrefactura
            oOperacionInfo.UUIDCFDIRelacionado = ""
            oOperacionInfo.TipoRelacionCFDIRelacionado = ""

            Dim relacionesNuevas As New List(Of CLS_DocumentoRelacionInfo)

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                For i As Int32 = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim ifolio As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("FolioNumber")
                    Dim folioSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("FolioSeries")
                    Dim UUID As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("UUID")
                    Dim Monto As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("Monto")
                    ' UUIDs are joined with commas, so ticked rows with UUIDs A and B give "A,B".
                    stringUUIDs = String.Format("{0}{1}{2}", stringUUIDs, IIf(String.IsNullOrEmpty(stringUUIDs), "", ","), UUID)

                    Dim oSerieInfo As CLS_SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(folioSerie)
                    ' The stored voucher is fetched by series and folio; its fields fill the link,
                    ' while the amount comes from the grid row and the book from this form's
                    ' series.
                    Dim oComprob As CLS_ComprobanteInfo = oCompBal.GetComprobanteBySerieFolio(folioSerie, ifolio)

                    Dim oDRInfo As New CLS_DocumentoRelacionInfo

                    oDRInfo.ComprobanteBookId = oComprob.ComprobanteBookId
                    oDRInfo.ComprobanteId = oComprob.Id
                    oDRInfo.FechaTimbrado = oComprob.FechaTimbrado
                    oDRInfo.FolioNumber = oComprob.FolioNumber
                    oDRInfo.FolioSeries = oComprob.FolioSeries
                    oDRInfo.InvoiceDate = oComprob.InvoiceDate
                    oDRInfo.IVA = oComprob.Iva
                    oDRInfo.Moneda = oComprob.Moneda
                    oDRInfo.OperationBookId = SerieInfo.BookId
                    oDRInfo.OperationId = OperationId
                    oDRInfo.Paridad = oComprob.Paridad
                    oDRInfo.ReceptorName = oComprob.ReceptorName
                    oDRInfo.ReceptorRFC = oComprob.ReceptorRfc
                    oDRInfo.SubTotal = oComprob.SubTotal
                    oDRInfo.Total = oComprob.Total
                    oDRInfo.UUID = oComprob.UUID
                    oDRInfo.TipoRelacion = TipoRelacionLookUpEdit.EditValue
                    oDRInfo.Monto = Monto
                    relacionesNuevas.Add(oDRInfo)
                Next

                oOperacionInfo.UUIDCFDIRelacionado = stringUUIDs
                ' The relation type is recorded only when at least one UUID was joined.
                oOperacionInfo.TipoRelacionCFDIRelacionado = IIf(String.IsNullOrEmpty(stringUUIDs), "", tipoRelacion)
            End If

            ' Existing links are removed and only the ticked rows are written back, so unticking
            ' every row leaves the operation with no links. The voucher lookups run first, so a
            ' failed lookup leaves the stored links as they were.
            oDocuBal.Delete(SerieInfo.BookId, OperationId)
            For Each relacionNueva As CLS_DocumentoRelacionInfo In relacionesNuevas
                oDocuBal.Save(relacionNueva)
            Next

            ' IdPrefactura equals OperationId here, so a form opened with no operation replaces
            ' links but does not save the operation.
            If IdPrefactura > 0 Then
                oOpeBal.Save(oOperacionInfo)
            End If


            MessageBox.Show(String.Format("Pre Factura {0} guardada correctamente.", IdPrefactura.ToString), "Informacion", MessageBoxButtons.OK)
            Me.Close()
        Catch ex As Exception
            ' On any error the form stays open with the user's selections.
            MessageBox.Show(String.Format("Problemas al guardar Documento: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub
    Function InitData() As Boolean
        Try
            ' The grid is unbound and pending UI messages are processed so the old rows disappear
            ' before the queries run.
            GridControl1.DataSource = Nothing
            Application.DoEvents()

            Dim oConfBAL As New CLS_DocumentoRelacionBAL
            Dim oCompBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

            ' Only vouchers whose relation status is null or 0 are listed.
            Dim filter = "isnull(EstatusRelacion,0) = 0"
            Dim dt = oCompBAL.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, CONFIG.DbSystem, TipoOperacion.Anticipos, filter)
            For Each dr As DataRow In dt.Rows
                ' Every listed voucher goes through CheckEstatusRelacion first; the list is then
                ' read again with the same filter, so the grid reflects the state after those
                ' checks.
                oConfBAL.CheckEstatusRelacion(dr)
            Next

            dt = oCompBAL.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, CONFIG.DbSystem, TipoOperacion.Anticipos, filter)

            ' Columns added by name only are string columns; Monto values are converted when added
            ' to the total or compared.
            dt.Columns.Add("Saldo")
            dt.Columns.Add("Monto")
            dt.Columns.Add("Referencia")
            Dim itotalMonto As Double = 0.0
            For Each dr As DataRow In dt.Rows
                ' Links recorded against this voucher, by book and document number, give the
                ' amount this operation applies and the balance left after generated links.
                Dim dtDocumentoRelacionado As DataTable = oConfBAL.GetDocumentoRelacionTableAnticipos(dr("BookID"), dr("NUM_DOC"))
                If Not dtDocumentoRelacionado Is Nothing AndAlso dtDocumentoRelacionado.Rows.Count > 0 Then
                    Dim itotalPagos As Double = 0.0
                    For Each ddr As DataRow In dtDocumentoRelacionado.Rows
                        ' The link belonging to this operation supplies the editable amount; if
                        ' several match, the last one wins.
                        If OperationId = ddr("OperationId") Then
                            dr("Monto") = ddr("Monto")
                        End If
                        'sum solo generated
                        If Not IsDBNull(ddr("IsGenerated")) AndAlso ddr("IsGenerated") = 1 Then
                            itotalPagos += ddr("Monto")
                            dr("Saldo") = dr("Total") - itotalPagos
                        End If
                    Next
                Else
                    ' A voucher with no links shows its whole total as balance and nothing
                    ' applied.
                    dr("Monto") = "0"
                    dr("Saldo") = dr("Total")
                End If
                ' The reference comes from the voucher's operation and stays empty when none is
                ' found.
                Dim operacionInfo As CLS_OperacionInfo = (New CLS_OperacionBAL).GetOperacionByComprobante(Nothing, dr("OperationBookId"), dr("operationid"))
                If Not operacionInfo Is Nothing Then
                    dr("Referencia") = operacionInfo.Observaciones2
                End If
                ' Links with none generated leave Saldo unset, so the full total applies; no link
                ' for this operation leaves Monto unset, so it becomes 0.
                If IsDBNull(dr("Saldo")) Then
                    dr("Saldo") = dr("Total")
                End If
                If IsDBNull(dr("Monto")) Then
                    dr("Monto") = 0
                End If
                itotalMonto = itotalMonto + dr("Monto")

            Next

            GridControl1.DataSource = dt
            'seleccionar todos
            TempGridCheckMarksSelection.SelectAll()
            For i As Int32 = TempGridCheckMarksSelection.SelectedCount - 1 To 0 Step -1
                Dim dMonto As Double = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("Monto")
                If dMonto > 0 Then
                    TempGridCheckMarksSelection.SelectRow(i, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(i, False)
                End If
            Next
            TotalLabelControl.Text = itotalMonto.ToString
            Application.DoEvents()
            ' Returns True only when loading finished; after an error the message is shown and the
            ' result is False.
            InitData = True
        Catch ex As Exception
            MessageBox.Show(String.Format("Problemas al cargar anticipos: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try

    End Function
    Function LoadDocumentosRelacionados() As Boolean
        Try
            Dim DocRelacionadoBAL As New CLS_DocumentoRelacionBAL
            ' The field is cleared and then replaced by the result; any error is swallowed and the
            ' method returns False.
            dr.Clear()
            dr = DocRelacionadoBAL.GetDocumentoRelacionTable(SerieInfo.BookId, OperationId)
            LoadDocumentosRelacionados = True
        Catch ex As Exception

        End Try
    End Function
    Private Sub GridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Monto here is the grid column object. When the Mark cell is clicked on a row the helper
        ' reports unselected, its amount leaves the total and the cell is zeroed: total 500 and
        ' row amount 150 give 350. An empty total label counts as 0.
        If e.Column.Caption = "Mark" And Not TempGridCheckMarksSelection.IsRowSelected(e.RowHandle) Then
            Dim MontoRow As Double = GridView1.GetRowCellValue(e.RowHandle, Monto)
            Dim Total As Double = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) - MontoRow
            TotalLabelControl.Text = Total.ToString
            GridView1.SetRowCellValue(e.RowHandle, "Monto", 0)

        End If
    End Sub

    Private Sub GridView1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor
        If GridView1.FocusedColumn.FieldName = "Monto" Then
            ' The total moves by new minus old amount: total 500, old 100 and new 250 give 650.
            Dim preValue As Double = GridView1.FocusedValue
            Dim newTotal As Double = 0
            Dim Saldo As Double = Convert.ToDouble(GridView1.GetFocusedRowCellValue(Me.Saldo))
            ' Empty, zero or negative input unticks the row and stores 0, taking the old amount
            ' off the total.
            If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, False)
                e.Value = 0
                e.Valid = True

                Dim res As Double
                res = e.Value - preValue
                newTotal = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + res
            Else
                ' An amount above the voucher's balance is rejected and nothing else changes; an
                ' amount equal to the balance is accepted.
                If Convert.ToDouble(e.Value) > Saldo Then
                    e.Valid = False
                    e.ErrorText = "El monto no puede ser mayor al saldo del anticipo"
                    Dim ss As String = e.ErrorText
                    Return
                Else
                    ' A valid positive amount ticks the row.
                    TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, True)
                    e.Value = Convert.ToDouble(e.Value)
                    e.Valid = True

                    Dim res As Double
                    res = e.Value - preValue
                    newTotal = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + res
                End If

            End If

            ' The accepted value is written to the cell at once, so the Monto read on save and on
            ' unticking matches the total label.
            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, "Monto", e.Value)
            TotalLabelControl.Text = newTotal.ToString
        End If

    End Sub

End Class
