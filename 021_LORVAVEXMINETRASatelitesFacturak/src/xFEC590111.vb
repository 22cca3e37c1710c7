' Lets the user tie a pre-invoice operation to advance-payment vouchers already issued to the same
' receiver, and choose how much of each advance to apply. On load the form reads the operation and
' its receiver RFC, then InitData lists that RFC's open advances with their remaining balance and
' any amount already applied to this operation, ticking the rows that carry an amount. Editing an
' amount or clicking the mark column keeps the total label in step, and no amount may exceed the
' row's balance. Saving replaces every stored relation of the operation with the ticked rows and
' writes the related UUID list back onto the operation.
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.PresentationLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.CHK_NET
Imports LORVAVEX.CFD_NET.ComprobanteFiscal
Imports LORVAVEX.CFD_NET
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports DevExpress.XtraBars

Public Class xFEC590111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Supplies the operation type, book id and series used throughout, and must be set before the
    ''' form loads, because Load reads it without a null check.
    ''' </summary>
    Private _SerieInfo As CLS_SerieInfo
    ''' <summary>
    ''' Identifies the operation being edited; a value above zero makes Load read the stored
    ''' operation and makes saving write it back.
    ''' </summary>
    Private _OperationId As Double
    Private _IdPrefactura As Double
    ''' <summary>
    ''' Tracks which grid rows are ticked; saving reads only the ticked rows, and the amount
    ''' handlers tick or untick rows as amounts change.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    Private m_OperacionInfo As CLS_OperacionInfo

    Dim dr As New List(Of CLS_DocumentoRelacionInfo)
    Dim SubtotalCalculado As Double = 0

#Region "Persistent Properties"

    Public Property SerieInfo() As CLS_SerieInfo
        Get
            Return Me._SerieInfo
        End Get
        Set(ByVal Value As CLS_SerieInfo)
            Me._SerieInfo = Value

        End Set
    End Property

    Public Property OperationId() As Double
        Get
            Return Me._OperationId
        End Get
        Set(ByVal Value As Double)
            Me._OperationId = Value


        End Set
    End Property

    Public Property IdPrefactura() As Double
        Get
            Return Me._IdPrefactura
        End Get
        Set(ByVal Value As Double)
            Me._IdPrefactura = Value
        End Set
    End Property

#End Region

    Private Sub xFEC590010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Shows the form's own code in the ribbon status bar.
        FormNameBarStaticItem.Caption = "xFEC590111"

        SubtotalCalculado = 0

        ' The tick tracker is bound to GridView1 before InitData binds data, so SelectAll and
        ' SelectRow there already work on the loaded rows.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)

        Dim m_OperacionBAL As New CLS_OperacionBAL()
        m_OperacionInfo = New CLS_OperacionInfo()
        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
        Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo

        TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

        Dim tiporelacionBal As New CLS_TipoRelacionBAL
        Dim tiporelacionTable As New DataTable
        ' The column list expands to "Code,Code + '-' + Description as Description", so each
        ' lookup entry displays the code, a dash and the description under the name the lookup
        ' uses as DisplayMember.
        Dim columns As String = String.Format("{0},{0} + '-' + {1} as {1}", "Code", "Description")
        ' The filter keeps only relation code 07, so ItemIndex 0 below selects that single entry.
        tiporelacionTable = tiporelacionBal.GetTiposRelacionesTable(columns, String.Format("{0} in ('07')", "Code"))

        TipoRelacionLookUpEdit.Properties.DataSource = tiporelacionTable
        TipoRelacionLookUpEdit.Properties.ValueMember = "Code"
        TipoRelacionLookUpEdit.Properties.DisplayMember = "Description"

        TipoRelacionLookUpEdit.ItemIndex = 0

        'Cargar tabla con los documentos ya cargados
        If OperationId > 0 Then

            ' The RFC read here is the one InitData uses to pick which advances to list, so this
            ' must run before InitData.
            m_OperacionInfo = m_OperacionBAL.GetOperacion(SerieInfo, Me.OperationId)

            RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc
            ' The subtotal label shows the operation's TotalImporte value.
            SubTotalLabelControl_1.Text = m_OperacionInfo.TotalImporte


            GeneraNotaCheckEdit.Checked = True

            'Cargar documentos previamente relacionados
            LoadDocumentosRelacionados()

        Else
            RFCLabelControl_1.Text = ""
            SubTotalLabelControl_1.Text = ""

            ' Only reached for a new operation. VB takes the first matching Case, so credit notes
            ' get 02 and charge notes 01, and the lookup is then locked; other types keep the
            ' first lookup entry.
            Select Case TipoComprobanteInfo.TipoOperacion
                Case TipoOperacion.Factura
                Case TipoOperacion.Factura
                Case TipoOperacion.Factura
                Case TipoOperacion.NotaCargo
                    TipoRelacionLookUpEdit.EditValue = "01"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.NotaCredito
                    TipoRelacionLookUpEdit.EditValue = "02"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.NotaCredito
                    TipoRelacionLookUpEdit.EditValue = "05"
                    TipoRelacionLookUpEdit.Enabled = False

                Case Else
            End Select

        End If

        Dim CFDType As TypeCFD = TipoComprobanteInfo.TipoCfd

        TipoLabelControl_1.Text = CFDType.ToString
        SerieLabelControl_1.Text = SerieInfo.Serie

        ' InitData runs last because it needs the RFC label filled above.
        InitData()

    End Sub

    Private Sub TipoRelacionLookUpEdit_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged

        Dim tipoRelacionBal As New CLS_TipoRelacionBAL
        Dim tipoRelacionTable As New DataTable
        Dim columns As String = String.Format("{0}", "Note")
        ' Doubling single quotes keeps a code containing a quote from ending the SQL string
        ' literal in the filter.
        tipoRelacionTable = tipoRelacionBal.GetTiposRelacionesTable(columns, String.Format("{0} in ('{1}')", "Code", Replace(CStr(TipoRelacionLookUpEdit.EditValue), "'", "''")))

        ' A cleared lookup or a code without a note row leaves the note empty.
        If tipoRelacionTable IsNot Nothing AndAlso tipoRelacionTable.Rows.Count > 0 Then
            MemoEdit1.Text = tipoRelacionTable.Rows(0)("Note")
        Else
            MemoEdit1.Text = ""
        End If

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' Moving focus out of the grid ends any open cell edit, so its validation and value
            ' reach the row before the ticked rows are read.
            TipoRelacionLookUpEdit.Focus()

            Dim m_ComprobanteBAL As New CLS_ComprobanteBAL

            Dim documentoRelacionBal As New CLS_DocumentoRelacionBAL
            Dim documentoRelacionInfo As CLS_DocumentoRelacionInfo
            Dim comprobanteInfo As CLS_ComprobanteInfo

            Dim UUIDCFDIRelacionado As String = ""
            Dim TipoRelacionCFDIRelacionado As String = CStr(TipoRelacionLookUpEdit.EditValue)

            Dim operacionBal As New CLS_OperacionBAL
            Dim operacion As New CLS_OperacionInfo

            operacion = operacionBal.GetOperacion(SerieInfo, Me.OperationId)
            ' The operation's series is reloaded from the series code shown in the form's label.
            operacion.Serie = New CLS_SerieBAL().GetSeriesBySerie(SerieLabelControl_1.Text)

            IdPrefactura = OperationId
            operacion.Id = IdPrefactura

            'Limpiamos los datos de la relación de la pre - factura
            operacion.UUIDCFDIRelacionado = ""
            ' Both relation fields are cleared first, so if no row is ticked the operation is
            ' saved with no related UUIDs.
            operacion.TipoRelacionCFDIRelacionado = ""

            Dim relacionesNuevas As New List(Of CLS_DocumentoRelacionInfo)

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                For x As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                    ' Each ticked row supplies the folio used to reload the full voucher, plus the
                    ' amount typed in the grid.
                    Dim folioNumber As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("FolioNumber")
                    Dim folioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("FolioSeries")
                    Dim uuid As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("UUID")
                    Dim Monto As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("Monto")

                    ' Builds a comma-separated UUID list: after the UUIDs A and B it holds "A,B",
                    ' with no leading comma.
                    UUIDCFDIRelacionado = String.Format("{0}{1}{2}", UUIDCFDIRelacionado, If(String.IsNullOrEmpty(UUIDCFDIRelacionado), "", ","), uuid)

                    Dim serieSelectedItem As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(folioSeries)

                    comprobanteInfo = New CLS_ComprobanteInfo
                    ' The relation record copies its fields from this stored voucher, not from the
                    ' grid row. Only Monto comes from the grid.
                    comprobanteInfo = m_ComprobanteBAL.GetComprobanteBySerieFolio(folioSeries, CStr(folioNumber))

                    'Agregar el comprobante hacia el que se esta relacionando
                    documentoRelacionBal = New CLS_DocumentoRelacionBAL
                    documentoRelacionInfo = New CLS_DocumentoRelacionInfo

                    With documentoRelacionInfo
                        .ComprobanteBookId = comprobanteInfo.ComprobanteBookId
                        .ComprobanteId = comprobanteInfo.Id
                        .FechaTimbrado = comprobanteInfo.FechaTimbrado
                        .FolioNumber = comprobanteInfo.FolioNumber
                        .FolioSeries = comprobanteInfo.FolioSeries
                        .InvoiceDate = comprobanteInfo.InvoiceDate
                        .IVA = comprobanteInfo.Iva
                        .Moneda = comprobanteInfo.Moneda
                        ' The owning side of the relation is this form's book and operation. The
                        ' same pair is used below to delete the old relations.
                        .OperationBookId = SerieInfo.BookId
                        .OperationId = Me.OperationId
                        .Paridad = comprobanteInfo.Paridad
                        .ReceptorName = comprobanteInfo.ReceptorName
                        .ReceptorRFC = comprobanteInfo.ReceptorRfc
                        .SubTotal = comprobanteInfo.SubTotal
                        .Total = comprobanteInfo.Total
                        .UUID = comprobanteInfo.UUID
                        .TipoRelacion = CStr(TipoRelacionLookUpEdit.EditValue)
                        .Monto = Monto

                    End With

                    relacionesNuevas.Add(documentoRelacionInfo)

                Next

                operacion.UUIDCFDIRelacionado = UUIDCFDIRelacionado
                ' The relation type is stored only when at least one UUID was collected.
                operacion.TipoRelacionCFDIRelacionado = If(String.IsNullOrEmpty(UUIDCFDIRelacionado), "", TipoRelacionCFDIRelacionado)
                ' The note-generation flag is set only when rows are ticked. Otherwise the
                ' operation keeps the value it was loaded with.
                operacion.GenNotaAnticipo = If(GeneraNotaCheckEdit.Checked, True, False)
            End If

            ' Every existing relation of this operation is removed before the ticked rows are
            ' written, so unticked rows disappear. The voucher lookups run first, so a failed
            ' lookup leaves the stored relations as they were.
            documentoRelacionBal.Delete(SerieInfo.BookId, Me.OperationId)
            For Each relacionNueva As CLS_DocumentoRelacionInfo In relacionesNuevas
                documentoRelacionBal.Save(relacionNueva)
            Next

            If IdPrefactura > 0 Then
                'Update() para setear la Operacion.ComprobanteId con una Factura valida
                operacionBal.Save(operacion)
            End If

            MessageBox.Show(String.Format("Pre Factura {0} guardada correctamente.", IdPrefactura.ToString), "Informacion", MessageBoxButtons.OK)

            ' Closing happens only after a successful save. On an exception the message box is
            ' shown and the form stays open with the user's ticks intact.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(String.Format("Problemas al guardar Documento: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Public Function InitData() As Boolean
        Try
            ' Unbinding and pumping messages clears the grid on screen while the queries below
            ' run.
            GridControl1.DataSource = Nothing
            System.Windows.Forms.Application.DoEvents()
            Dim relacionBal As New CLS_DocumentoRelacionBAL

            'Seleccionar Anticipos

            'Chequea estatus de las facturas que fueron parcializadas, las liga como totales cuando la cantidad relacionada 
            Dim comprobanteBal As New CLS_ComprobanteBAL

            ' Lists only advances whose EstatusRelacion is null or 0.
            Dim filter = "isnull(EstatusRelacion,0) = 0"

            Dim m_DocumentosRelacionados As DataTable = comprobanteBal.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, CONFIG.DbSystem, TipoOperacion.Anticipos, filter)

            Dim rowFact As DataRow
            For Each rowFact In m_DocumentosRelacionados.Rows

                ' Each listed advance has its relation status checked first. The query is then run
                ' again with the same filter, so the grid reflects any status those checks
                ' changed.
                relacionBal.CheckEstatusRelacion(rowFact)

            Next

            'Obtiene las notas de creditos que no estan timbrados
            Dim m_FacturaDataTable As DataTable


            m_DocumentosRelacionados = comprobanteBal.GetComprobantesEmitidos33Table(RFCLabelControl_1.Text, CONFIG.DbSystem, TipoOperacion.Anticipos, filter)


            ' Columns.Add with only a name creates string columns, so the numbers stored here are
            ' converted when read back.
            m_DocumentosRelacionados.Columns.Add("Saldo")
            m_DocumentosRelacionados.Columns.Add("Monto")
            m_DocumentosRelacionados.Columns.Add("Referencia")
            m_DocumentosRelacionados.Columns.Add("Propina")
            m_DocumentosRelacionados.Columns.Add("GranTotal")

            Dim TotalMontos As Double = 0
            For Each row As DataRow In m_DocumentosRelacionados.Rows

                'Cuando el documento tiene alguna relacion, buscara la ultima en el caso de tener relaciones posteriores

                m_FacturaDataTable = relacionBal.GetDocumentoRelacionTableAnticipos(CInt(row("BookID")), CInt(row("NUM_DOC")))

                Dim rowSaldo As Double = 0
                If Not m_FacturaDataTable Is Nothing AndAlso m_FacturaDataTable.Rows.Count > 0 Then

                    For Each rowSelect As DataRow In m_FacturaDataTable.Rows

                        ' Only the relation that belongs to this form's operation supplies the
                        ' amount shown in Monto.
                        If Me.OperationId = rowSelect("OperationId") Then
                            row("Monto") = rowSelect("Monto")
                        End If

                        ' Only generated relations reduce the balance. For example, a Total of
                        ' 1000 with generated relations of 200 and 100 gives a Saldo of 700.
                        If Not IsDBNull(rowSelect("IsGenerated")) AndAlso rowSelect("IsGenerated") = 1 Then

                            rowSaldo = rowSaldo + rowSelect("Monto")

                            row("Saldo") = row("Total") - rowSaldo

                        End If

                    Next

                Else

                    row("Monto") = "0"
                    ' An advance with no relations shows its full total as the balance and nothing
                    ' applied.
                    row("Saldo") = row("Total")
                End If

                'Buscar operacion original 
                Dim mOperacionOriginal As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacionByComprobante(Nothing, row("OperationBookId"), row("operationid"))

                ' The original operation of the advance supplies the reference text, tip and grand
                ' total. Those cells stay null when no operation is found.
                If mOperacionOriginal IsNot Nothing Then
                    row("Referencia") = mOperacionOriginal.Observaciones2
                    row("Propina") = mOperacionOriginal.ExtraNumerico1
                    row("GranTotal") = mOperacionOriginal.ExtraNumerico5
                End If

                ' This covers advances that have relations but none generated, which left Saldo
                ' unset in the loop.
                If IsDBNull(row("Saldo")) Then row("Saldo") = row("Total")

                If IsDBNull(row("Monto")) Then row("Monto") = 0

                ' When a grand total is recorded, the balance is shifted by its difference from
                ' Total. For example, a Saldo of 700 with Total 1000 and GranTotal 1100 becomes
                ' 800.
                If Not IsDBNull(row("GranTotal")) AndAlso Convert.ToDecimal(row("GranTotal")) > 0 AndAlso Convert.ToDecimal(row("Saldo")) > 0 Then

                    Dim diferenciaSaldo As Decimal = Convert.ToDecimal(row("GranTotal")) - Convert.ToDecimal(row("Total"))
                    row("Saldo") = Convert.ToDecimal(row("Saldo")) + diferenciaSaldo

                End If
                TotalMontos = TotalMontos + row("Monto")

            Next

            'Finaliza buscar anticipos.
            GridControl1.DataSource = m_DocumentosRelacionados

            ' Every row is ticked first, then rows whose amount is not above zero are unticked.
            ' The starting ticks therefore match the rows already carrying an amount for this
            ' operation.
            TempGridCheckMarksSelection.SelectAll()
            For x As Integer = TempGridCheckMarksSelection.SelectedCount - 1 To 0 Step -1

                Dim MontoSelect As Double = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("Monto")
                If MontoSelect > 0 Then
                    TempGridCheckMarksSelection.SelectRow(x, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(x, False)
                End If

            Next

            ' The label starts as the sum of the loaded amounts. The cell handlers then adjust it
            ' by differences instead of recomputing it.
            TotalLabelControl.Text = TotalMontos.ToString

            System.Windows.Forms.Application.DoEvents()
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Problemas al cargar Documentos: {0}.", ex.Message), "Informacion", MessageBoxButtons.OK)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the relations of this book and operation are in dr. An exception is
    ''' swallowed and the function returns its default False.
    ''' </summary>
    Public Function LoadDocumentosRelacionados() As Boolean

        Try
            Dim documentoRelacionBal As New CLS_DocumentoRelacionBAL
            dr.Clear()
            dr = documentoRelacionBal.GetDocumentoRelacionTable(SerieInfo.BookId, Me.OperationId)
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Sub GridView1_RowCellClick(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Acts only when the mark column is clicked on a row that is not ticked: its amount is
        ' taken off the total and the cell reset to 0.
        If e.Column.Caption = "Mark" And Not TempGridCheckMarksSelection.IsRowSelected(e.RowHandle) Then
            Dim montoActual As Double = GridView1.GetFocusedRowCellValue(Monto)

            ' An empty label counts as 0. Otherwise the label text is parsed back into a number.
            Dim resta As Double = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) - montoActual
            TotalLabelControl.Text = resta.ToString

            GridView1.SetRowCellValue(e.RowHandle, "Monto", 0)

        End If
    End Sub

    Private Sub GridView1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor
        If GridView1.FocusedColumn.FieldName = "Monto" Then

            ' The value before the edit is kept so the total can change by the difference rather
            ' than being summed again.
            Dim montoAnterior As Double = CType(GridView1.FocusedValue, Double)
            Dim TotalCalculado As Double = 0

            Dim MontoTotalFacturaNC As Double = Convert.ToDouble(GridView1.GetFocusedRowCellValue(Saldo))

            ' An empty, zero or negative amount unticks the row and stores 0, taking the old
            ' amount off the total.
            If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then

                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, False)
                e.Value = 0
                e.Valid = True

                Dim montoNuevo As Double = e.Value - montoAnterior
                TotalCalculado = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + montoNuevo

            Else

                ' An amount above the row's balance is rejected and the editor stays open with the
                ' error text. Neither the cell nor the total changes. For example, with Saldo 300,
                ' entering 350 is refused.
                If (Convert.ToDouble(e.Value)) > MontoTotalFacturaNC Then
                    e.Valid = False
                    e.ErrorText = "El monto no puede ser mayor al saldo del anticipo"
                    Dim error1 As String = e.ErrorText
                    Return
                End If

                TempGridCheckMarksSelection.SelectRow(GridView1.FocusedRowHandle, True)
                e.Value = Convert.ToDouble(e.Value)
                e.Valid = True


                ' The total moves by new minus old. For example, a total of 500 with 200 replaced
                ' by 350 becomes 650.
                Dim montoNuevo As Double = e.Value - montoAnterior
                TotalCalculado = Convert.ToDouble(IIf(TotalLabelControl.Text = "", 0, TotalLabelControl.Text)) + montoNuevo

            End If

            ' The accepted value is written to the cell and the label is updated, in both the
            ' cleared and the accepted case.
            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, "Monto", e.Value)
            TotalLabelControl.Text = TotalCalculado.ToString
        End If
    End Sub

End Class
