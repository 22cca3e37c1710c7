' Lets the user build a list of already-issued fiscal documents to relate to a pre-invoice (an
' operation), edit the amount for each, and save the relation and the operation together. On load
' the relation-type and currency lookups are filled from the series' operation type. When
' OperationId is set, the stored relations are reloaded and their amounts divided back to document
' currency. Save either creates a new operation copied from the first related document's operation
' or reuses the existing one. It then stores every relation with its amounts multiplied back to
' MXN and writes the joined UUIDs onto the operation. SerieInfo and OperationId must be set before
' the form loads; the list dr, SubtotalCalculado and the grid selection helper are the state the
' handlers share.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDILib
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC590010

    ''' <summary>
    ''' Series the form works with. Load reads its OperationType, Serie and BookId without a null
    ''' check, so it has to be assigned before the form is shown.
    ''' </summary>
    Public Property SerieInfo As CLS_SerieInfo

    ''' <summary>
    ''' Load treats any value above zero as an existing operation to edit. The save handler treats
    ''' only exactly zero as a new operation, and any other value as an existing one.
    ''' </summary>
    Public Property OperationId As Double

    ''' <summary>
    ''' After a successful save this holds the id of the saved operation: the one returned by
    ''' OperacionBAL.Save for a new operation, or OperationId for an existing one.
    ''' </summary>
    Public Property IdPrefactura As Double

    ''' <summary>
    ''' Created over GridView1 in Load; the delete handler reads the checked rows from it, so it has
    ''' to exist before any delete click.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Filled only in Load from the stored operation, where it supplies the RFC, currency and
    ''' exchange rate shown on screen.
    ''' </summary>
    Private m_OperacionInfo As CLS_OperacionInfo

    ''' <summary>
    ''' Working list of related documents, bound to the grid by InitData. While the form is open its
    ''' amounts are in the documents' own currency; the save handler multiplies them back.
    ''' LoadDocumentosRelacionados replaces this instance, so the grid must be rebound after it
    ''' runs.
    ''' </summary>
    Private dr As New List(Of CLS_DocumentoRelacionInfo)

    ''' <summary>
    ''' Running sum of the Monto values shown in the subtotal label. Load, row deletion and grid
    ''' edits each adjust it.
    ''' </summary>
    Private SubtotalCalculado As Double = 0.0

    Private Sub xFEC590010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FormNameBarStaticItem.Caption = NameOf(xFEC590010)

        ' Reset here so that loading the form again does not add the stored amounts on top of an
        ' earlier sum.
        SubtotalCalculado = 0.0
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)

        Dim OperacionBAL As New CLS_OperacionBAL
        m_OperacionInfo = New CLS_OperacionInfo

        Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL
        ' The operation type of this record drives both which relation codes are offered and which
        ' one is preset and locked further down.
        Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBal.GetTipoComprobante(SerieInfo.OperationType)

        Dim TipoRelacionBAL As New CLS_TipoRelacionBAL
        Dim dtTRel As New DataTable
        Dim ColumnsValues As String

        ' With the arguments shown this yields "Code,Code + '-' + Description as Description", so
        ' each row's display text is its code followed by its description.
        ColumnsValues = String.Format("{1},{1} + '-' + {2} as {2}", "", "Code", "Description")


        Dim cfdiMonedaBAL As New CLS_CFDIMonedaBAL
        Dim listMonedas As List(Of Facturak.EntityObjects.CLS_CFDIMonedaInfo) = cfdiMonedaBAL.GetMonedas

        ' Each branch builds a filter such as "Code in ('02','04')" for Reparto, so the lookup
        ' lists only those relation codes.
        Select Case TipoComprobanteInfo.TipoOperacion
            Case TipoOperacion.TrasladoPaciente
                dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('04','06','07')", "", "Code"))
            Case TipoOperacion.TrasladoServicios
                dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('01','03','04','06','07')", "", "Code"))
            Case TipoOperacion.Reparto
                dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('02','04')", "", "Code"))
            Case TipoOperacion.VentasColegio_DeducFiscales
                dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('05')", "", "Code"))
            ' Nomina and Transportacion have empty branches, and in VB an empty Case does not fall
            ' through, so dtTRel stays the empty table and the lookup has nothing to pick.
            Case TipoOperacion.Nomina
            Case TipoOperacion.Transportacion
            Case TipoOperacion.FacturacionGlobalEMD
                dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('04','06','07')", "", "Code"))
        End Select

        Me.TipoRelacionLookUpEdit.Properties.DataSource = dtTRel
        Me.TipoRelacionLookUpEdit.Properties.ValueMember = "Code"
        Me.TipoRelacionLookUpEdit.Properties.DisplayMember = "Description"
        ' Selecting the first row sets EditValue, which runs
        ' TipoRelacionLookUpEdit_EditValueChanged to fill the note and set the Monto column's
        ' visibility.
        Me.TipoRelacionLookUpEdit.ItemIndex = 0

        ' The currency list uses its Clave field both as the stored value and as the visible text,
        ' so the editor's Text and EditValue hold the same currency code.
        Me.MonedaLookUpEdit.Properties.DataSource = listMonedas
        Me.MonedaLookUpEdit.Properties.ValueMember = "Clave"
        Me.MonedaLookUpEdit.Properties.DisplayMember = "Clave"

        If (OperationId > 0) Then
            m_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, OperationId)
            RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc

            ' Currency and rate are set before LoadDocumentosRelacionados because that method
            ' divides each Monto by TipoCambioTextEdit.Text. For example, a stored Monto of 2000
            ' with rate 20 shows as 100.
            MonedaLookUpEdit.EditValue = m_OperacionInfo.Moneda
            TipoCambioTextEdit.EditValue = m_OperacionInfo.Paridad.ToString

            LoadDocumentosRelacionados()

            ' Sums the converted Monto values, so the subtotal label is expressed in the
            ' operation's currency rather than in MXN.
            For Each d As CLS_DocumentoRelacionInfo In dr
                SubtotalCalculado += d.Monto
            Next
            SubTotalLabelControl_1.Text = SubtotalCalculado

        Else
            ' A blank RFC makes the add handler take the RFC from the first document added.
            RFCLabelControl_1.Text = ""
            SubTotalLabelControl_1.Text = ""

            MonedaLookUpEdit.Text = "MXN"
            TipoCambioTextEdit.Text = "1"

            ' For these types the relation code is fixed and the lookup locked. TrasladoPaciente,
            ' Nomina, Transportacion and every other type keep the first entry and remain
            ' editable.
            Select Case TipoComprobanteInfo.TipoOperacion
                Case TipoOperacion.TrasladoPaciente
                Case TipoOperacion.TrasladoServicios
                    Me.TipoRelacionLookUpEdit.EditValue = "01"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.Reparto
                    Me.TipoRelacionLookUpEdit.EditValue = "02"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.VentasColegio_DeducFiscales
                    Me.TipoRelacionLookUpEdit.EditValue = "05"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.Nomina
                Case TipoOperacion.Transportacion

                Case Else
            End Select
        End If

        TipoLabelControl_1.Text = TipoComprobanteInfo.TipoCfd.ToString
        SerieLabelControl_1.Text = SerieInfo.Serie
        ' Runs last, so the grid binds to whatever list LoadDocumentosRelacionados left in dr.
        InitData()
    End Sub

    ''' <summary>
    ''' Shows the note stored for the chosen relation code, and shows the Monto column only for code
    ''' "01". A cleared lookup compares unequal to "01", so the column is hidden.
    ''' </summary>
    Private Sub TipoRelacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged
        Dim TipoRelacionBAL As New CLS_TipoRelacionBAL
        Dim dtTRel As DataTable
        Dim ColumnsValues As String
        ColumnsValues = String.Format("{1}", "", "Note")

        ' Example filter: "Code in ('01')". A cleared lookup or a code without a note row leaves the note empty.
        dtTRel = TipoRelacionBAL.GetTiposRelacionesTable(ColumnsValues, String.Format("{1} in ('{2}')", "", "Code", TipoRelacionLookUpEdit.EditValue))

        If dtTRel IsNot Nothing AndAlso dtTRel.Rows.Count > 0 Then
            MemoEdit1.Text = dtTRel.Rows(0)("Note")
        Else
            MemoEdit1.Text = ""
        End If

        If TipoRelacionLookUpEdit.EditValue <> "01" Then
            GridView1.Columns("Monto").Visible = False
        Else
            GridView1.Columns("Monto").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the save button. With OperationId zero it builds and saves a new operation from the
    ''' related documents; otherwise it reloads the existing one. Then it saves every relation,
    ''' links the UUIDs to the operation and saves the operation again. IsValid decides in Finally
    ''' whether the form closes.
    ''' </summary>
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Dim OperacionBAL As New CLS_OperacionBAL
        Dim OperacionInfo As New CLS_OperacionInfo
        Dim OperacionAdd As New CLS_OperacionInfo

        Dim DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL

        Dim SelectedSerie As String = ""
        Dim FirtsIteration As Boolean = True
        ' This local hides the SerieInfo property for the whole method, so every SerieInfo below
        ' not written as Me.SerieInfo is this local and not the form's series.
        Dim SerieInfo As CLS_SerieInfo = Nothing
        Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim TotalMayor As Double = 0
        Dim IsValid As Boolean = True
        Dim DetalleInfo As New CLS_OperacionDetalleInfo
        Dim FolioSiguiente As Integer = 0
        Dim MontosOriginales As New List(Of Double)

        Try
            ' Moving focus away from the grid before dr is read lets any open cell editor lose
            ' focus first.
            TipoRelacionLookUpEdit.Focus()
            SerieTextEdit.Focus()
            ' Snapshot taken before any conversion. The catch block restores amounts by position,
            ' so dr must not be reordered between here and there.
            For Each dOriginal As CLS_DocumentoRelacionInfo In dr
                MontosOriginales.Add(dOriginal.Monto)
            Next

            ' With no documents the method leaves early; Finally also leaves the form open,
            ' because dr.Count is zero.
            If dr.Count = 0 Then
                MessageBox.Show("Para guardar es necesario relacionar un documento.", "Información", MessageBoxButtons.OK)
                Exit Sub
            End If
            ' FormIsValid also returns False when it throws, since its Boolean result defaults to
            ' False, so any failure inside it keeps the form open.
            If Not FormIsValid() Then
                IsValid = False
                Exit Sub
            End If

            ' Gives a blank MXN rate the value 1, so later CDbl conversions of the rate text
            ' succeed.
            If MonedaLookUpEdit.EditValue = "MXN" And TipoCambioTextEdit.EditValue = "" Then
                TipoCambioTextEdit.EditValue = "1"
            End If

            If OperationId = 0 Then

                ' Keep-detail mode: the first document's operation is copied and every later
                ' document's detail lines are appended to it, with their amounts and taxes summed
                ' into its totals.
                If KeepDetailCheckEdit.Checked Then
                    For Each dref As CLS_DocumentoRelacionInfo In dr
                        ' Monto is forced to the MXN total of the document. For example, Total 100
                        ' at Paridad 19.5 becomes 1950.00. The Monto column is read-only in this
                        ' mode.
                        dref.Monto = Math.Round(dref.Total * dref.Paridad, 2)
                        If FirtsIteration Then
                            SelectedSerie = dref.FolioSeries
                            ' This is the series of the first document, used to fetch its
                            ' operation and its BookId. The new operation's own series comes from
                            ' the series label a few lines below.
                            SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SelectedSerie)

                            ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(dref.FolioSeries, dref.FolioNumber)
                            OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

                            ' Clears the copied identity, folio, status and accounting fields, so
                            ' the copy carries none of the source operation's state into the new
                            ' pre-invoice.
                            OperacionInfo.Id = 0
                            OperacionInfo.FolioNumber = 0
                            OperacionInfo.Serie =
                                (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                            OperacionInfo.IsGenerated = False
                            OperacionInfo.IsCancelled = False
                            OperacionInfo.IsCancelledonSAT = False
                            OperacionInfo.IsPaid = False
                            OperacionInfo.BookId = SerieInfo.BookId
                            OperacionInfo.CfdBookId = 0
                            OperacionInfo.CfdId = 0
                            OperacionInfo.cxcFolioPoliza = 0
                            ' Every later document is compared against this first total, because
                            ' it is never raised. For totals 100, 300 and 200, both later
                            ' documents exceed 100, so FormaPago ends up as the third document's.
                            TotalMayor = ComprobanteInfo.Total
                            OperacionInfo.MetodoPago = "PUE"

                            OperacionInfo.ImpLocRetenidoImporte = 0
                            OperacionInfo.ImpLocRetenidoTasa = 0
                            OperacionInfo.ImpLocRetenidoDescripcion = ""

                            OperacionInfo.ImpLocTrasladoImporte = 0
                            OperacionInfo.ImpLocTrasladoTasa = 0
                            OperacionInfo.ImpLocTrasladoDescripcion = ""

                            FirtsIteration = False
                        Else
                            ' The series is looked up again only when it differs from the previous
                            ' document's series.
                            If dref.FolioSeries <> SelectedSerie Then
                                SelectedSerie = dref.FolioSeries
                                SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SelectedSerie)
                            End If
                            ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(dref.FolioSeries, dref.FolioNumber)

                            OperacionAdd = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

                            If ComprobanteInfo.Total > TotalMayor Then
                                OperacionInfo.FormaPago = OperacionAdd.FormaPago
                            End If

                            ' The first document's lines are already present in the copied
                            ' operation, so only later documents' lines are appended here.
                            For Each ope As CLS_OperacionDetalleInfo In OperacionAdd.Detalle
                                OperacionInfo.Detalle.Add(ope)
                                OperacionInfo.Subtotal += ope.Importe
                                OperacionInfo.TotalIva += ope.IvaImporte

                                OperacionInfo.IepsImporte += ope.IepsImporte
                                OperacionInfo.IvaRetenido += ope.IVARetImporte
                                OperacionInfo.IsrRetenido += ope.ISRRetImporte

                                OperacionInfo.DescuentoImporte += ope.DescuentoImporte
                            Next

                        End If
                    Next
                    ' For example, Subtotal 1000, IVA 160, no ISH, IEPS or retentions, and
                    ' discount 50 give a TotalImporte of 1110.
                    OperacionInfo.TotalImporte = OperacionInfo.Subtotal + OperacionInfo.TotalIva + OperacionInfo.ISHImporte + _
                        OperacionInfo.IepsImporte - OperacionInfo.IvaRetenido - OperacionInfo.IsrRetenido - OperacionInfo.DescuentoImporte
                    ' FolioSiguiente is never changed in this method, so this always writes 0.
                    OperacionInfo.cxcFolioPolizaCanc = FolioSiguiente
                    IdPrefactura = OperacionBAL.Save(OperacionInfo)
                Else
                    ' Credit-note mode: all documents are folded into a single synthesized detail
                    ' line whose amount is the sum of their Monto values.
                    For Each dref As CLS_DocumentoRelacionInfo In dr
                        If FirtsIteration Then
                            SelectedSerie = dref.FolioSeries
                            SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SelectedSerie)
                            ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(dref.FolioSeries, dref.FolioNumber)
                            OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

                            OperacionInfo.Id = 0
                            OperacionInfo.FolioNumber = 0
                            OperacionInfo.Serie =
                                (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                            OperacionInfo.IsGenerated = False
                            OperacionInfo.IsCancelled = False
                            OperacionInfo.IsCancelledonSAT = False
                            OperacionInfo.IsPaid = False
                            OperacionInfo.BookId = SerieInfo.BookId
                            OperacionInfo.CfdBookId = 0
                            OperacionInfo.CfdId = 0
                            OperacionInfo.cxcFolioPoliza = 0
                            TotalMayor = ComprobanteInfo.Total
                            OperacionInfo.MetodoPago = "PUE"

                            OperacionInfo.ImpLocRetenidoImporte = 0
                            OperacionInfo.ImpLocRetenidoTasa = 0
                            OperacionInfo.ImpLocRetenidoDescripcion = ""

                            OperacionInfo.ImpLocTrasladoImporte = 0
                            OperacionInfo.ImpLocTrasladoTasa = 0
                            OperacionInfo.ImpLocTrasladoDescripcion = ""

                            ' A non-MXN Monto is turned into MXN with the form's rate; for
                            ' example, 100 at rate 20 becomes 2000. Non-numeric rate text makes
                            ' CDbl throw, and the outer handler catches it.
                            If MonedaLookUpEdit.Text <> "MXN" Then
                                dref.Monto = dref.Monto * CDbl(TipoCambioTextEdit.Text)
                            End If

                            ' Throws when the amount breaks the credit-note limits. The message
                            ' prefix lets the catch block keep the form open.
                            ValidateTotalNotasCredito(ComprobanteInfo, dref)

                            ' The copied operation's lines are dropped; only DetalleInfo is added
                            ' after the loop.
                            OperacionInfo.Detalle.Clear()

                            DetalleInfo = New CLS_OperacionDetalleInfo
                            DetalleInfo.Identificacion = "P001"
                            DetalleInfo.ClaveProdServ = "84111506"
                            DetalleInfo.ClaveUnidad = "ACT"
                            DetalleInfo.Unidades = "Actividad"
                            DetalleInfo.Descripcion = String.Format("Servicios de facturación: Nota de crédito a CDFI {0}{1}", ComprobanteInfo.FolioSeries, _
                                                                    ComprobanteInfo.FolioNumber)
                            DetalleInfo.Cantidad = 1

                            ' Whether the line carries IVA follows the first document's operation.
                            ' For example, Monto 1160 gives ValorUnitario 1000 and IvaImporte 160.
                            If OperacionInfo.TotalIva > 0 Then
                                DetalleInfo.ValorUnitario = Math.Round(dref.Monto / 1.16, 6)
                                DetalleInfo.IvaPorciento = 16
                                DetalleInfo.IvaImporte = DetalleInfo.ValorUnitario * 16 / 100
                            Else
                                DetalleInfo.ValorUnitario = dref.Monto
                            End If
                            DetalleInfo.Importe = DetalleInfo.ValorUnitario

                            FirtsIteration = False
                        Else
                            If dref.FolioSeries <> SelectedSerie Then
                                SelectedSerie = dref.FolioSeries
                                SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SelectedSerie)
                            End If

                            ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(dref.FolioSeries, dref.FolioNumber)

                            OperacionAdd = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

                            If ComprobanteInfo.Total > TotalMayor Then
                                OperacionInfo.FormaPago = OperacionAdd.FormaPago
                            End If

                            If MonedaLookUpEdit.Text <> "MXN" Then
                                dref.Monto = dref.Monto * CDbl(TipoCambioTextEdit.Text)
                            End If

                            ValidateTotalNotasCredito(ComprobanteInfo, dref)

                            ' Each later folio is appended to the description, giving text such as
                            ' "... CDFI A12, B7".
                            DetalleInfo.Descripcion += String.Format(", {0}{1}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)

                            ' ValorUnitario accumulates the net amounts, and the IVA is recomputed
                            ' from that running total each time.
                            If OperacionInfo.TotalIva > 0 Then
                                DetalleInfo.ValorUnitario += Math.Round(dref.Monto / 1.16, 6)
                                DetalleInfo.IvaImporte = DetalleInfo.ValorUnitario * 16 / 100
                            Else
                                ' The copied operation had no IVA but this document's does. The
                                ' net amount gathered so far is therefore treated as gross and
                                ' divided by 1.16, and TotalIva is set so later documents take the
                                ' IVA branch above. For example, 1160 then 580 gives 1000 + 500 =
                                ' 1500 with IVA 240.
                                If OperacionAdd.TotalIva > 0 Then
                                    DetalleInfo.IvaPorciento = 16
                                    DetalleInfo.ValorUnitario /= 1.16

                                    DetalleInfo.ValorUnitario += Math.Round(dref.Monto / 1.16, 6)
                                    DetalleInfo.IvaImporte = DetalleInfo.ValorUnitario * 16 / 100

                                    OperacionInfo.TotalIva = DetalleInfo.IvaImporte
                                Else
                                    DetalleInfo.ValorUnitario += dref.Monto
                                End If
                            End If
                            ' Cantidad is 1, so the line amount equals the unit value.
                            DetalleInfo.Importe = DetalleInfo.ValorUnitario

                        End If
                    Next
                    OperacionInfo.Detalle.Add(DetalleInfo)

                    ' The totals are rebuilt from the single line alone; retentions, IEPS and
                    ' discount copied from the source operation are zeroed. For example, Importe
                    ' 1500 and IVA 240 give 1740 plus whatever ISHImporte the copy still holds.
                    OperacionInfo.Subtotal = 0
                    OperacionInfo.TotalIva = 0
                    OperacionInfo.TotalImporte = 0
                    OperacionInfo.DescuentoImporte = 0
                    OperacionInfo.IvaRetenido = 0
                    OperacionInfo.IsrRetenido = 0
                    OperacionInfo.IepsImporte = 0

                    For Each Det As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                        OperacionInfo.Subtotal += Det.Importe
                        OperacionInfo.TotalIva += Det.IvaImporte
                    Next
                    OperacionInfo.TotalImporte = OperacionInfo.Subtotal + OperacionInfo.TotalIva + OperacionInfo.ISHImporte

                    OperacionInfo.cxcFolioPolizaCanc = FolioSiguiente
                    IdPrefactura = OperacionBAL.Save(OperacionInfo)
                End If
            Else
                ' An existing operation is reloaded through the form's own series, not the local
                ' one, and keeps its id.
                OperacionInfo = OperacionBAL.GetOperacion(Me.SerieInfo, OperationId)
                OperacionInfo.Serie = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                IdPrefactura = OperationId
            End If

            Dim Uuidsr As String = ""
            Dim TipoRelacionSR As String = TipoRelacionLookUpEdit.EditValue

            For Each d As CLS_DocumentoRelacionInfo In dr
                ' New relations are attached to the new operation's id. Existing ones were divided
                ' by the form's rate in LoadDocumentosRelacionados, so they are multiplied back
                ' here.
                If OperationId = 0 Then
                    d.OperationId = IdPrefactura
                Else
                    d.Monto = Math.Round(d.Monto * CDbl(TipoCambioTextEdit.Text), 2)
                End If
                ' Reverses the division by Paridad made on add and on load. For example, Total 100
                ' at Paridad 19.5 is stored as 1950.
                d.IVA = Math.Round(d.IVA * d.Paridad, 2)
                d.SubTotal = Math.Round(d.SubTotal * d.Paridad, 2)
                d.Total = Math.Round(d.Total * d.Paridad, 2)

                DocumentoRelacionBAL.Save(d)
                ' Builds a comma-separated UUID list, such as "u1" and then "u1,u2".
                Uuidsr = String.Format("{0}{1}{2}", Uuidsr, If(String.IsNullOrEmpty(Uuidsr), "", ","), d.UUID)
            Next

            OperacionInfo.UUIDCFDIRelacionado = Uuidsr
            ' A relation type is written only when at least one UUID was collected.
            OperacionInfo.TipoRelacionCFDIRelacionado = If(String.IsNullOrEmpty(Uuidsr), "", TipoRelacionSR)
            OperacionInfo.Paridad = TipoCambioTextEdit.EditValue
            OperacionInfo.Id = IdPrefactura
            OperacionInfo.cxcFolioPolizaCanc = FolioSiguiente
            ' This second save writes the UUID list, relation type and rate onto the operation
            ' that was created or reloaded above.
            If IdPrefactura > 0 Then
                OperacionBAL.Save(OperacionInfo)

                ' The relative path is resolved against the current working directory; the book
                ' adjustments below run only when that file is present there.
                If IO.File.Exists("InterfaseGarberex.exe") Then
                    Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(OperacionInfo.Serie.BookId))
                    book.SetNumDocto(IdPrefactura)

                    book.dtEnc.Rows(0)("Extranumerico1") = 0

                    book.dtEnc.Rows(0)("OtrsCargos") = 0
                    book.dtEnc.Rows(0)("Extranumerico3") = 0
                    ' The extra header charges are zeroed, so the grand total equals the amount to
                    ' pay.
                    book.dtEnc.Rows(0)("GranTotal") = book.dtEnc.Rows(0)("TotalAPagar")

                    ' Inside this loop dr is a DataRow that hides the document list field.
                    For Each dr As DataRow In book.dtDet.Rows
                        ' Rows with product key "HAB" get no IVA breakdown and are flagged for
                        ' ISH, with ValorConIva equal to the unit value. Other rows get
                        ' ValorConIva = unit value × (1 + IVA%/100), so 100 at 16 becomes 116.
                        If dr("ClaveProducto").ToString.ToUpper.Trim = "HAB" Then
                            dr("DesglozaIVA") = 0
                            dr("GeneraISH") = 1
                            dr("ValorConIva") = dr("ValorUnitArio")
                        Else
                            dr("DesglozaIVA") = 1
                            dr("ValorConIva") = dr("ValorUnitArio") * (1 + (dr("IVAPorcientoDET") / 100))
                        End If
                    Next
                    book.Update()
                End If
                MessageBox.Show(String.Format("Pre Factura {0} generada correctamente.", IdPrefactura.ToString), "Informacion", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            ' Only validation failures are recognised by the message prefix and keep the form
            ' open. Any other error leaves IsValid True, so Finally closes the form after the
            ' message.
            If ex.Message.Contains("ValidateTotalNotasCredito") Then
                IsValid = False
            End If
            ' Any step may have converted Monto already, so the amounts go back to what was entered.
            For iMonto As Integer = 0 To Math.Min(dr.Count, MontosOriginales.Count) - 1
                dr(iMonto).Monto = MontosOriginales(iMonto)
            Next
            MessageBox.Show(String.Format("Problemas al guardar Relacion: {0}", ex.Message), "Relación de documentos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The form closes whenever documents exist and no validation failure was flagged,
            ' including after a save error that was not a validation failure.
            If dr.Count > 0 Then
                If IsValid Then
                    Me.Close()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Two limits apply. The amount itself must be below the document total, and the credit notes
    ''' already recorded for the same UUID plus this amount must also stay below it. For example,
    ''' with total 1000 and 700 already recorded, an amount of 300 reaches 1000 and is rejected. The
    ''' catch wraps every error so its message starts with "ValidateTotalNotasCredito:", which the
    ''' save handler looks for.
    ''' </summary>
    Public Sub ValidateTotalNotasCredito(ComprobanteInfo As CLS_ComprobanteInfo, Documento As CLS_DocumentoRelacionInfo)
        Try
            If Documento.Monto >= ComprobanteInfo.Total Then
                Throw New Exception(String.Format("El monto de la Nota de Crédito NO puede ser igual o mayor al saldo de la factura {0}.", ComprobanteInfo.FolioNumber))
            End If

            Dim suma As Decimal = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetMontosNotasByUUIDCFDIRelacional(Documento.UUID)

            suma += Documento.Monto
            If suma >= ComprobanteInfo.Total Then
                Throw New Exception(String.Format("La suma total de las notas de crédito NO puede puede ser igual o mayor al saldo de la factura {0}.", ComprobanteInfo.FolioNumber))
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("ValidateTotalNotasCredito: {0}", ex.Message))
        End Try

    End Sub


    ''' <summary>
    ''' Clearing DataSource first makes the grid rebind even when the same list instance is assigned
    ''' again, since a List raises no change notifications. Returns False if binding throws.
    ''' </summary>
    Public Function InitData() As Boolean
        Try
            GridControl1.DataSource = Nothing
            GridControl1.DataSource = dr
            InitData = True
        Catch ex As Exception
        End Try

    End Function


    ''' <summary>
    ''' Replaces dr with the relations stored for this operation. IVA, SubTotal and Total are
    ''' divided by each row's own Paridad, and Monto by the form's rate. For example, a Total of
    ''' 1950 at Paridad 19.5 becomes 100. On failure dr becomes a new empty list and False is
    ''' returned.
    ''' </summary>
    Public Function LoadDocumentosRelacionados() As Boolean
        Try
            Dim DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
            dr.Clear()
            dr = DocumentoRelacionBAL.GetDocumentoRelacionTable(Me.SerieInfo.BookId, OperationId)

            For Each d As CLS_DocumentoRelacionInfo In dr
                d.IVA = d.IVA / d.Paridad
                d.SubTotal = d.SubTotal / d.Paridad
                d.Total = d.Total / d.Paridad
                d.Monto = d.Monto / CDbl(TipoCambioTextEdit.Text)
            Next
            LoadDocumentosRelacionados = True
        Catch ex As Exception
            dr = New List(Of CLS_DocumentoRelacionInfo)
            MessageBox.Show("LoadDocumentosRelacionados: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds one document by series and folio to dr after checking the series, the relation code,
    ''' duplicates and the receiver RFC. The bEnableEvents flag blocks re-entry, and Finally
    ''' restores it even after the early exits.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles AddSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim SerieReceptor As String = SerieTextEdit.Text
                Dim FolioReceptor As String = FolioTextEdit.Text

                Dim IsValid As Boolean = False

                ' This local hides the SerieInfo property. It is the typed series, while
                ' Me.SerieInfo further down is the form's series.
                Dim SerieInfo As CLS_SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(SerieReceptor)

                If IsNothing(SerieInfo) Then
                    MessageBox.Show("No existe serie.", "Informacion", MessageBoxButtons.OK)
                    Exit Sub
                End If

                If Not FormIsValid() Then
                    Exit Sub
                End If

                Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBal.GetTipoComprobante(SerieInfo.OperationType)


                ' The relation code decides which document kinds may be added. For example, "06"
                ' accepts only credit notes. A code outside "01" to "07", or no code, leaves
                ' IsValid False.
                Select Case TipoRelacionLookUpEdit.EditValue
                    Case "01"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado
                    Case "02"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado
                    Case "03"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Or TipoComprobanteInfo.TipoCfd = TypeCFD.NotaCredito
                    Case "04"
                        'Actualmente para traslados la relacion es con Traslados o Facturas
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Or TipoComprobanteInfo.TipoCfd = TypeCFD.Factura
                    Case "05"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Or TipoComprobanteInfo.TipoCfd = TypeCFD.Factura
                    Case "06"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.NotaCredito
                    Case "07"
                        IsValid = TipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Or TipoComprobanteInfo.TipoCfd = TypeCFD.Factura
                End Select

                If IsValid = False Then
                    MessageBox.Show("No se puede relacionar con este documento.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' A duplicate is the same series, compared trimmed and case-insensitively, with
                ' the same folio.
                For Each drf As CLS_DocumentoRelacionInfo In dr
                    If drf.FolioSeries.ToUpper.Trim = SerieReceptor.ToUpper.Trim And drf.FolioNumber = FolioReceptor Then
                        MessageBox.Show(String.Format("La factura {0}-{1} ya se agrego a esta relacion de documentos.", SerieReceptor, FolioReceptor), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim OperacionBAL As New CLS_OperacionBAL
                Dim ComprobanteInfo As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(SerieReceptor, FolioReceptor)

                If ComprobanteInfo Is Nothing Then
                    MessageBox.Show(String.Format("No se pudo encontrar la factura {0}{1}", SerieReceptor, FolioReceptor))
                    Exit Sub
                End If

                Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                If IsNothing(ComprobanteInfo) Then
                    MessageBox.Show("No Existe documento a agregar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The first document added sets the RFC. Later documents must match it, except
                ' under relation code "04".
                If Not String.IsNullOrEmpty(RFCLabelControl_1.Text) Then
                    If ComprobanteInfo.ReceptorRfc.ToUpper.Trim <> RFCLabelControl_1.Text.ToUpper.Trim Then
                        If TipoRelacionLookUpEdit.EditValue <> "04" Then
                            MessageBox.Show(String.Format("El RFC {1} del documento no corresponde a {0}.", RFCLabelControl_1.Text, ComprobanteInfo.ReceptorRfc), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Else
                    RFCLabelControl_1.Text = ComprobanteInfo.ReceptorRfc
                End If

                ' A zero Paridad is treated as 1, so the divisions below leave the amounts
                ' unchanged instead of producing infinity.
                If ComprobanteInfo.Paridad = 0 Then
                    ComprobanteInfo.Paridad = 1
                End If

                Dim dBAL As New CLS_DocumentoRelacionBAL
                Dim drInfo As New CLS_DocumentoRelacionInfo

                ' Amounts are stored in the document's own currency, so Total 1950 at Paridad 19.5
                ' is held as 100. The document's book comes from the typed series and the
                ' operation's book from the form's series.
                drInfo.ComprobanteBookId = SerieInfo.BookId
                drInfo.ComprobanteId = ComprobanteInfo.Id
                drInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                drInfo.FolioNumber = ComprobanteInfo.FolioNumber
                drInfo.FolioSeries = ComprobanteInfo.FolioSeries
                drInfo.InvoiceDate = ComprobanteInfo.InvoiceDate
                drInfo.IVA = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                drInfo.Moneda = ComprobanteInfo.Moneda
                drInfo.OperationBookId = Me.SerieInfo.BookId
                drInfo.OperationId = OperationId
                drInfo.Paridad = ComprobanteInfo.Paridad
                drInfo.ReceptorName = ComprobanteInfo.ReceptorName
                drInfo.ReceptorRFC = ComprobanteInfo.ReceptorRfc
                drInfo.SubTotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                drInfo.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                drInfo.UUID = ComprobanteInfo.UUID
                drInfo.TipoRelacion = TipoRelacionLookUpEdit.EditValue


                dr.Add(drInfo)

                ' Only the first document can switch the form's currency. A non-MXN currency also
                ' blanks the rate, and FormIsValid then requires the user to enter it under
                ' relation "01".
                If dr.Count <= 1 Then
                    If drInfo.Moneda <> MonedaLookUpEdit.Text Then
                        If drInfo.Moneda <> "MXN" Then
                            MonedaLookUpEdit.EditValue = drInfo.Moneda

                            TipoCambioTextEdit.EditValue = ""
                        End If
                    End If
                End If

                InitData()

                ' The inputs are cleared only after a successful add, so a rejected entry stays on
                ' screen to be corrected.
                SerieTextEdit.Text = ""
                FolioTextEdit.Text = ""
            Catch ex As Exception
                MessageBox.Show("Error en la función SimpleButton1_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the checked rows. Rows that are already stored (Id above zero) are deleted from the
    ''' database immediately, not when the form is saved. Each removal matches on ComprobanteBookId
    ''' and ComprobanteId, stops at the first match, and subtracts that row's Monto from the
    ''' subtotal.
    ''' </summary>
    Private Sub DelSimpleButton_Click(sender As Object, e As EventArgs) Handles DelSimpleButton.Click
        Try
            Dim dBAL As New CLS_DocumentoRelacionBAL

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                If MessageBox.Show("Desea eliminar los registros seleccionados?", "Eliminar registros", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim IdSelected As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).Id

                        If IdSelected > 0 Then
                            dBAL.Delete(IdSelected)
                        End If

                        'Eliminar de la relación
                        For j As Integer = 0 To dr.Count - 1
                            If dr(j).ComprobanteBookId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).ComprobanteBookId And _
                                dr(j).ComprobanteId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).ComprobanteId Then

                                SubtotalCalculado = SubtotalCalculado - dr(j).Monto

                                dr.RemoveAt(j)
                                SubTotalLabelControl_1.Text = SubtotalCalculado

                                Exit For
                            End If
                        Next
                    Next
                End If
                ' The selection is cleared and the grid rebound, so the checkmarks no longer refer
                ' to removed rows.
                TempGridCheckMarksSelection.ClearSelection()
                InitData()
            End If

            ' An empty grid clears the RFC, so the next document added sets it again.
            If GridView1.RowCount = 0 Then
                RFCLabelControl_1.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show("DelSimpleButton_Click: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            InitData()
        End Try

    End Sub

    ''' <summary>
    ''' Applies only to Monto edits outside keep-detail mode. The value must be above zero, and it
    ''' may not exceed the row's Total when the row's currency equals the form's. An accepted value
    ''' moves the subtotal by the difference: with a label of 300, old 100 and new 150, the subtotal
    ''' becomes 350.
    ''' </summary>
    Private Sub GridView1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor
        If GridView1.FocusedColumn.FieldName = "Monto" Then
            If Not KeepDetailCheckEdit.Checked Then
                Dim OldValue As Double = GridView1.FocusedValue
                Dim RowHandle As Object = Nothing

                If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                    e.Valid = False
                    e.ErrorText = "El monto debe ser mayor a 0"
                    RowHandle = e.ErrorText
                    Exit Sub
                End If

                If e.Value > GridView1.GetFocusedRowCellValue(Total) Then
                    If GridView1.GetFocusedRowCellValue(Moneda) = MonedaLookUpEdit.EditValue Then
                        e.Valid = False
                        e.ErrorText = "El monto no puede ser mayor al total de la factura"
                        RowHandle = e.ErrorText
                        Exit Sub
                    End If
                End If

                e.Value = CDbl(e.Value)
                Dim TempDiffValue As Double = e.Value - OldValue

                SubtotalCalculado = (IIf(SubTotalLabelControl_1.Text = "", 0, SubTotalLabelControl_1.Text)) + TempDiffValue
                SubTotalLabelControl_1.Text = SubtotalCalculado
            End If
        End If
    End Sub

    ''' <summary>
    ''' All checks apply only under relation "01": a non-MXN currency needs a rate and, outside
    ''' keep-detail mode, every Monto must be positive and not above Total in the same currency. A
    ''' message is shown for the first failure found, and the result is False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            Dim Valid As Boolean = True

            If TipoRelacionLookUpEdit.EditValue = "01" Then
                If MonedaLookUpEdit.EditValue <> "MXN" Then
                    If String.IsNullOrEmpty(TipoCambioTextEdit.EditValue.ToString) Then
                        MessageBox.Show("Debe capturar el tipo de cambio para la prefactura")
                        Valid = False
                    End If
                End If

                If KeepDetailCheckEdit.Checked = False Then
                    ' The rows are read through the grid, so the values checked are the ones shown
                    ' rather than those converted later during saving.
                    For i As Integer = 0 To GridView1.DataRowCount - 1
                        If CDbl(GridView1.GetRowCellValue(i, "Monto")) <= 0 Then
                            MessageBox.Show("El monto debe ser mayor a 0")
                            Valid = False
                            Exit For
                        End If

                        If CDbl(GridView1.GetRowCellValue(i, "Monto")) > CDbl(GridView1.GetRowCellValue(i, "Total")) Then
                            If GridView1.GetRowCellValue(i, "Moneda") = MonedaLookUpEdit.EditValue Then
                                MessageBox.Show("El monto debe ser menor al total de la factura")
                                Valid = False
                                Exit For
                            End If
                        End If
                    Next
                End If

            End If

            FormIsValid = Valid

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Monto is locked in keep-detail mode because the save handler then replaces it with Total ×
    ''' Paridad.
    ''' </summary>
    Private Sub KeepDetailCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles KeepDetailCheckEdit.CheckedChanged
        If KeepDetailCheckEdit.Checked Then
            GridView1.Columns("Monto").OptionsColumn.ReadOnly = True
        Else
            GridView1.Columns("Monto").OptionsColumn.ReadOnly = False
        End If
    End Sub
End Class
