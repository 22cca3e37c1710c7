' Shows the advance-payment vouchers issued to the receptor RFC of a pre-invoice operation, lets
' the user check some and assign each an amount, and saves those choices as the operation's
' related documents. Load reads the serie and operation, fills the relation-type lookup and header
' labels, then calls InitData to build the grid. InitData and the grid handlers keep
' TotalLabelControl equal to the sum of the Monto column. TempGridCheckMarksSelection holds the
' check marks, and the save handler reads them. SerieInfo and OperationId must be set before the
' form loads.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.CFD.V33
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.DXErrorProvider

Public Class xFEC590110

    Public Property SerieInfo As CLS_SerieInfo
    Public Property OperationId As Double
    Public Property IdPrefactura As Double
    ''' <summary>
    ''' Check-mark helper bound to GridView1 when the form loads; the save handler takes the rows to
    ''' relate from its selection.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim m_OperacionInfo As CLS_OperacionInfo
    ''' <summary>
    ''' Filled by LoadDocumentosRelacionados with the relations already stored for this book and
    ''' operation.
    ''' </summary>
    Dim dr As New List(Of CLS_DocumentoRelacionInfo)
    Private SubtotalCalculado As Double = 0.0

    Private Sub xFEC590010_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.FormNameBarStaticItem.Caption = "xFEC590110"

        SubtotalCalculado = 0.0
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)
        Dim _CLS_OperacionBAL As New CLS_OperacionBAL
        m_OperacionInfo = New CLS_OperacionInfo()
        Dim _CLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
        Dim _CLS_TipoComprobanteInfo As New CLS_TipoComprobanteInfo
        ' SerieInfo is read here without a check, so it must be assigned before the form is shown.
        _CLS_TipoComprobanteInfo = _CLS_TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

        Dim _CLS_TipoRelacionBAL As New CLS_TipoRelacionBAL
        Dim Tabla As New DataTable()
        ' Builds a select list that returns the code plus a column aliased as Description holding
        ' "code-description", so the lookup displays both parts.
        Dim columns As String = String.Format("{0},{0} + '-' + {1} as {1}", CLS_TipoRelacionInfo.Columns.Code.ToString, CLS_TipoRelacionInfo.Columns.Description.ToString)

        ' The filter limits the lookup to relation type '07'.
        Tabla = _CLS_TipoRelacionBAL.GetTiposRelacionesTable(columns, String.Format("{0} in ('07')", CLS_TipoRelacionInfo.Columns.Code.ToString))
        TipoRelacionLookUpEdit.Properties.DataSource = Tabla
        TipoRelacionLookUpEdit.Properties.ValueMember = CLS_TipoRelacionInfo.Columns.Code.ToString
        TipoRelacionLookUpEdit.Properties.DisplayMember = CLS_TipoRelacionInfo.Columns.Description.ToString
        ' Selecting the first row changes EditValue, so the EditValueChanged handler below loads
        ' that type's note into the memo.
        TipoRelacionLookUpEdit.ItemIndex = 0
        ' An existing operation supplies the RFC that InitData filters vouchers by, and its stored
        ' relations.
        If OperationId > 0 Then
            m_OperacionInfo = _CLS_OperacionBAL.GetOperacion(SerieInfo, OperationId)

            Me.RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc
            Me.SubTotalLabelControl_1.Text = m_OperacionInfo.TotalImporte
            LoadDocumentosRelacionados()
        Else
            Me.RFCLabelControl_1.Text = ""
            Me.SubTotalLabelControl_1.Text = ""
            ' A new operation takes its relation type from the voucher type, and for credit notes,
            ' returns and payments the lookup is then locked.
            Select Case _CLS_TipoComprobanteInfo.TipoOperacion
                Case TipoOperacion.VentasGravadas_Efectivo
                Case TipoOperacion.NotaCredito : TipoRelacionLookUpEdit.EditValue = "01" : TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.NotaDevolucion : TipoRelacionLookUpEdit.EditValue = "02" : TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.Pago : TipoRelacionLookUpEdit.EditValue = "05" : TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.VentasExportacion
                Case TipoOperacion.VentaSinIva
            End Select
        End If
        Dim _TypeCFD As TypeCFD
        _TypeCFD = _CLS_TipoComprobanteInfo.TipoCfd
        Me.TipoLabelControl_1.Text = _TypeCFD.ToString
        Me.SerieLabelControl_1.Text = SerieInfo.Serie

        ' Runs last so the RFC label is already set when InitData queries vouchers.
        InitData()
    End Sub

    Private Sub TipoRelacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged
        Dim _CLS_TipoRelacionBAL As New CLS_TipoRelacionBAL
        Dim Tabla As New DataTable()
        Dim columns As String = String.Format("{0}", CLS_TipoRelacionInfo.Columns.Note.ToString)
        ' Single quotes in the edit value are doubled so the value stays inside the quoted filter
        ' literal.
        Tabla = _CLS_TipoRelacionBAL.GetTiposRelacionesTable(columns, String.Format("{0} in ('{1}')", CLS_TipoRelacionInfo.Columns.Code.ToString, Convert.ToString(TipoRelacionLookUpEdit.EditValue).Replace("'", "''")))

        ' With no matching row the memo is cleared rather than left showing the previous type's
        ' note.
        If Tabla IsNot Nothing AndAlso Tabla.Rows.Count > 0 Then
            MemoEdit1.Text = Tabla.Rows(0)(CLS_TipoRelacionInfo.Columns.Note.ToString)
        Else
            MemoEdit1.Text = ""
        End If
    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' Moves focus off the grid so a Monto cell still being edited goes through validation
            ' and is posted before the selection is read.
            TipoRelacionLookUpEdit.Focus()
            Dim _CLS_ComprobanteBAL As New CLS_ComprobanteBAL
            Dim _CLS_ComprobanteInfo As CLS_ComprobanteInfo
            Dim _CLS_SerieInfo As CLS_SerieInfo = Nothing
            Dim _CLS_DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL

            Dim UUIDCFDIRelacionado As String = ""
            Dim TipoRelacionCFDIRelacionado As String = TipoRelacionLookUpEdit.EditValue
            Dim _CLS_OperacionBAL As New CLS_OperacionBAL
            Dim _CLS_OperacionInfo As New CLS_OperacionInfo

            ' The operation is reloaded from storage and its two relation fields are cleared, so
            ' unchecking every row also clears them when it is saved.
            _CLS_OperacionInfo = _CLS_OperacionBAL.GetOperacion(Me.SerieInfo, OperationId)
            _CLS_OperacionInfo.Serie = New CLS_SerieBAL().GetSeriesBySerie(SerieLabelControl_1.Text)
            IdPrefactura = OperationId
            _CLS_OperacionInfo.Id = IdPrefactura
            _CLS_OperacionInfo.UUIDCFDIRelacionado = ""
            _CLS_OperacionInfo.TipoRelacionCFDIRelacionado = ""
            Dim relacionesNuevas As New List(Of CLS_DocumentoRelacionInfo)
            ' Each checked row is turned into a relation record built from the stored voucher
            ' found by serie and folio, with the amount typed in the grid.
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                For X As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim Folio As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(X), DataRowView)("FolioNumber")
                    Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(X), DataRowView)("FolioSeries")
                    Dim UUID As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(X), DataRowView)("UUID")
                    Dim Monto As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(X), DataRowView)("Monto")

                    ' Joins UUIDs with commas and no leading comma: after "A" and then "B" the
                    ' value is "A,B".
                    UUIDCFDIRelacionado = String.Format("{0}{1}{2}", UUIDCFDIRelacionado, If(String.IsNullOrEmpty(UUIDCFDIRelacionado), "", ","), UUID)

                    _CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                    _CLS_ComprobanteInfo = New CLS_ComprobanteInfo
                    _CLS_ComprobanteInfo = _CLS_ComprobanteBAL.GetComprobanteBySerieFolio(Serie, Folio)
                    'Save DocumentoRelacion
                    Dim _CLS_DocumentoRelacionInfo As New CLS_DocumentoRelacionInfo
                    _CLS_DocumentoRelacionInfo.ComprobanteBookId = _CLS_ComprobanteInfo.ComprobanteBookId
                    _CLS_DocumentoRelacionInfo.ComprobanteId = _CLS_ComprobanteInfo.Id
                    _CLS_DocumentoRelacionInfo.FechaTimbrado = _CLS_ComprobanteInfo.FechaTimbrado
                    _CLS_DocumentoRelacionInfo.FolioNumber = _CLS_ComprobanteInfo.FolioNumber
                    _CLS_DocumentoRelacionInfo.FolioSeries = _CLS_ComprobanteInfo.FolioSeries
                    _CLS_DocumentoRelacionInfo.InvoiceDate = _CLS_ComprobanteInfo.InvoiceDate
                    _CLS_DocumentoRelacionInfo.IVA = _CLS_ComprobanteInfo.Iva
                    _CLS_DocumentoRelacionInfo.Moneda = _CLS_ComprobanteInfo.Moneda
                    _CLS_DocumentoRelacionInfo.OperationBookId = SerieInfo.BookId
                    _CLS_DocumentoRelacionInfo.OperationId = OperationId
                    _CLS_DocumentoRelacionInfo.Paridad = _CLS_ComprobanteInfo.Paridad
                    _CLS_DocumentoRelacionInfo.ReceptorName = _CLS_ComprobanteInfo.ReceptorName
                    _CLS_DocumentoRelacionInfo.ReceptorRFC = _CLS_ComprobanteInfo.ReceptorRfc
                    _CLS_DocumentoRelacionInfo.SubTotal = _CLS_ComprobanteInfo.SubTotal
                    _CLS_DocumentoRelacionInfo.Total = _CLS_ComprobanteInfo.Total
                    _CLS_DocumentoRelacionInfo.UUID = _CLS_ComprobanteInfo.UUID
                    _CLS_DocumentoRelacionInfo.TipoRelacion = TipoRelacionLookUpEdit.EditValue
                    _CLS_DocumentoRelacionInfo.Monto = Monto
                    relacionesNuevas.Add(_CLS_DocumentoRelacionInfo)
                Next
                ' Set only when at least one row was checked, so the relation type is never stored
                ' without UUIDs.
                _CLS_OperacionInfo.UUIDCFDIRelacionado = UUIDCFDIRelacionado
                _CLS_OperacionInfo.TipoRelacionCFDIRelacionado = If(String.IsNullOrEmpty(UUIDCFDIRelacionado), "", TipoRelacionCFDIRelacionado)
            End If
            ' Existing relations for this operation are removed and the checked rows are saved
            ' again. With nothing checked, the operation keeps no relations and both relation
            ' fields stay empty. The voucher lookups run first, so a failed lookup leaves the
            ' stored relations as they were.
            _CLS_DocumentoRelacionBAL.Delete(SerieInfo.BookId, OperationId)
            For Each relacionNueva As CLS_DocumentoRelacionInfo In relacionesNuevas
                _CLS_DocumentoRelacionBAL.Save(relacionNueva)
            Next

            ' The operation is saved only for a positive id, but the relation records above are
            ' written either way.
            If Me.IdPrefactura > 0 Then
                _CLS_OperacionBAL.Save(_CLS_OperacionInfo)
            End If

            MessageBox.Show(String.Format("Pre Factura {0} guardada correctamente.", Me.IdPrefactura.ToString), "Informacion", MessageBoxButtons.OK)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("Problemas al guardar Documento: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Public Function InitData() As Boolean
        Try
            ' Unbinds the grid before the two queries so it shows no stale rows while they run.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim _CLS_DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
            Dim _CLS_ComprobanteBAL As New CLS_ComprobanteBAL

            ' Keeps only vouchers whose relation status is null or zero.
            Dim WhereClause As String = "isnull(EstatusRelacion,0) = 0"
            Dim ComprobantesEmitidosTable = _CLS_ComprobanteBAL.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem, TipoOperacion.Anticipo, WhereClause)

            ' Each candidate row goes through CheckEstatusRelacion, then the same query runs again
            ' so the grid is built from the data as it stands after those calls.
            For Each dr As DataRow In ComprobantesEmitidosTable.Rows
                _CLS_DocumentoRelacionBAL.CheckEstatusRelacion(dr)
            Next

            ComprobantesEmitidosTable = _CLS_ComprobanteBAL.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem, TipoOperacion.Anticipo, WhereClause)
            'Extension de columnas a la tabla de comprobantes para el calculo de saldos
            ComprobantesEmitidosTable.Columns.Add("Saldo")
            ComprobantesEmitidosTable.Columns.Add("Monto")
            ComprobantesEmitidosTable.Columns.Add("Referencia")

            Dim Total As Double = 0.0
            For Each dr As DataRow In ComprobantesEmitidosTable.Rows
                ' Relations recorded against this voucher, found by its book and document number.
                Dim DocsRelacionados As DataTable = _CLS_DocumentoRelacionBAL.GetDocumentoRelacionTableAnticipos(dr("BookID"), dr("NUM_DOC"))

                If DocsRelacionados IsNot Nothing AndAlso DocsRelacionados.Rows.Count > 0 Then
                    Dim MontoTotalRelacionados As Double = 0.0

                    For Each RowRelacionados As DataRow In DocsRelacionados.Rows
                        ' Monto shows only the amount this operation already assigned to the
                        ' voucher; other operations' amounts affect Saldo alone.
                        If Me.OperationId = RowRelacionados("OperationId") Then
                            dr("Monto") = RowRelacionados("Monto")
                        End If
                        ' Saldo subtracts only generated relations, summed as the loop goes: Total
                        ' 1000 with generated amounts 300 and 200 ends at 500.
                        If (Not IsDBNull(RowRelacionados("IsGenerated")) AndAlso CBool(RowRelacionados("IsGenerated") = 1)) Then
                            MontoTotalRelacionados += RowRelacionados("Monto")
                            dr("Saldo") = dr("Total") - MontoTotalRelacionados
                        End If
                    Next
                Else
                    dr("Monto") = "0"
                    dr("Saldo") = dr("Total")
                End If

                Dim _CLS_OperacionBAL As New CLS_OperacionBAL
                Dim _operacion As CLS_OperacionInfo
                ' Referencia shows Observaciones2 of the operation that issued the voucher, left
                ' empty when none is found.
                _operacion = _CLS_OperacionBAL.GetOperacionByComprobante(Nothing, dr("OperationBookId"), dr("operationid"))
                If _operacion IsNot Nothing Then
                    dr("Referencia") = _operacion.Observaciones2
                End If

                ' Covers vouchers whose relations exist but none are generated, so Saldo is still
                ' the full Total.
                If IsDBNull(dr("Saldo")) Then dr("Saldo") = dr("Total")

                If IsDBNull(dr("Monto")) Then dr("Monto") = 0

                ' Total is the sum of Monto over all rows, the value shown in TotalLabelControl.
                Total += dr("Monto")
            Next

            GridControl1.DataSource = ComprobantesEmitidosTable
            ' Everything is checked, then rows with no assigned amount are unchecked, so only
            ' vouchers already holding an amount for this operation start checked.
            TempGridCheckMarksSelection.SelectAll()
            ' Runs from the last selected index down, so unchecking a row does not shift the
            ' indices still to be visited.
            For X As Integer = TempGridCheckMarksSelection.SelectedCount - 1 To 0 Step -1
                Dim Monto As Double = TryCast(TempGridCheckMarksSelection.GetSelectedRow(X), DataRowView)("Monto")
                If (Monto > 0) Then
                    TempGridCheckMarksSelection.SelectRow(X, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(X, False)
                End If
            Next

            TotalLabelControl.Text = Total.ToString
            Application.DoEvents()
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Problemas al cargar anticipos: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Function

    ''' <summary>
    ''' Returns True after replacing the list; any exception is swallowed and the function returns
    ''' False, leaving the list empty.
    ''' </summary>
    Public Function LoadDocumentosRelacionados() As Boolean
        Try
            Dim _CLS_DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
            dr.Clear()
            dr = _CLS_DocumentoRelacionBAL.GetDocumentoRelacionTable(SerieInfo.BookId, OperationId)
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Sub GridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' When the Mark cell is clicked and the row is not selected at that moment, its amount
        ' comes off the total and its Monto is reset to 0, so an unchecked row adds nothing: total
        ' 800 with a row of 300 becomes 500.
        If (e.Column.Caption = "Mark" And Not TempGridCheckMarksSelection.IsRowSelected(e.RowHandle)) Then
            Dim iRestar As Double = CDbl(GridView1.GetRowCellValue(e.RowHandle, Me.Monto))
            ' An empty label counts as 0.
            Dim iTotal As Double = Convert.ToDouble(IIf(Me.TotalLabelControl.Text = "", 0, Me.TotalLabelControl.Text)) - iRestar
            Me.TotalLabelControl.Text = iTotal.ToString

            GridView1.SetRowCellValue(e.RowHandle, "Monto", 0)

        End If
    End Sub

    Private Sub GridView1_ValidatingEditor(sender As Object,
                                           e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor

        ' Only Monto edits are checked; the total label is moved by the difference between the old
        ' and new cell value instead of being summed again.
        If GridView1.FocusedColumn.FieldName = "Monto" Then
            Dim MontoViejo As Double = CDbl(GridView1.FocusedValue)
            Dim MontoActual As Double = 0.0
            Dim Saldo As Double = Convert.ToDouble(GridView1.GetFocusedRowCellValue(Me.Saldo))
            Dim ErrorText As Object = Nothing

            ' OrElse stops before the numeric comparison when the value is Nothing or empty; an
            ' empty, zero or negative amount becomes 0 and unchecks the row.
            If (e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0) Then
                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, False)
                e.Value = 0
                e.Valid = True
                Dim DeltaTotal As Double = e.Value - MontoViejo
                MontoActual = Convert.ToDouble(IIf(Me.TotalLabelControl.Text = "", 0, Me.TotalLabelControl.Text)) + DeltaTotal
            Else
                ' An amount above the row's Saldo is rejected with an error and nothing changes:
                ' with Saldo 400, entering 450 keeps the old value.
                If Convert.ToDouble(e.Value) > Saldo Then
                    e.Valid = False
                    e.ErrorText = "El monto no puede ser mayor al saldo del anticipo"
                    ErrorText = e.ErrorText
                    Exit Sub
                Else
                    ' A valid amount checks the row, and the total moves by the difference: total
                    ' 500, old amount 200, new 350 gives 650.
                    TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, True)
                    e.Value = Convert.ToDouble(e.Value)
                    e.Valid = True
                    Dim DeltaTotal As Double = e.Value - MontoViejo
                    MontoActual = Convert.ToDouble(IIf(Me.TotalLabelControl.Text = "", 0, Me.TotalLabelControl.Text)) + DeltaTotal
                End If
            End If

            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, "Monto", e.Value)
            TotalLabelControl.Text = MontoActual.ToString
        End If
    End Sub

End Class
