' Keeps a list of related documents for an operation of the series in SerieInfo, checks each
' document's amount against its ledger balance or its total, and saves a new or existing operation
' together with those relation rows. The Load handler fills the lookups and, when OperationId is
' above zero, reloads the saved relations. The add button runs CheckFactura on a typed series and
' folio before appending the document to dr. The save button turns dr into a pre-invoice through
' CLS_OperacionBAL.Save. dr and MetodoPagoList are parallel lists: entry i of each describes the
' same document, so every add or remove touches both. Posicion is a cursor into MetodoPagoList
' that ValidateTotalNotasCredito advances once per document, so it is reset to 0 before each pass
' over dr.
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer


Public Class xFEC590010
    ''' <summary>
    ''' Series of the operation being edited. Load reads its OperationType, Serie and BookId, so it
    ''' has to be set before the form loads.
    ''' </summary>
    Public Property SerieInfo As CLS_SerieInfo

    ''' <summary>
    ''' Zero means a new operation is built on save. Above zero, Load reloads that operation and its
    ''' relations, and save updates it instead of creating one.
    ''' </summary>
    Public Property OperationId As Double
    ''' <summary>
    ''' Id returned by OperacionBAL.Save for a new operation, or OperationId when editing. The save
    ''' handler only finishes and closes the form when this ends above zero.
    ''' </summary>
    Public Property IdPrefactura As Double
    ''' <summary>
    ''' Tracks the checked rows of GridView1. DelSimpleButton_Click reads its selection to know
    ''' which documents to remove.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim m_OperacionInfo As CLS_OperacionInfo
    ''' <summary>
    ''' Related documents bound to GridControl1. Its order matches MetodoPagoList index for index.
    ''' </summary>
    Dim dr As New List(Of CLS_DocumentoRelacionInfo)
    ''' <summary>
    ''' Running sum of Monto shown in SubTotalLabelControl_1. Load adds the reloaded amounts and the
    ''' delete handler subtracts the amounts it removes.
    ''' </summary>
    Dim SubtotalCalculado As Double = 0
    ''' <summary>
    ''' Column expression passed to GetOperacionesPendientesTable and
    ''' GetComprobantesEmitidosWithOperationTable33. It exposes the payment method under the alias
    ''' Metodo_Pago, which VerifyFolio reads.
    ''' </summary>
    Public Campos As String = "(MetodoDePago) as Metodo_Pago"
    Public CamposSimples As String = ",FE_Operation.Metodo_Pago"
    Private _FieldOperation As String
    ''' <summary>
    ''' Last ledger balance read by CheckFactura or VerifyFolio. Being an Integer, any fractional
    ''' balance is rounded to a whole number when stored here.
    ''' </summary>
    Public saldo As Integer = 0
    Public Conexion As String
    ''' <summary>
    ''' Folio typed in FolioTextEdit. CheckFactura and VerifyFolio copy it here so the add handler
    ''' and ConsultaMontoTotal reuse the same value.
    ''' </summary>
    Public FolioNumber As String
    Public MetodoPago As String
    Public Property FieldOperation() As String
        Get
            Return _FieldOperation
        End Get
        Set(ByVal value As String)
            _FieldOperation = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the relation and currency lookups, then either reloads a saved operation or sets
    ''' defaults for a new one. Last, it builds the ledger connection that the balance queries need.
    ''' </summary>
    Private Sub xFEC590010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = "xFEC590010"
        SubtotalCalculado = 0
        ' Fills dtOperationTable before anything else can read it.
        ConsultaNC()
        ' Attaches the check-mark selector to GridView1; the delete handler depends on it being
        ' created here.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)

        Dim OperacionBAL As New CLS_OperacionBAL
        m_OperacionInfo = New CLS_OperacionInfo
        ' The operation type of this form's series decides which relation codes the lookup offers
        ' below.
        Dim tc As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL).GetTipoComprobante(Me.SerieInfo.OperationType)

        Dim Tipo As TipoOperacion = tc.TipoOperacion

        Dim tr As New CLS_TipoRelacionBAL
        Dim dt As New DataTable
        Dim fields As String
        ' With Code and Description this yields "Code,Code + '-' + Description as Description".
        ' The lookup therefore displays the code joined to its description while its value stays
        ' the bare code.
        fields = String.Format("{0},{0} + '-' + {1} as {1}", "Code", "Description")


        Dim monedas = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL).GetMonedas()
        ' Each operation type limits the lookup to a fixed set of relation codes. A type with no
        ' matching Case leaves dt as the empty table created above, so the lookup stays empty.
        Select Case Tipo

            Case TipoOperacion.NotaCredito
                dt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('04','06','07')", "Code"))

            Case TipoOperacion.Factura
                dt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('01','03','04','06','07')", "Code"))
            Case TipoOperacion.NotaCargo
                dt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('02','04')", "Code"))
            Case TipoOperacion.Traslado
                dt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('05')", "Code"))
            Case TipoOperacion.Traslado
                dt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('04','06','07')", "Code"))

        End Select

        TipoRelacionLookUpEdit.Properties.DataSource = dt
        TipoRelacionLookUpEdit.Properties.ValueMember = "Code"
        TipoRelacionLookUpEdit.Properties.DisplayMember = "Description"
        ' Selecting the first offered code raises EditValueChanged, which loads the note for that
        ' code and sets the Monto column's visibility.
        TipoRelacionLookUpEdit.ItemIndex = 0

        MonedaLookUpEdit.Properties.DataSource = monedas
        MonedaLookUpEdit.Properties.ValueMember = "Clave"
        MonedaLookUpEdit.Properties.DisplayMember = "Clave"

        ' Editing an existing operation: its receiver, currency and rate come from the stored
        ' operation.
        If OperationId > 0 Then
            m_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, OperationId)
            RFCLabelControl_1.Text = m_OperacionInfo.Receptor.Rfc
            ' Currency and rate are set before LoadDocumentosRelacionados, because that method
            ' divides each Monto by the number in TipoCambioTextEdit.Text.
            MonedaLookUpEdit.EditValue = m_OperacionInfo.Moneda
            TipoCambioTextEdit.EditValue = m_OperacionInfo.Paridad.ToString

            LoadDocumentosRelacionados()

            ' The subtotal is the sum of the reloaded Monto values after they were divided by the
            ' rate. For example, rows of 50 and 30 show 80.
            For Each detaller As CLS_DocumentoRelacionInfo In dr
                SubtotalCalculado += detaller.Monto
            Next
            SubTotalLabelControl_1.Text = SubtotalCalculado
        Else
            RFCLabelControl_1.Text = ""
            SubTotalLabelControl_1.Text = ""
            ' New operations start in MXN at rate 1. Adding a first document in another currency
            ' later replaces both values.
            MonedaLookUpEdit.Text = "MXN"
            TipoCambioTextEdit.Text = "1"
            ' For Factura, NotaCargo and Traslado the relation code is fixed and the lookup is
            ' locked. NotaCredito leaves the first offered code selected but still editable.
            Select Case tc.TipoOperacion
                Case TipoOperacion.NotaCredito

                Case TipoOperacion.Factura
                    TipoRelacionLookUpEdit.EditValue = "01"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.NotaCargo
                    TipoRelacionLookUpEdit.EditValue = "02"
                    TipoRelacionLookUpEdit.Enabled = False
                Case TipoOperacion.Traslado
                    TipoRelacionLookUpEdit.EditValue = "05"
                    TipoRelacionLookUpEdit.Enabled = False

            End Select

        End If
        TipoLabelControl_1.Text = tc.TipoCfd.ToString
        SerieLabelControl_1.Text = SerieInfo.Serie
        ' Binds dr to the grid. In the new-operation case dr is still empty at this point.
        InitData()
        ' A project id of 0 falls back to CONFIG.ProjectCode. The project is read from the local
        ' system store first and from the license service proxy only when that returns Nothing.
        If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
        Dim ChkNetProxy = New CLS_LicenseServiceProxy()
        ChkNetProxy.LicenseServiceActive()
        Dim ChkProject As Object
        ChkProject = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdSINFProject)
        If ChkProject Is Nothing Then ChkProject = ChkNetProxy.GetProject(gGeneralConfig.IdSINFProject)

        Dim cn As String
        ' Connection string for the project's ledger database. PolizaPBAL uses it to read invoice
        ' balances in CheckFactura and in the add handler.
        cn = String.Format("server={0};uid={1};pwd={2};database={3}", ChkProject.EbookServer, ChkProject.EbookUser, ChkProject.EbookPassword, ChkProject.EbookDatabase)
        PolizaPBAL = New CLS_PolizaBAL With {.ConnectionString = cn}
        ClienteBall = New CLS_ClienteBAL
        ' ClienteInfo stays Nothing until CheckFactura resolves a customer, so the add handler
        ' relies on CheckFactura running first.
        ClienteInfo = Nothing
    End Sub

    ''' <summary>
    ''' Shows the note stored for the chosen relation code. It also shows the Monto column only for
    ''' code 01, the one code under which amounts are checked on save and while editing cells.
    ''' </summary>
    Private Sub TipoRelacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoRelacionLookUpEdit.EditValueChanged
        Dim tr As New CLS_TipoRelacionBAL
        Dim dtt As DataTable
        Dim fields As String
        fields = String.Format("{0}", "Note")
        ' Filters on the single selected code, for example Code in ('04'). When no row comes back,
        ' the memo is cleared.
        dtt = tr.GetTiposRelacionesTable(fields, String.Format("{0} in ('{1}')", "Code", TipoRelacionLookUpEdit.EditValue))
        If dtt IsNot Nothing AndAlso dtt.Rows.Count > 0 Then
            MemoEdit1.Text = dtt.Rows(0)("Note")
        Else
            MemoEdit1.Text = ""
        End If

        If TipoRelacionLookUpEdit.EditValue <> "01" Then
            Me.GridView1.Columns("Monto").Visible = False
        Else
            Me.GridView1.Columns("Monto").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Validates dr and writes the operation. For a new operation (OperationId = 0), the operation
    ''' is built from the first related document's operation, either copying every document's
    ''' details or collapsing them into one concept line; for an existing operation it is reloaded.
    ''' The relation rows are then saved with the resulting id, and the operation is saved again
    ''' carrying the UUID list.
    ''' </summary>
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Dim OperacionBAL As New CLS_OperacionBAL()
        Dim OperacionInfo As New CLS_OperacionInfo()
        Dim OperacionInfo_ As New CLS_OperacionInfo()
        Dim DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
        Dim serieActual As String = ""
        Dim primero As Boolean = True
        Dim serieDocInfo As CLS_SerieInfo = Nothing
        Dim comprobantebal As New CLS_ComprobanteBAL
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim ImporteFactura As Double = 0
        Dim Permite As Boolean = True
        Dim detalleconceptoInfo As New CLS_OperacionDetalleInfo
        Dim cont As Integer = 0
        Dim MontosOriginales As New List(Of Double)
        Try
            TipoRelacionLookUpEdit.Focus()
            SerieTextEdit.Focus()
            ' Snapshot of each Monto so the Catch block can restore what the user entered after
            ' later steps have scaled the amounts.
            For Each dOriginal As CLS_DocumentoRelacionInfo In dr
                MontosOriginales.Add(dOriginal.Monto)
            Next
            If dr.Count = 0 Then
                MessageBox.Show("Para guardar es necesario relacionar un documento.",
                                "Información", MessageBoxButtons.OK)
                Exit Sub
            End If

            If FormIsValid() = False Then
                Permite = False
                Exit Sub
            End If
            ' For MXN an empty rate becomes 1, so the later multiplications by TipoCambioTextEdit
            ' have a number to use.
            If MonedaLookUpEdit.EditValue = "MXN" AndAlso TipoCambioTextEdit.EditValue = "" Then
                TipoCambioTextEdit.EditValue = "1"
            End If

            ' Posicion walks MetodoPagoList in step with dr during this check.
            Posicion = 0
            If TipoRelacionLookUpEdit.EditValue.ToString() = "01" Then
                For Each item As CLS_DocumentoRelacionInfo In dr
                    ' PPD documents are capped by their ledger Saldo and PUE documents by their
                    ' Total. For example, Monto 120 on a PPD invoice with Saldo 100 is rejected
                    ' even if Total is 500.
                    If item.Monto > item.Saldo And MetodoPagoList.Item(Posicion) = "PPD" Then
                        MessageBox.Show($"El monto no puede ser mayor al total de la factura {item.FolioSeries}: {item.FolioNumber}, agregue una cantidad menor")
                        Exit Sub
                    ElseIf item.Monto > item.Total And MetodoPagoList.Item(Posicion) = "PUE" Then
                        MessageBox.Show($"El monto no puede ser mayor al total de la factura {item.FolioSeries}: {item.FolioNumber}, agregue una cantidad menor")
                        Exit Sub
                    End If

                    If item.Monto = 0 Then
                        MessageBox.Show($"El monto de la factura {item.FolioSeries}: {item.FolioNumber}, debe ser mayor a 0")
                        Exit Sub
                    End If

                    Posicion += 1
                Next
            End If


            If OperationId = 0 Then
                ' Reset because ValidateTotalNotasCredito advances Posicion once per document in
                ' the loops below.
                Posicion = 0
                ' Keep-detail mode: the detail lines of every related document are carried into
                ' the new operation.
                If KeepDetailCheckEdit.Checked Then

                    For Each documentor As CLS_DocumentoRelacionInfo In dr
                        ' Monto is overwritten with the full total in the stored currency. For
                        ' example, Total 100 at Paridad 17.5 gives 1750.00.
                        documentor.Monto = Math.Round(documentor.Total * documentor.Paridad, 2)


                        ' The first document's operation becomes the template. Its header and
                        ' details are kept, while ids, folio, status flags, book links and local
                        ' taxes are reset so that Save creates a new record under this form's
                        ' series.
                        If primero Then
                            serieActual = documentor.FolioSeries
                            ' The series is looked up again only when the folio series differs
                            ' from the previous document's.
                            serieDocInfo = (New CLS_SerieBAL).GetSeriesBySerie(serieActual)
                            ComprobanteInfo = comprobantebal.GetComprobanteBySerieFolio(documentor.FolioSeries, documentor.FolioNumber)
                            OperacionInfo = OperacionBAL.GetOperacion(serieDocInfo, ComprobanteInfo.OperationId)
                            ' Throws when the combined credit notes would exceed the invoice's
                            ' balance or total. The Catch block recognises the method-name prefix
                            ' in the message.
                            ValidateTotalNotasCredito(ComprobanteInfo, documentor)
                            OperacionInfo.Id = 0
                            OperacionInfo.FolioNumber = 0
                            OperacionInfo.Serie = (New CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                            OperacionInfo.IsGenerated = False
                            OperacionInfo.IsCancelled = False
                            OperacionInfo.IsCancelledonSAT = False
                            OperacionInfo.IsPaid = False
                            OperacionInfo.BookId = serieDocInfo.BookId
                            OperacionInfo.CfdBookId = 0
                            OperacionInfo.CfdId = 0
                            OperacionInfo.cxcFolioPoliza = 0
                            ' Total of the first document. A later document whose total is larger
                            ' passes its FormaPago to the new operation.
                            ImporteFactura = ComprobanteInfo.Total
                            ' The new operation is always PUE here, whatever method the source
                            ' document used.
                            OperacionInfo.MetodoPago = "PUE"
                            OperacionInfo.ImpLocRetenidoImporte = 0
                            OperacionInfo.ImpLocRetenidoTasa = 0
                            OperacionInfo.ImpLocRetenidoDescripcion = ""

                            OperacionInfo.ImpLocTrasladoImporte = 0
                            OperacionInfo.ImpLocTrasladoTasa = 0
                            OperacionInfo.ImpLocTrasladoDescripcion = ""

                            primero = False
                        Else

                            If documentor.FolioSeries = serieActual Then

                            Else
                                serieActual = documentor.FolioSeries
                                serieDocInfo = (New CLS_SerieBAL).GetSeriesBySerie(serieActual)
                            End If
                            ComprobanteInfo = comprobantebal.GetComprobanteBySerieFolio(documentor.FolioSeries, documentor.FolioNumber)
                            OperacionInfo_ = OperacionBAL.GetOperacion(serieDocInfo, ComprobanteInfo.OperationId)
                            If ComprobanteInfo.Total > ImporteFactura Then
                                OperacionInfo.FormaPago = OperacionInfo_.FormaPago
                            End If

                            ValidateTotalNotasCredito(ComprobanteInfo, documentor)


                            ' Details and tax totals of each later document are added on top of
                            ' the totals inherited from the first. Subtotal therefore ends as the
                            ' sum over all documents.
                            For Each item As CLS_OperacionDetalleInfo In OperacionInfo_.Detalle
                                OperacionInfo.Detalle.Add(item)
                                OperacionInfo.Subtotal += item.Importe
                                OperacionInfo.TotalIva += item.IvaImporte
                                OperacionInfo.IepsImporte += item.IepsImporte
                                OperacionInfo.IvaRetenido += item.IVARetImporte
                                OperacionInfo.IsrRetenido += item.ISRRetImporte
                                OperacionInfo.DescuentoImporte += item.DescuentoImporte
                            Next

                        End If
                    Next


                    ' Total = Subtotal + TotalIva + ISHImporte + IepsImporte - IvaRetenido -
                    ' IsrRetenido - DescuentoImporte. For example, 100 + 16 + 0 + 0 - 0 - 0 - 5 =
                    ' 111.
                    OperacionInfo.TotalImporte = OperacionInfo.Subtotal + OperacionInfo.TotalIva + OperacionInfo.ISHImporte + OperacionInfo.IepsImporte - OperacionInfo.IvaRetenido - OperacionInfo.IsrRetenido - OperacionInfo.DescuentoImporte
                    ' cont is never changed in this method, so this stores 0.
                    OperacionInfo.cxcFolioPolizaCanc = cont
                    ' The first save creates the operation and returns its id, which the relation
                    ' rows need below.
                    IdPrefactura = OperacionBAL.Save(OperacionInfo)
                Else


                    ' Summary mode: one concept line accumulates the amounts of all documents, and
                    ' its description lists their folios.
                    For Each documentor As CLS_DocumentoRelacionInfo In dr

                        If primero Then
                            serieActual = documentor.FolioSeries
                            serieDocInfo = (New CLS_SerieBAL).GetSeriesBySerie(serieActual)
                            ComprobanteInfo = comprobantebal.GetComprobanteBySerieFolio(documentor.FolioSeries, documentor.FolioNumber)
                            OperacionInfo = OperacionBAL.GetOperacion(serieDocInfo, ComprobanteInfo.OperationId)
                            Dim Exp As String = OperacionInfo.ExpedidoEn.Nombre
                            Dim Receptor As String = OperacionInfo.Receptor.Rfc
                            Dim IDCliente As String = OperacionInfo.IDCliente
                            ' The new operation is issued from the first branch returned by
                            ' GetSucursales. The customer is reloaded by the source's RFC and
                            ' customer id.
                            OperacionInfo.ExpedidoEn = (New CLS_SucursalDAO).GetSucursales.First()
                            OperacionInfo.Receptor = ClienteBall.GetClienteByRfc(Receptor, IDCliente)
                            OperacionInfo.Id = 0
                            OperacionInfo.FolioNumber = 0
                            OperacionInfo.Serie = (New CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                            OperacionInfo.IsGenerated = False
                            OperacionInfo.IsCancelled = False
                            OperacionInfo.IsCancelledonSAT = False
                            OperacionInfo.IsPaid = False
                            OperacionInfo.BookId = serieDocInfo.BookId
                            OperacionInfo.CfdBookId = 0
                            OperacionInfo.CfdId = 0
                            OperacionInfo.cxcFolioPoliza = 0
                            ImporteFactura = ComprobanteInfo.Total
                            OperacionInfo.MetodoPago = "PUE"
                            OperacionInfo.ImpLocRetenidoImporte = 0
                            OperacionInfo.ImpLocRetenidoTasa = 0
                            OperacionInfo.ImpLocRetenidoDescripcion = ""

                            OperacionInfo.ImpLocTrasladoImporte = 0
                            OperacionInfo.ImpLocTrasladoTasa = 0
                            OperacionInfo.ImpLocTrasladoDescripcion = ""

                            ' Amounts in another currency are converted with the rate typed in the
                            ' form. For example, Monto 100 at rate 17.5 becomes 1750.
                            If MonedaLookUpEdit.Text <> "MXN" Then
                                documentor.Monto = documentor.Monto * TipoCambioTextEdit.Text
                            End If
                            ValidateTotalNotasCredito(ComprobanteInfo, documentor)

                            ' The source detail lines are dropped; the single concept built here
                            ' replaces them.
                            OperacionInfo.Detalle.Clear()
                            detalleconceptoInfo = New CLS_OperacionDetalleInfo
                            detalleconceptoInfo.Identificacion = "P001"
                            detalleconceptoInfo.ClaveProdServ = "84111506"
                            detalleconceptoInfo.ClaveUnidad = "ACT"
                            detalleconceptoInfo.Unidades = "Actividad"
                            detalleconceptoInfo.Descripcion = String.Format("Servicios de facturación: Nota de crédito a CDFI {0}{1}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                            detalleconceptoInfo.Cantidad = 1
                            ' When the source operation carries IVA, Monto is treated as including
                            ' the 16 percent set in IvaPorciento. For example, 116 gives
                            ' ValorUnitario 100 and IvaImporte 16.
                            If OperacionInfo.TotalIva > 0 Then
                                detalleconceptoInfo.ValorUnitario = Math.Round(documentor.Monto / 1.16, 6)
                                detalleconceptoInfo.IvaPorciento = 16
                                detalleconceptoInfo.IvaImporte = (detalleconceptoInfo.ValorUnitario * 16) / 100
                            Else
                                detalleconceptoInfo.ValorUnitario = documentor.Monto
                            End If

                            detalleconceptoInfo.Importe = detalleconceptoInfo.ValorUnitario
                            detalleconceptoInfo.ObjetoImp = "02"

                            primero = False
                        Else
                            If documentor.FolioSeries = serieActual Then

                            Else
                                serieActual = documentor.FolioSeries
                                serieDocInfo = (New CLS_SerieBAL).GetSeriesBySerie(serieActual)
                            End If
                            ComprobanteInfo = comprobantebal.GetComprobanteBySerieFolio(documentor.FolioSeries, documentor.FolioNumber)
                            OperacionInfo_ = OperacionBAL.GetOperacion(serieDocInfo, ComprobanteInfo.OperationId)
                            If ComprobanteInfo.Total > ImporteFactura Then
                                OperacionInfo.FormaPago = OperacionInfo_.FormaPago
                            End If
                            If MonedaLookUpEdit.Text <> "MXN" Then
                                documentor.Monto = documentor.Monto * TipoCambioTextEdit.Text
                            End If

                            ValidateTotalNotasCredito(ComprobanteInfo, documentor)


                            ' Each later document appends its series and folio to the concept's
                            ' description, separated by a comma.
                            detalleconceptoInfo.Descripcion += String.Format(", {0}{1}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                            ' The concept keeps one running ValorUnitario, and IvaImporte is
                            ' recomputed from it each time. For example, 116 then 58 gives 100 +
                            ' 50 = 150 and IVA 24.
                            If OperacionInfo.TotalIva > 0 Then
                                detalleconceptoInfo.ValorUnitario += Math.Round(documentor.Monto / 1.16, 6)
                                detalleconceptoInfo.IvaImporte = (detalleconceptoInfo.ValorUnitario * 16) / 100
                            ElseIf OperacionInfo_.TotalIva > 0 Then
                                detalleconceptoInfo.IvaPorciento = 16
                                detalleconceptoInfo.ValorUnitario = detalleconceptoInfo.ValorUnitario / 1.16
                                detalleconceptoInfo.ValorUnitario += Math.Round(documentor.Monto / 1.16, 6)
                                detalleconceptoInfo.IvaImporte = (detalleconceptoInfo.ValorUnitario * 16) / 100
                                OperacionInfo.TotalIva = detalleconceptoInfo.IvaImporte
                            Else
                                detalleconceptoInfo.ValorUnitario += documentor.Monto
                            End If
                            detalleconceptoInfo.Importe = detalleconceptoInfo.ValorUnitario
                            detalleconceptoInfo.ObjetoImp = "02"
                        End If
                    Next
                    ' The concept is added once, after every document has contributed to it.
                    OperacionInfo.Detalle.Add(detalleconceptoInfo)

                    ' Totals are rebuilt from the concept line alone, so header totals copied from
                    ' the first document do not carry over.
                    OperacionInfo.Subtotal = 0
                    OperacionInfo.TotalIva = 0
                    OperacionInfo.TotalImporte = 0
                    OperacionInfo.DescuentoImporte = 0
                    OperacionInfo.IvaRetenido = 0
                    OperacionInfo.IsrRetenido = 0
                    OperacionInfo.IepsImporte = 0
                    For Each item In OperacionInfo.Detalle
                        OperacionInfo.Subtotal += item.Importe
                        OperacionInfo.TotalIva += item.IvaImporte
                    Next
                    ' Total = Subtotal + TotalIva + ISHImporte. For example, 150 + 24 + 0 = 174.
                    OperacionInfo.TotalImporte = OperacionInfo.Subtotal + OperacionInfo.TotalIva + OperacionInfo.ISHImporte
                    OperacionInfo.cxcFolioPolizaCanc = cont
                    IdPrefactura = OperacionBAL.Save(OperacionInfo)
                End If
            Else
                ' Editing: nothing is rebuilt. Only the series and the relation data below change
                ' on the stored operation.
                OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, OperationId)
                OperacionInfo.Serie = (New CLS_SerieBAL).GetSeriesBySerie(SerieLabelControl_1.Text)
                IdPrefactura = OperationId
            End If

            ' Saves every relation row and collects their UUIDs into a comma-separated list, for
            ' example "A,B,C", with no leading comma.
            Dim Folios = ""
            Dim TipoRelacion = ""
            TipoRelacion = TipoRelacionLookUpEdit.EditValue
            For Each documentor As CLS_DocumentoRelacionInfo In dr
                ' New relations point at the id just created. On edit, Monto is multiplied back by
                ' the current rate, because LoadDocumentosRelacionados divided it by that rate.
                If OperationId = 0 Then
                    documentor.OperationId = IdPrefactura
                Else
                    documentor.Monto = Math.Round(documentor.Monto * TipoCambioTextEdit.Text, 2)
                End If

                ' IVA, SubTotal and Total were held divided by Paridad, so multiplying restores
                ' the stored-currency amounts, rounded to cents.
                documentor.IVA = Math.Round(documentor.IVA * documentor.Paridad, 2)
                documentor.SubTotal = Math.Round(documentor.SubTotal * documentor.Paridad, 2)
                documentor.Total = Math.Round(documentor.Total * documentor.Paridad, 2)

                DocumentoRelacionBAL.Save(documentor)
                Folios = String.Format("{0}{1}{2}", Folios,
                                       If(String.IsNullOrEmpty(Folios), "", ","), documentor.UUID)
            Next

            OperacionInfo.UUIDCFDIRelacionado = Folios
            ' The relation type is written only when at least one UUID was collected.
            OperacionInfo.TipoRelacionCFDIRelacionado = If(String.IsNullOrEmpty(Folios), "", TipoRelacion)


            ' The operation's Paridad comes from the form's rate. An empty or non-numeric rate
            ' makes this conversion throw, which lands in the Catch block.
            OperacionInfo.Paridad = CType(TipoCambioTextEdit.EditValue, Decimal)

            OperacionInfo.Id = IdPrefactura

            OperacionInfo.cxcFolioPolizaCanc = cont

            ' The second save writes the UUID list and relation type onto the operation created or
            ' loaded above.
            If IdPrefactura > 0 Then

                OperacionBAL.Save(OperacionInfo)
                ' Only when a specific executable exists in the working directory, the book
                ' document of this operation is adjusted. Some header fields are zeroed, GranTotal
                ' is set to TotalAPagar, and each detail line's ValorConIva is recomputed.
                If System.IO.File.Exists("InterfaseGarberex.exe") = True Then
                    Dim ldoc As New CLS_Book_Document(New CLS_Book().GetBook(OperacionInfo.Serie.BookId))
                    ldoc.SetNumDocto(IdPrefactura)
                    ldoc.dtEnc.Rows(0)("Extranumerico1") = 0

                    ldoc.dtEnc.Rows(0)("OtrsCargos") = 0
                    ldoc.dtEnc.Rows(0)("Extranumerico3") = 0
                    ldoc.dtEnc.Rows(0)("GranTotal") = ldoc.dtEnc.Rows(0)("TotalAPagar")
                    For Each det As DataRow In ldoc.dtDet.Rows
                        ' Lines with product key HAB keep their unit value and are flagged for ISH
                        ' instead of separate IVA. Other lines add their IVA percentage; for
                        ' example, 100 at 16 gives 116.
                        If det.Item("ClaveProducto").ToString().ToUpper().Trim = "HAB" Then
                            det.Item("DesglozaIVA") = 0
                            det.Item("GeneraISH") = 1

                            det.Item("ValorConIva") = det.Item("ValorUnitArio")
                        Else
                            det.Item("DesglozaIVA") = 1
                            det.Item("ValorConIva") = det.Item("ValorUnitArio") * (1 + (det.Item("IVAPorcientoDET") / 100))
                        End If


                    Next
                    ' Writes the adjusted header and detail rows back to the book.
                    ldoc.Update()
                End If
                MessageBox.Show(String.Format("Pre Factura {0} generada correctamente.",
                                  IdPrefactura.ToString), "Informacion", MessageBoxButtons.OK)
                Me.Close()
            End If
        Catch ex As Exception
            If ex.Message.Contains("ValidateTotalNotasCredito") Then
                Permite = False
            End If
            ' Any step may have converted Monto already, so the amounts go back to what was entered.
            For iMonto As Integer = 0 To Math.Min(dr.Count, MontosOriginales.Count) - 1
                dr(iMonto).Monto = MontosOriginales(iMonto)
            Next
            ' The amounts have already been restored, so the user can correct the input and save
            ' again without the conversions being applied twice.
            MessageBox.Show(String.Format("Problemas al guardar Relacion: {0}",
                                      ex.Message), "Relación de documentos",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        Finally
            If dr.Count > 0 Then

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks one document's new amount using the payment method at Posicion, then advances
    ''' Posicion. Callers reset Posicion and call this once per document in dr order. PPD documents
    ''' compare Monto with Saldo. PUE documents compare existing credit notes plus Monto with Total
    ''' times Paridad, where Paridad 0 counts as 1. Any failure is rethrown with the prefix
    ''' "ValidateTotalNotasCredito: ".
    ''' </summary>
    Public Sub ValidateTotalNotasCredito(ComprobanteInfo As CLS_ComprobanteInfo, Documento As CLS_DocumentoRelacionInfo)
        Try
            Dim TotalNotas As Decimal = New CLS_SerieBAL().GetMontosNotasByUUIDCFDIRelacional(Documento.UUID) 'notas de credito relacionada a la factura
            TotalNotas += Documento.Monto ' monto de la nueva NC
            If MetodoPagoList.Item(Posicion) = "PPD" Then
                If Documento.Monto > Documento.Saldo Then

                    Throw New Exception(
                    String.Format(
                        "La suma total de las notas de crédito NO puede ser mayor al saldo de la factura {0}.",
                    ComprobanteInfo.FolioNumber))

                End If
            ElseIf MetodoPagoList.Item(Posicion) = "PUE" Then
                Dim Paridad As Decimal = If(Documento.Paridad = 0, 1, Documento.Paridad)
                ' For example, existing notes of 300 plus a new 250 against Total 500 at Paridad 1
                ' gives 550 > 500 and fails. The message then reports 300 already used and 200
                ' remaining.
                If TotalNotas > (Documento.Total * Paridad) Then
                    Throw New Exception(
                 String.Format(
                     "La suma total de las notas de crédito NO puede ser mayor al total de la factura {0}. Ya existe un total de ${1} en NC, solo puede generar una NC por ${2}",
                 ComprobanteInfo.FolioNumber, TotalNotas - Documento.Monto, (Documento.Total - (TotalNotas - Documento.Monto))))

                End If
            End If
            ' Advanced only when nothing was thrown, so a failure leaves Posicion on the failing
            ' document.
            Posicion += 1
        Catch ex As Exception
            Throw New Exception(String.Format("ValidateTotalNotasCredito: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds dr to the grid. Assigning Nothing first forces a rebind even when dr is the same
    ''' list object as before.
    ''' </summary>
    Public Function InitData() As Boolean
        Try
            GridControl1.DataSource = Nothing
            GridControl1.DataSource = dr

            Return True


        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Replaces dr with the saved relations of this operation and rebuilds MetodoPagoList in the
    ''' same order. Stored amounts are in the converted currency, so IVA, SubTotal and Total are
    ''' divided by each row's Paridad and Monto by the form's rate. For example, Total 1750 at
    ''' Paridad 17.5 shows 100. On failure both lists are emptied so they stay aligned.
    ''' </summary>
    Function LoadDocumentosRelacionados() As Boolean
        Try
            Dim ComprobanteRelacionDAL As New CLS_DocumentoRelacionBAL
            dr.Clear()
            dr = ComprobanteRelacionDAL.GetDocumentoRelacionTable(SerieInfo.BookId, OperationId)
            MetodoPagoList.Clear()

            For Each DocumentoRelacional As CLS_DocumentoRelacionInfo In dr
                DocumentoRelacional.IVA /= DocumentoRelacional.Paridad
                DocumentoRelacional.SubTotal /= DocumentoRelacional.Paridad
                DocumentoRelacional.Total /= DocumentoRelacional.Paridad
                DocumentoRelacional.Monto /= CType(TipoCambioTextEdit.Text, Double)
                Dim serieDocInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(DocumentoRelacional.FolioSeries)
                Dim ComprobanteInfo As CLS_ComprobanteInfo = (New CLS_ComprobanteBAL).GetComprobanteBySerieFolio(DocumentoRelacional.FolioSeries, DocumentoRelacional.FolioNumber)
                ' The payment method is read from each source operation, so the PPD/PUE checks can
                ' look it up by row index.
                MetodoPagoList.Add((New CLS_OperacionBAL).GetOperacionByComprobante(serieDocInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId).MetodoPago)
            Next

            Return True


        Catch ex As Exception
            dr = New List(Of CLS_DocumentoRelacionInfo)
            MetodoPagoList.Clear()
            MessageBox.Show("LoadDocumentosRelacionados: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Validates the typed series and folio before they are added. The document must not already be
    ''' in dr, its series and invoice must exist, its voucher kind must fit the relation code, its
    ''' RFC must match earlier documents except under code 04, and it needs a customer with an
    ''' account and balance left. It shows the first failure's message and returns False. It also
    ''' sets FolioNumber, MetodoPago, saldo and ClienteInfo, which the add handler reuses.
    ''' </summary>
    Private Function CheckFactura() As Boolean
        Dim Serie As String = SerieTextEdit.Text
        FolioNumber = FolioTextEdit.Text
        Dim Permite As Object = True


        Try
            ' Rejects a series and folio pair that is already listed.
            If dr.Where(Function(x) x.FolioSeries = Serie AndAlso x.FolioNumber = FolioNumber).ToList.Count > 0 Then
                Throw New Exception("Factura ya esta en la lista")
            End If

            ' The RFC label takes the receiver of the first listed document, so every later
            ' document is compared against it.
            If dr.Count > 0 Then
                RFCLabelControl_1.Text = dr.First.ReceptorRFC
            End If

            Dim serieBAL As New CLS_SerieBAL
            Dim serieDocInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(Serie)
            If IsNothing(serieDocInfo) Then Throw New Exception("No existe serie.")

            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim ComprobanteInfo As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobanteBySerieFolio(Serie, FolioNumber)
            If ComprobanteInfo Is Nothing Then
                Throw New Exception(String.Format("No se pudo encontrar la factura {0}{1}", Serie, FolioNumber))
            End If

            Dim OperacionBAL As New CLS_OperacionBAL
            Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(serieDocInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
            MetodoPago = OperacionInfo.MetodoPago

            Dim tc As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL).GetTipoComprobante(serieDocInfo.OperationType)

            Dim Success As Boolean = False

            ' Each relation code accepts only certain voucher kinds for the source document. For
            ' example, code 06 accepts only Traslado and code 01 only Ingreso. A code that is not
            ' listed leaves Success False.
            Select Case TipoRelacionLookUpEdit.EditValue
                Case "01"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso)

                Case "02"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso)

                Case "03"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso) Or (tc.TipoCfd = TypeCFD.Traslado)

                Case "04"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso) Or (tc.TipoCfd = TypeCFD.Egreso)

                Case "05"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso) Or (tc.TipoCfd = TypeCFD.Egreso)

                Case "06"
                    Success = (tc.TipoCfd = TypeCFD.Traslado)

                Case "07"
                    Success = (tc.TipoCfd = TypeCFD.Ingreso) Or (tc.TipoCfd = TypeCFD.Egreso)

            End Select
            If Success = False Then
                Throw New Exception("No se puede relacionar con este documento.")
            End If

            ' An empty RFC label skips this check. The comparison ignores case and surrounding
            ' spaces.
            If Not String.IsNullOrEmpty(RFCLabelControl_1.Text) Then

                If ComprobanteInfo.ReceptorRfc.ToUpper.Trim() <> RFCLabelControl_1.Text.ToUpper.Trim() Then
                    If TipoRelacionLookUpEdit.EditValue <> "04" Then
                        Throw New Exception(
                        String.Format("El RFC {1} del documento no corresponde a {0}.", RFCLabelControl_1.Text,
                                      ComprobanteInfo.ReceptorRfc))
                    End If
                End If
            End If
            ' A document with no customer id gets one. A single RFC match is taken directly;
            ' otherwise the user picks a customer whose RFC must equal the document's. The id is
            ' then saved on both the voucher and its operation.
            If ComprobanteInfo.IDCliente = 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Rfc = ComprobanteInfo.ReceptorRfc
                Dim Resultados As List(Of CLS_ClienteInfo) = ClienteBall.FindBy(ClienteInfo)
                If Resultados.Count = 1 Then
                    ComprobanteInfo.IDCliente = Resultados.Item(0).Id
                    OperacionInfo.IDCliente = Resultados.Item(0).Id
                Else
                    MessageBox.Show(String.Format("Los datos del cliente '{0}, {1}' han cambiado, seleccionar el cliente nuevamente para relacionar con la nota de credito", ComprobanteInfo.ReceptorRfc, ComprobanteInfo.ReceptorName), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Dim resultado
                    resultado = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(ClienteBall.GetCatalogoDeClientes(), "", "Clientes", "NUM_DOC", "ID", "RFC", "RFC", "RazonSocial", "Razón Social", "NombreComercial", "Nombre Comercial")
                    If Not resultado Is Nothing Then
                        If resultado("RFC").ToString.Trim <> ComprobanteInfo.ReceptorRfc Then Throw New Exception(String.Format("EL RFC requerido es '{0}', ya que es el que esta relacionado a la factura", ComprobanteInfo.ReceptorRfc))
                        ComprobanteInfo.IDCliente = resultado("NUM_DOC")
                        OperacionInfo.IDCliente = resultado("NUM_DOC")
                    Else
                        Throw New Exception("Es requerido seleccionar el cliente para poder generar la nota de credito")
                    End If

                End If
                ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)


                ' The operation is saved under the document's own series, not under the form's
                ' series.
                OperacionInfo.Serie = serieDocInfo

                OperacionBAL.Save(OperacionInfo)
            End If


            ' The customer is loaded by RFC and id; its account key is required by the ledger
            ' balance query.
            ClienteInfo = ClienteBall.GetClienteByRfcNum_Doc(ComprobanteInfo.ReceptorRfc, ComprobanteInfo.IDCliente)
            If String.IsNullOrWhiteSpace(ClienteInfo.CveCtaContable) Then
                Throw New Exception("El cliente no tiene una cuenta contable")
            End If

            If Not String.IsNullOrWhiteSpace(ClienteInfo.CveCtaContable) Then
                ' Ledger balance of the invoice for that account, series and folio. A balance of 0
                ' blocks any payment method other than PUE.
                Dim success2 As Double = PolizaPBAL.GetSaldoFactura(ClienteInfo.CveCtaContable, SerieTextEdit.Text, FolioTextEdit.Text)
                saldo = success2
                If success2 = 0 And OperacionInfo.MetodoPago <> "PUE" Then
                    Throw New Exception(String.Format("El numero de folio {0} tiene todo el saldo pagado ", FolioNumber))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Permite = False
        End Try

        Return Permite
    End Function

    ''' <summary>
    ''' Adds the typed invoice to dr once CheckFactura passes. bEnableEvents blocks re-entry while
    ''' this runs and is restored in Finally.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles AddSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Try
            If CheckFactura() Then
                Dim serieBAL As New CLS_SerieBAL
                Dim serieDocInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieTextEdit.Text)
                Dim comprobantebal As New CLS_ComprobanteBAL
                Dim OperacionBAL As New CLS_OperacionBAL

                Dim ComprobanteInfo As CLS_ComprobanteInfo = comprobantebal.GetComprobanteBySerieFolio(SerieTextEdit.Text, FolioNumber)
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(serieDocInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                ' Paridad 0 becomes 1 so the divisions below have a usable divisor. For example,
                ' Total 1750 at Paridad 17.5 is held as 100.
                If ComprobanteInfo.Paridad = 0 Then ComprobanteInfo.Paridad = 1
                Dim DocumentoBAL As New CLS_DocumentoRelacionBAL
                Dim DocumentoInfo As New CLS_DocumentoRelacionInfo
                DocumentoInfo.ComprobanteBookId = serieDocInfo.BookId
                DocumentoInfo.ComprobanteId = ComprobanteInfo.Id
                DocumentoInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                DocumentoInfo.FolioNumber = ComprobanteInfo.FolioNumber
                DocumentoInfo.FolioSeries = ComprobanteInfo.FolioSeries
                DocumentoInfo.InvoiceDate = ComprobanteInfo.InvoiceDate
                DocumentoInfo.IVA = CType(ComprobanteInfo.Iva / ComprobanteInfo.Paridad, Double)
                DocumentoInfo.Moneda = ComprobanteInfo.Moneda
                DocumentoInfo.OperationBookId = SerieInfo.BookId
                DocumentoInfo.OperationId = OperationId
                DocumentoInfo.Paridad = CType(ComprobanteInfo.Paridad, Double)
                DocumentoInfo.ReceptorName = ComprobanteInfo.ReceptorName
                DocumentoInfo.ReceptorRFC = ComprobanteInfo.ReceptorRfc
                DocumentoInfo.SubTotal = CType(ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad, Double)
                DocumentoInfo.Total = CType(ComprobanteInfo.Total / ComprobanteInfo.Paridad, Double)
                DocumentoInfo.UUID = ComprobanteInfo.UUID
                DocumentoInfo.TipoRelacion = TipoRelacionLookUpEdit.EditValue
                ' The balance is read again from the ledger, using the customer that CheckFactura
                ' resolved.
                DocumentoInfo.Saldo = CType(PolizaPBAL.GetSaldoFactura(ClienteInfo.CveCtaContable, SerieTextEdit.Text, FolioTextEdit.Text), Double)
                ' dr and MetodoPagoList get their entries together, keeping their indexes aligned.
                dr.Add(DocumentoInfo)
                MetodoPagoList.Add(OperacionInfo.MetodoPago)
                ' Only the first document can switch the form's currency. A non-MXN document
                ' clears the rate, so the user has to type it, which FormIsValid requires for code
                ' 01.
                If (dr.Count = 1) Then
                    If DocumentoInfo.Moneda <> MonedaLookUpEdit.Text Then
                        If DocumentoInfo.Moneda <> "MXN" Then
                            Me.MonedaLookUpEdit.EditValue = DocumentoInfo.Moneda
                            TipoCambioTextEdit.EditValue = ""
                        End If


                    End If
                End If

                ' Rebinds the grid and clears the inputs for the next document.
                InitData()
                SerieTextEdit.Text = ""
                FolioTextEdit.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función SimpleButton1_Click(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the checked rows. Saved rows (Id &gt; 0) are removed from the database, and every
    ''' checked row is removed from dr and MetodoPagoList at the same index, with its Monto
    ''' subtracted from the subtotal.
    ''' </summary>
    Private Sub DelSimpleButton_Click(sender As Object, e As EventArgs) Handles DelSimpleButton.Click
        Try

            Dim DocumentoBAL As New CLS_DocumentoRelacionBAL
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show("Desea eliminar los registros seleccionados?", "Eliminar registros",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim Id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).Id
                        If Id > 0 Then
                            DocumentoBAL.Delete(Id)
                        End If
                        For x As Integer = 0 To dr.Count - 1
                            ' Rows are matched by ComprobanteBookId and ComprobanteId, and the
                            ' search stops at the first match.
                            If dr(x).ComprobanteBookId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).ComprobanteBookId And dr(x).ComprobanteId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_DocumentoRelacionInfo).ComprobanteId Then
                                SubtotalCalculado -= dr(x).Monto
                                dr.RemoveAt(x)
                                MetodoPagoList.RemoveAt(x)
                                SubTotalLabelControl_1.Text = SubtotalCalculado
                                Exit For
                            End If
                        Next
                    Next i
                End If
                ' The selection is cleared and the grid rebound even when the user answers No.
                TempGridCheckMarksSelection.ClearSelection()
                InitData()
            End If
            ' With no rows left the RFC label is cleared, so the next added document sets the
            ' receiver again.
            If GridView1.RowCount = 0 Then
                RFCLabelControl_1.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show("DelSimpleButton_Click: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            InitData()
        End Try

    End Sub

    Private Sub GridView1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor

    End Sub

    ''' <summary>
    ''' Checks only relation code 01. A non-MXN currency needs a rate, and unless detail is kept,
    ''' each grid row needs a Monto above 0 that does not exceed Total when the row's currency
    ''' equals the form's. The first failing row shows a message and stops the loop.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            Dim valido As Boolean = True
            If TipoRelacionLookUpEdit.EditValue = "01" Then
                If MonedaLookUpEdit.EditValue <> "MXN" Then
                    If String.IsNullOrEmpty(TipoCambioTextEdit.EditValue.ToString()) Then
                        MessageBox.Show("Debe capturar el tipo de cambio para la prefactura")
                        valido = False
                    End If
                End If

                If Not KeepDetailCheckEdit.Checked Then
                    For index = 0 To GridView1.DataRowCount - 1

                        If CDbl(GridView1.GetRowCellValue(index, "Monto")) <= 0 Then
                            MessageBox.Show("El monto debe ser mayor a 0")
                            valido = False
                            Exit For
                        End If
                        If CDbl(GridView1.GetRowCellValue(index, "Monto")) > CDbl(GridView1.GetRowCellValue(index, "Total")) AndAlso
                           GridView1.GetRowCellValue(index, "Moneda") = MonedaLookUpEdit.EditValue Then
                            MessageBox.Show("El monto debe ser menor al total de la factura")
                            valido = False
                            Exit For
                        End If
                    Next
                End If
            End If

            Return valido
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' With detail kept, the save handler replaces every Monto with the document total, so editing
    ''' Monto is blocked.
    ''' </summary>
    Private Sub KeepDetailCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles KeepDetailCheckEdit.CheckedChanged
        If KeepDetailCheckEdit.Checked Then

            GridView1.Columns("Monto").OptionsColumn.ReadOnly = True

        Else
            GridView1.Columns("Monto").OptionsColumn.ReadOnly = False
        End If
    End Sub
    ''' <summary>
    ''' Reads the project list. For "Sinf" it returns only the configured project's database name;
    ''' for "Zalrevik" it returns a full connection string. A configured id of 0 falls back to
    ''' CONFIG.ProjectCode. It returns Nothing for other arguments, an empty list or no match. When
    ''' several entries match, the last one wins.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String
        Dim Conexion As String = Nothing
        Try
            Dim lp = New CLS_Project().DeserializeProjects()
            If (lp IsNot Nothing AndAlso lp.Count > 0) Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each r In lp
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If r.Id = CONFIG.ProjectCode Then Conexion = r.EbookDatabase
                            Else
                                If r.Id = gGeneralConfig.IdSINFProject Then Conexion = r.EbookDatabase
                            End If
                        Next
                    Case "Zalrevik"
                        For Each r In lp
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If r.Id = CONFIG.ProjectCode Then Conexion = SqlHelper.BuildSQLConnectionString(r.EbookServer, r.EbookUser, r.EbookPassword, r.EbookDatabase)
                            Else
                                If r.Id = gGeneralConfig.IdZalrevikProject Then Conexion = SqlHelper.BuildSQLConnectionString(r.EbookServer, r.EbookUser, r.EbookPassword, r.EbookDatabase)
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show("FindProjectSinfZalrevik: " & ex.ToString)
        End Try

        Return Conexion
    End Function
    ''' <summary>
    ''' Checks the typed folio against the vouchers issued in the stamping date's year and month. It
    ''' returns True, after a message, when a matching row is not PPD or is PPD with a balance of 0.
    ''' It also returns True when an error occurs. A folio with no matching row returns False.
    ''' </summary>
    Private Function VerifyFolio(fechatimbrado As Date) As Boolean
        Try
            Dim obj As New CLS_ComprobanteBAL

            FolioNumber = FolioTextEdit.Text
            Dim dt As New DataTable
            Dim Permite As Boolean = True
            Dim EBookDB As String = ""
            Dim lp As CLS_ProjectInfo = New CLS_ProjectInfo()
            ' The database name comes from the project list first, then from the local system
            ' store, and last from the license service proxy.
            EBookDB = FindProjectSinfZalrevik("Sinf")
            If String.IsNullOrWhiteSpace(EBookDB) Then
                If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
                Dim clsp As New CLS_LicenseServiceProxy
                clsp.LicenseServiceActive()
                lp = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdSINFProject)
                If lp Is Nothing Then lp = clsp.GetProject(gGeneralConfig.IdSINFProject)
                EBookDB = lp.EbookDatabase
            End If
            dt = obj.GetComprobantesEmitidosWithOperationTable33(fechatimbrado.Year, fechatimbrado.Month, Campos, CamposSimples, EBookDB)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    If CStr(r("FolioNumber")) = FolioNumber Then
                        MetodoPago = r("Metodo_Pago")
                        ' CInt rounds the balance to a whole number before it is compared with 0.
                        saldo = CInt(CStr(r("Saldo")))
                        If MetodoPago.ToString = "PPD" Then
                            If saldo = 0 Then
                                Permite = False
                            Else
                                Permite = True
                            End If
                        Else
                            Permite = False
                            Exit For
                        End If
                    End If
                Next
            End If
            If Permite = False Then
                MessageBox.Show("El numero de folio " & FolioNumber & " tiene todo el saldo pagado o el metodo de pago no es PPD", "Informacion", MessageBoxButtons.OK)
                Return True
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show($"VerifyFolio: {ex.Message}")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Warns when an edited Monto breaks the limits the save handler checks for code 01. Only a
    ''' message is shown; the edited value stays in the cell.
    ''' </summary>
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView
        view = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If view Is Nothing Then Return

        If e.Column.Caption = "Monto" Then
            If TipoRelacionLookUpEdit.EditValue.ToString() = "01" Then
                ' GetDataSourceRowIndex maps the grid row to its index in dr, which also indexes
                ' MetodoPagoList even when the grid is sorted.
                Dim rowHandle = view.GetDataRowHandleByGroupRowHandle(e.RowHandle)
                Dim serieCelda As String = view.GetRowCellValue(rowHandle, "FolioSeries").ToString()
                Dim folioCelda As String = view.GetRowCellValue(rowHandle, "FolioNumber").ToString()
                Dim MontoPagado As Double = CType(view.GetRowCellValue(rowHandle, view.Columns("Monto")).ToString(), Double)
                Dim saldo As Double = CType(view.GetRowCellValue(rowHandle, view.Columns("Saldo")).ToString(), Double)
                Dim Total As Double = CType(view.GetRowCellValue(rowHandle, view.Columns("Total")).ToString(), Double)
                Dim Paridad As Double = CType(view.GetRowCellValue(rowHandle, view.Columns("Paridad")).ToString(), Double)
                ' Total is held divided by Paridad, so it is scaled back when Paridad is above 1.
                ' For example, 100 at 17.5 is compared as 1750.
                If Paridad > 1 Then
                    Total *= Paridad
                End If
                If MontoPagado > saldo And MetodoPagoList.Item(view.GetDataSourceRowIndex(rowHandle)) = "PPD" Then
                    MessageBox.Show($"El monto no puede ser mayor al total de la factura, agregue una cantidad menor")
                    Exit Sub
                ElseIf MontoPagado > Total And MetodoPagoList.Item(view.GetDataSourceRowIndex(rowHandle)) = "PUE" Then
                    MessageBox.Show($"El monto no puede ser mayor al total de la factura, agregue una cantidad menor")
                    Exit Sub
                End If

                If MontoPagado = 0 Then
                    MessageBox.Show($"El monto debe ser mayor a 0")
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pending operations loaded by ConsultaNC when the form loads; ConsultaMontoTotal reads them.
    ''' </summary>
    Public dtOperationTable As DataTable

    ''' <summary>
    ''' Sums TotalaPagar over the pending operations whose NUM_DOC appears in the block table for
    ''' series AA and the current FolioNumber. The table name is dbENC plus the CVE_BLOQ found for
    ''' 'eFact_DocumentoRelacion'. Amounts are rounded to whole numbers by CInt.
    ''' </summary>
    Private Function ConsultaMontoTotal() As Integer
        Try
            If dtOperationTable.Rows.Count > 0 Then
                Dim project As CLS_ProjectInfo = New CLS_ProjectInfo()
                If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
                Dim proxy = New CLS_LicenseServiceProxy
                proxy.LicenseServiceActive()
                project = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdSINFProject)
                If project Is Nothing Then project = proxy.GetProject(gGeneralConfig.IdSINFProject)
                Conexion = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                Dim dtConfBlock As DataTable = SqlHelper.ExecuteDatatable("select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ = 'eFact_DocumentoRelacion'", Conexion)
                Dim folioNumero As Long
                ' Only a folio that parses as Long is placed in the SQL text. Anything else
                ' becomes NULL, which matches no row and leaves the sum at 0.
                Dim folioFiltro As String = If(Long.TryParse(FolioNumber, folioNumero), folioNumero.ToString(), "NULL")
                Dim NUM_DOC As DataTable = SqlHelper.ExecuteDatatable("select NUM_DOC from dbENC" + dtConfBlock.Rows(0)(0).ToString() + " where (num_doc>0) and folioseries='AA' and folionumber=" + folioFiltro, Conexion)
                Dim MontoTotal As Integer = 0
                If NUM_DOC.Rows.Count > 0 Then
                    For Each c As DataRow In dtOperationTable.Rows
                        Dim totalPagar As Integer = CInt(CStr(c("TotalaPagar")))
                        Dim numDocOperacion As Integer = CInt(CStr(c("NUM_DOC")))
                        For fila As Integer = 0 To NUM_DOC.Rows.Count - 1
                            Dim nume As Double = NUM_DOC.Rows(fila)("NUM_DOC").ToString
                            If nume = numDocOperacion Then
                                MontoTotal += totalPagar
                                Exit For
                            End If
                        Next
                    Next
                End If
                Return MontoTotal
            End If
        Catch ex As Exception
            MessageBox.Show($"ConsultarMontoTotal: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Loads pending operations into dtOperationTable using Campos. A failure shows a message and
    ''' leaves the table unchanged.
    ''' </summary>
    Private Sub ConsultaNC()
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            dtOperationTable = OperacionBAL.GetOperacionesPendientesTable(Campos, Nothing)

        Catch ex As Exception
            MessageBox.Show("ConsultaNC:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Created in Load with the ledger connection; CheckFactura and the add handler use it to read
    ''' invoice balances.
    ''' </summary>
    Dim PolizaPBAL As CLS_PolizaBAL
    Dim ClienteBall As CLS_ClienteBAL
    ''' <summary>
    ''' Customer resolved by CheckFactura; the add handler reads its account key for the balance
    ''' query.
    ''' </summary>
    Dim ClienteInfo As CLS_ClienteInfo
    ''' <summary>
    ''' Payment method of each related document, at the same index as its entry in dr.
    ''' </summary>
    Public MetodoPagoList As New List(Of String)
    ''' <summary>
    ''' Cursor into MetodoPagoList shared by the save handler's checks and
    ''' ValidateTotalNotasCredito. It is reset to 0 before each pass over dr.
    ''' </summary>
    Dim Posicion As Integer = 0
End Class
