' Lists the invoices issued in a chosen year and month, and lets the user preview, export,
' re-stamp, open the XML of, rebuild the operation of, and run a QR pass over those invoices.
' First activation sets up the grid's check-mark selection and the cancelled-column editor, and
' defaults the year and month to today. Search fills GridView1, and the other actions work on
' those rows. Each action reads num_doc, BookId and FolioSeries from a row and reloads the full
' comprobante through GetComprobante before it acts. The search, preview, export, resign and QR
' handlers clear bEnableEvents on entry and restore it in Finally, so clicks made while one of
' them runs are ignored.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports CFDLib.Bussines

''' <summary>
''' Handlers use the focused grid row (preview) or the checked rows (everything else), so GridView1
''' must come from a search before they have anything to act on.
''' </summary>
Public Class xFEC660010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    ''' <summary>
    ''' Stays Nothing until the first activation creates it. The resign and QR handlers test it for
    ''' Nothing; the XML viewer and rebuild handlers use it directly.
    ''' </summary>
    Private CheckMarkSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Does its work on the first activation only, because bStart is cleared before anything else;
    ''' later activations skip the whole block.
    ''' </summary>
    Private Sub xFEC660010_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Name
                Me.Cursor = Cursors.WaitCursor
                ' Shows the form before the setup below runs, so the window and wait cursor are on
                ' screen while it loads.
                Show()
                Try
                    ' Must run before any handler reads CheckMarkSelection, because the checked
                    ' rows used by resign, XML view, rebuild and QR come from this object.
                    CheckMarkSelection = New GridCheckMarksSelection(GridView1)

                    ' Needs an isCancelled column already defined in GridView1. If that column is
                    ' missing, the failure lands in the Catch below.
                    CreateImageColumn()


                    YearBarEditItem.EditValue = Now.Year
                    ' The month name is taken from a Spanish culture so that GetMesNumber, which
                    ' only recognises the Spanish names listed in the combo, matches it.
                    MonthBarEditItem.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                Catch ex As Exception
                    ' The error goes both to the Windows "Application" event log under the
                    ' assembly name and to a message box.
                    Dim msgerror As String = $"xFEC660010_Activated: {ex.Message}"
                    CLS_EventLog.WriteToEventLog(msgerror, My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    ' Events are re-enabled in Finally, so handlers work even if setup failed.
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads issued comprobantes for the selected year and month into the grid, replacing whatever
    ''' it showed before.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Dim complemBal = New CLS_ComprobanteBAL
                ' CInt throws on a non-numeric or empty year, and the Catch below reports it.
                Dim year = CInt(YearBarEditItem.EditValue)
                ' Maps the combo text to 1–12; for example "Marzo" gives 3, and unrecognised text
                ' gives 0, which the month check rejects.
                Dim month = GetMesNumber(MonthBarEditItem.EditValue.ToString())

                ' Only the lower bound is tested here: 2008 is rejected and 2009 or any higher
                ' year passes.
                If year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Returning inside Try still runs Finally, so the flag and cursor are
                    ' restored.
                    Return
                End If
                If month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                'Buscar las facturas emitidas 
                Dim dt = complemBal.GetComprobantesEmitidosTable(year, month)
                ' Sorting the view by series first and then folio number groups each series
                ' together, ordered by number.
                Dim dv = New DataView(dt)
                dv.Sort = "FolioSeries,FolioNumber"

                ' Binding a new view replaces the previous result set in the grid.
                GridControl1.DataSource = dv

            Catch ex As Exception
                MessageBox.Show($"SearchBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Previews the focused row only, not the checked rows.
    ''' </summary>
    Private Sub ViewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                ' Does nothing when the grid is empty or no row has focus.
                If GridView1.RowCount > 0 AndAlso GridView1.GetFocusedRow IsNot Nothing Then
                    ' TryCast yields Nothing for a non-DataRowView row, and indexing it then
                    ' throws into the Catch below.
                    Dim idDoc = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("num_doc"))
                    Dim bookId = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("BookId"))
                    Dim folioSerie = TryCast(GridView1.GetFocusedRow, DataRowView)("FolioSeries").ToString
                    Dim comprobanteBal = New CLS_ComprobanteBAL()
                    Dim comprobante As New CLS_ComprobanteInfo()
                    comprobante.Id = idDoc
                    comprobante.ComprobanteBookId = bookId
                    comprobante.FolioSeries = folioSerie
                    ' The key object (Id, book, series) is replaced by the fully loaded
                    ' comprobante.
                    comprobante = comprobanteBal.GetComprobante(comprobante)
                    CLS_FacturaPreview.ShowPreviewSelector(comprobante, 0)
                End If

            Catch ex As Exception
                MessageBox.Show($"PrintPreviewBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Colours cancelled rows with a Salmon-to-SeaShell background; negative row handles, which are
    ''' not data rows, are skipped.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim grd = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If (e.RowHandle >= 0) Then
            ' Reads the row's isCancelled cell through the view, so the row handle is used rather
            ' than a data source index.
            Dim isCancelled = CBool(grd.GetRowCellValue(e.RowHandle, grd.Columns("isCancelled")))
            If isCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub


    ''' <summary>
    ''' Exports the grid as currently shown, with its sort and filters, and opens the result.
    ''' </summary>
    Private Sub ExportExcelBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' The status text stays up while the export runs and is cleared in Finally.
                SetProgramMessage("Exportando a Excel. Espere un momento por favor...")
                CLS_Excel.ExportAndOpenExcelFile(GridControl1)

            Catch ex As Exception
                MessageBox.Show($"ExportExcelBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Re-stamps every checked invoice after confirmation, tracking progress and whether any row
    ''' failed.
    ''' </summary>
    Private Sub ResignBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ResignBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            ' Set once any row's resign call throws; it picks which closing message is shown.
            Dim bError As Boolean
            Me.Cursor = Cursors.WaitCursor
            Try
                ' With no selection object or no checked rows, only the information message at the
                ' Else is shown.
                If CheckMarkSelection IsNot Nothing AndAlso CheckMarkSelection.SelectedCount > 0 Then
                    If MessageBox.Show($"¿Desea resellar las [{CheckMarkSelection.SelectedCount}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        ' MaxValue equals the checked count and the loop steps once per row, so
                        ' three checked rows take three steps to fill the bar.
                        XtraProgressControl1.MaxValue = CheckMarkSelection.SelectedCount

                        ' DoEvents lets the progress control repaint before the loop and after
                        ' each step, since the loop runs on the UI thread.
                        Application.DoEvents()

                        For i As Integer = 0 To CheckMarkSelection.SelectedCount - 1
                            Dim idDoc = CInt(TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("num_doc"))
                            Dim bookId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("BookId"))
                            Dim folioSerie = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString

                            Dim complemBal = New CLS_ComprobanteBAL
                            Dim comp = New CLS_ComprobanteInfo() With
                                {.Id = idDoc, .ComprobanteBookId = bookId, .FolioSeries = folioSerie}
                            ' This lookup sits outside the per-row Try, so a failure here ends the
                            ' whole loop through the outer Catch.
                            comp = complemBal.GetComprobante(comp)
                            ' The per-row Try lets one failed resign be reported while the
                            ' remaining rows still run.
                            Try
                                complemBal.ResignComprobante(comp)
                            Catch ex As Exception
                                bError = True
                                MessageBox.Show(ex.Message)
                            End Try

                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        Next
                        XtraProgressControl1.Visible = False
                        If Not bError Then
                            MessageBox.Show("Proceso de resellar terminado correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Proceso de resellado terminado pero hubo algunos errores, favor de verificar.")
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar las facturas que desea resellar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show($"ResignBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the XML view for the first checked row only, even when several are checked.
    ''' </summary>
    Private Sub XMLViewerBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarLargeButtonItem.ItemClick
        Try
            ' With nothing checked it warns and returns; Finally still runs and clears the
            ' selection.
            If CheckMarkSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return
            End If

            If CheckMarkSelection.SelectedCount > 0 Then
                Dim idDoc = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim bookId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("BookId"))
                Dim folioSerie = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim complemBal = New CLS_ComprobanteBAL
                Dim comp = New CLS_ComprobanteInfo() With
                        {.Id = idDoc, .ComprobanteBookId = bookId, .FolioSeries = folioSerie}
                comp = complemBal.GetComprobante(comp)

                ' The loaded comprobante is passed to xFEC750010, which is shown modally and owned
                ' by this form.
                Dim frm = New xFEC750010(comp)
                frm.ShowDialog(Me)
            End If

        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")

        Finally
            XtraProgressControl1.Visible = False
            ' The check marks are cleared after every attempt, successful or not, so rows must be
            ' checked again for the next action.
            CheckMarkSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the stored operation for the first checked invoice from its saved CFD XML. It
    ''' parses the XML and loads it through CLS_ImportCFDBAL. It then copies the header, place of
    ''' issue, receiver, converted totals, taxes and lines onto the operation, resolves document
    ''' type and series, and saves with CLS_OperacionDAO.Update.
    ''' </summary>
    Private Sub ReconstruirBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReconstruirBarLargeButtonItem.ItemClick
        Try
            If CheckMarkSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return
            End If

            If CheckMarkSelection.SelectedCount > 0 Then
                Dim idDoc = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim bookId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("BookId"))
                ' OperationBookId and OperationId come from the grid row and, together with the
                ' series, locate the operation to overwrite.
                Dim operationBookId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("OperationBookId"))
                Dim operationId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("OperationId"))
                Dim folioSerie = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim complemBal = New CLS_ComprobanteBAL
                Dim comp = New CLS_ComprobanteInfo() With
                        {.Id = idDoc, .ComprobanteBookId = bookId, .FolioSeries = folioSerie}
                comp = complemBal.GetComprobante(comp)

                Dim ob = New CLS_OperacionBAL
                Dim op = New CLS_OperacionInfo
                Dim serie = New CLS_SerieInfo
                Dim serieBal = New CLS_SerieBAL
                serie = serieBal.GetSeriesBySerie(folioSerie)
                op = ob.GetOperacionByComprobante(serie, operationBookId, operationId)


                'Cargar el XML del comprobante en un DOM
                Dim cfdxml = New Xml.XmlDocument
                ' With no resolver, loading the XML fetches no external DTDs or entities.
                cfdxml.XmlResolver = Nothing
                ' The temp file name joins series and folio number; for example, series "A" with
                ' folio 15 gives "A15.xml" in the temp directory.
                Dim comprobanteXMLPath = Path.Combine(gSystemConfig.TempDirectory, comp.FolioSeries & comp.FolioNumber & ".xml")
                ' Trimming matters because an XML declaration preceded by whitespace makes LoadXml
                ' fail.
                cfdxml.LoadXml(comp.CFDXML.Trim)
                'Cargar el CFD a un Handler del XML con la versión del XML
                cfdxml.Save(Path.Combine(gSystemConfig.TempDirectory, comp.FolioSeries & comp.FolioNumber & ".xml"))
                Dim cfdLoad = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.Enviado, gSystemConfig.TempDirectory)
                Dim cfdHandler = New FacturaHandler()
                ' The root's version attribute picks the loader format and the currency branch
                ' below.
                Dim version = cfdHandler.GetDocumentAttribute(cfdxml, "version")
                Dim cfd = cfdLoad.LoadComprobante(comprobanteXMLPath, version)

                'Obtener los valores del CFDI Handler
                Dim direction = CLS_ComprobanteInfo.eCFDDirection.Enviado

                'Encabezado de Operacion
                With op
                    .FolioNumber = cfd.folio
                    ' An absent serie becomes an empty string, which later becomes the series name
                    ' that is looked up.
                    .FolioSerie = IIf(cfd.serie IsNot Nothing, cfd.serie, "")
                    .FechaFactura = cfd.fecha
                    .FormaPago = cfd.formaDePago
                    .CondicionesPago = cfd.condicionesDePago
                    .MetodoPago = cfd.metodoDePago
                    .MotivoDescuento = cfd.motivoDescuento
                    ' For these versions currency and exchange rate come from the XML when
                    ' present. Otherwise the rate is derived as stored total over XML total:
                    ' comp.Total 1850 and cfd.total 100 give Paridad 18.5. If the XML total is 0,
                    ' Paridad keeps the value loaded with the operation.
                    If version = "2.2" OrElse version = "3.0" OrElse version = "3.2" Then
                        If cfd.moneda IsNot Nothing Then .Moneda = cfd.moneda
                        If cfd.TipoCambio IsNot Nothing Then .Paridad = cfd.TipoCambio
                    Else
                        If cfd.total <> 0 Then
                            .Paridad = comp.Total / cfd.total
                        End If
                    End If
                    ' Si la paridad queda en cero la hago 1 para evitar la multiplicación y posteriores divisiones por cero
                    If .Paridad = 0 Then .Paridad = 1
                    'Lugar de expedición
                    Dim sucursal = New CLS_SurcursalInfo
                    ' If the XML has no ExpedidoEn node, these accesses throw and the rebuild
                    ' stops at the outer Catch before anything is saved.
                    .Sucursal.Calle = cfd.Emisor.ExpedidoEn.calle
                    .Sucursal.CodigoPostal = cfd.Emisor.ExpedidoEn.codigoPostal
                    .Sucursal.Colonia = cfd.Emisor.ExpedidoEn.colonia
                    .Sucursal.Estado = cfd.Emisor.ExpedidoEn.estado
                    .Sucursal.Localidad = cfd.Emisor.ExpedidoEn.localidad
                    .Sucursal.Municipio = cfd.Emisor.ExpedidoEn.municipio
                    .Sucursal.NoExterior = cfd.Emisor.ExpedidoEn.noExterior
                    .Sucursal.NoInterior = cfd.Emisor.ExpedidoEn.noInterior
                    .Sucursal.Pais = cfd.Emisor.ExpedidoEn.pais
                    .Sucursal.Referencia = cfd.Emisor.ExpedidoEn.referencia
                    'Datos de receptor
                    .Receptor.Rfc = cfd.Receptor.rfc
                    ' The receiver's single name fills both the commercial and the legal name.
                    .Receptor.NombreComercial = cfd.Receptor.nombre
                    .Receptor.RazonSocial = cfd.Receptor.nombre
                    'Domicilio
                    .Receptor.DomicilioFical.Calle = cfd.Receptor.Domicilio.calle
                    .Receptor.DomicilioFical.noExterior = cfd.Receptor.Domicilio.noExterior
                    .Receptor.DomicilioFical.noInterior = cfd.Receptor.Domicilio.noInterior
                    .Receptor.DomicilioFical.Referencia = cfd.Receptor.Domicilio.referencia
                    .Receptor.DomicilioFical.Colonia = cfd.Receptor.Domicilio.colonia
                    .Receptor.DomicilioFical.Localidad = cfd.Receptor.Domicilio.localidad
                    .Receptor.DomicilioFical.Municipio = cfd.Receptor.Domicilio.municipio
                    .Receptor.DomicilioFical.Estado = cfd.Receptor.Domicilio.estado
                    .Receptor.DomicilioFical.Pais = cfd.Receptor.Domicilio.pais
                    .Receptor.DomicilioFical.CodigoPostal = cfd.Receptor.Domicilio.codigoPostal
                    ' Amounts are multiplied by Paridad; with Paridad 18.5, a subTotal of 100
                    ' becomes 1850.
                    .Subtotal = cfd.subTotal * .Paridad
                    .DescuentoImporte = cfd.descuento * .Paridad
                    'Impuestos
                    If cfd.Impuestos IsNot Nothing AndAlso cfd.Impuestos.Retenciones IsNot Nothing _
                    AndAlso cfd.Impuestos.Retenciones.Count > 0 Then
                        ' Retention totals are reset and recomputed only when the XML has
                        ' retentions; otherwise the values loaded with the operation are kept.
                        .IsrRetenido = 0
                        .IvaRetenido = 0
                        For Each retencion In cfd.Impuestos.Retenciones
                            ' A retention whose impuesto converts to 0 goes to IsrRetenido and any
                            ' other to IvaRetenido. Both totals are reset before the loop and then
                            ' added to.
                            If CInt(retencion.impuesto) = 0 Then
                                .IsrRetenido += retencion.importe * .Paridad
                            Else
                                .IvaRetenido += retencion.importe * .Paridad
                            End If
                        Next
                    End If
                    If cfd.Impuestos IsNot Nothing AndAlso cfd.Impuestos.Traslados IsNot Nothing _
                    AndAlso cfd.Impuestos.Traslados.Count > 0 Then
                        ' Only the first transfer is used for both the rate and the VAT total; any
                        ' later transfers are ignored.
                        .TasaIva = cfd.Impuestos.Traslados.Item(0).tasa
                        .TotalIva = cfd.Impuestos.Traslados.Item(0).importe * .Paridad
                    End If
                    .TotalImporte = cfd.total * .Paridad
                    'Detalle
                    .Detalle.Clear()
                    If cfd.Conceptos IsNot Nothing AndAlso cfd.Conceptos.Count > 0 Then
                        For Each concepto In cfd.Conceptos
                            Dim detalle = New CLS_OperacionDetalleInfo()
                            ' The quantity is copied as is, while the amount and the unit value
                            ' below are converted by Paridad.
                            detalle.Cantidad = CDec(concepto.cantidad)
                            detalle.Descripcion = concepto.descripcion
                            detalle.Importe = CDec(concepto.importe * .Paridad)
                            detalle.Codigo = concepto.noIdentificacion
                            detalle.Unidades = concepto.unidad
                            detalle.ValorUnitario = CDec(concepto.valorUnitario * .Paridad)
                            .Detalle.Add(detalle)
                        Next
                    End If
                    'tipo de comprobante
                    Dim tcBAL = New CLS_TipoComprobanteBAL()
                    Dim tc As CLS_TipoComprobanteInfo = Nothing
                    If direction = CLS_ComprobanteInfo.eCFDDirection.Enviado Then
                        ' Type 0 maps to clave "F" and 1 to "CR". Any other value leaves tc as
                        ' Nothing, and that is what is assigned.
                        Select Case CInt(cfd.tipoDeComprobante)
                            Case 0
                                tc = tcBAL.GetTipoComprobanteByClave("F")
                            Case 1
                                tc = tcBAL.GetTipoComprobanteByClave("CR")
                        End Select
                    Else
                        'Buscar el tipo de comprobante de entrada para recepción de facturas
                        tc = New CLS_TipoComprobanteInfo() With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Recibido}
                        Dim tcs = tcBAL.FindBy(tc)
                        If tcs IsNot Nothing AndAlso tcs.Count > 0 Then
                            tc = tcs(0)
                        Else
                            Throw New Exception("No es posible importar la factura debido a que no existe el tipo de documento para recepción de facturas.")
                        End If
                    End If
                    .TipoComprobante = tc
                    'Serie
                    Dim serieb = New CLS_SerieBAL
                    ' For sent documents the series name is the XML's serie.
                    Dim serieName As String = IIf(direction = CLS_ComprobanteInfo.eCFDDirection.Enviado, .FolioSerie, "Recibidas")
                    .Serie = serieb.GetSeriesBySerie(serieName)

                    ' Saving requires the series to exist; otherwise the exception below is thrown
                    ' and nothing is written.
                    If .Serie IsNot Nothing Then
                        ' The operation takes its book from the series and is marked generated
                        ' before Update persists it under that series.
                        .BookId = .Serie.BookId
                        .IsGenerated = True

                        ' Crear un objeto de operacion
                        Dim operacionBal = New CLS_OperacionBAL()
                        Dim operacionDAO = New CLS_OperacionDAO
                        Dim idoperacion = operacionDAO.Update(.Serie, op)
                    Else
                        Throw New Exception($"No se encuentra registrada la serie {serieName} en este proyecto")
                    End If
                End With
                ' Reached only after Update returns without throwing.
                MessageBox.Show("Prefactura actualizada.", "Información", MessageBoxButtons.OK)


            End If

        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")

        Finally
            ' Runs whether the rebuild succeeded or failed: it hides the progress control and
            ' clears the check marks.
            XtraProgressControl1.Visible = False
            CheckMarkSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Matching ignores case through ToLower. "february" is also accepted for 2, and any other text
    ''' returns 0, which Search treats as invalid.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero" : Return 1
            Case "febrero", "february" : Return 2
            Case "marzo" : Return 3
            Case "abril" : Return 4
            Case "mayo" : Return 5
            Case "junio" : Return 6
            Case "julio" : Return 7
            Case "agosto" : Return 8
            Case "septiembre" : Return 9
            Case "octubre" : Return 10
            Case "noviembre" : Return 11
            Case "diciembre" : Return 12
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Puts a repository check editor on the isCancelled column so cancelled rows show the Deleted
    ''' image when the value is true.
    ''' </summary>
    Private Sub CreateImageColumn()
        ' The editor is added to GridControl1's repository so the column can use it.
        Dim CheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        With CheckEdit
            .PictureChecked = My.Resources.Deleted
            .CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        End With

        Dim newColumn = GridView1.Columns("isCancelled")
        newColumn.ColumnEdit = CheckEdit
        newColumn.Caption = newColumn.Caption & ""
    End Sub

    ''' <summary>
    ''' Walks the checked invoices after confirmation, using the same progress, per-row Try and
    ''' bError pattern as resign.
    ''' </summary>
    Private Sub QrCodeBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles QrCodeBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Dim bError As Boolean
            Me.Cursor = Cursors.WaitCursor
            Try
                If CheckMarkSelection IsNot Nothing AndAlso CheckMarkSelection.SelectedCount > 0 Then
                    If MessageBox.Show($"¿Desea reconstruir el código de la(s) factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = CheckMarkSelection.SelectedCount

                        Application.DoEvents()

                        For i As Integer = 0 To CheckMarkSelection.SelectedCount - 1
                            Dim idDoc = CInt(TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("num_doc"))
                            Dim bookId = CInt(TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("BookId"))
                            Dim folioSerie = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString

                            Dim complemBal = New CLS_ComprobanteBAL
                            Dim comp = New CLS_ComprobanteInfo() With
                                {.Id = idDoc, .ComprobanteBookId = bookId, .FolioSeries = folioSerie}
                            comp = complemBal.GetComprobante(comp)

                            Dim serieBal = New CLS_SerieBAL
                            ' CInt of the folio number and both lookups sit outside the per-row
                            ' Try, so a failure here ends the loop through the outer Catch.
                            Dim serie = serieBal.GetSeriesBySerieFolio(comp.FolioSeries, CInt(comp.FolioNumber))
                            Dim operationBal = New CLS_OperacionBAL
                            Dim operation = operationBal.GetOperacion(serie, comp.OperationId)

                            Try

                                Dim qrBal As New CLS_QRCodeDAO
                                Dim folioBookid As String = comp.ComprobanteBookId
                                If comp IsNot Nothing Then
                                    ' Only invoices tied to an operation (OperationId above zero)
                                    ' are handled.
                                    If comp.OperationId > 0 Then
                                        ' Versions other than 3.0 and 3.2 show an information
                                        ' message for that row; this does not set bError and the
                                        ' loop continues.
                                        If (comp.Version = "3.0") Or (comp.Version = "3.2") Then
                                            Dim facturaQR As New CLS_QRCodeBAL
                                            comp.ComprobanteBookId = CInt(folioBookid)
                                        Else : MessageBox.Show("QR Code no aplica en un CFD.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                bError = True
                                MessageBox.Show(ex.Message)
                            End Try

                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        Next
                        XtraProgressControl1.Visible = False
                        If Not bError Then
                            MessageBox.Show("Proceso terminado correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Proceso de reconstrucción QR Code terminado pero hubo algunos errores, favor de verificar.")
                        End If
                    End If
                Else
                    ' Shown when there is no selection object or no checked rows.
                    MessageBox.Show("Debe seleccionar las facturas que desea regenerar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show($"QrCodeBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
End Class
