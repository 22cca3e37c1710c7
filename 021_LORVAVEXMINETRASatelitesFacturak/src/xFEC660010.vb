' Lists issued receipts for a chosen year and month and runs actions on the rows the user picks.
' The search handler loads a table from CLS_ComprobanteBAL, sorts it and binds it to GridView1.
' The action handlers read the key columns num_doc, BookId and FolioSeries from the focused or
' check-marked rows and reload each full receipt with GetComprobante. With that receipt they
' preview it, call ResignComprobante, open the XML viewer, rebuild its linked operation from the
' stored XML, or run the QR code pass. Several handlers share the bEnableEvents flag as a busy
' guard: they clear it on entry and restore it in Finally, so clicks during the work are ignored.
Imports System.IO
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer

Imports LORVAVEX.MINETRA.WinForms.Common

Public Class xFEC660010
    ''' <summary>
    ''' Adds check-mark selection to GridView1. The bulk handlers read SelectedCount and
    ''' GetSelectedRow from it. It is Nothing until the first activation creates it, which is why
    ''' the resign and QR handlers test it before use.
    ''' </summary>
    Dim CheckMarkSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Runs the form setup once. Setting bStart to False stops later activations, such as returning
    ''' from a dialog, from rebuilding the selection column or resetting the year and month.
    ''' </summary>
    Private Sub xFEC660010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Me.Text = My.Resources.AssemblyName

                StatusMinetraXtraStatusBar.FormName = Me.Name

                Me.Cursor = Cursors.WaitCursor

                ' Shows the form before the setup below, so the window and the wait cursor are
                ' visible while it runs.
                Show()

                Try

                    ' Creates the selection helper before CreateImageColumn. Its order relative to
                    ' the column styling is kept from the code as written.
                    CheckMarkSelection = New GridCheckMarksSelection(GridView1)
                    CreateImageColumn()

                    ' The month name is taken from a Spanish culture so that GetMesNumber, which
                    ' knows only Spanish and English names, matches it under any regional setting.
                    YearBarEditItem.EditValue = Now.Year
                    MonthBarEditItem.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)


                Catch ex As Exception
                    ' A setup failure is written to the Windows Application event log under the
                    ' assembly name and also shown to the user. The Finally block still restores
                    ' the cursor and re-enables events, so the form stays usable.
                    CLS_EventLog.WriteToEventLog(String.Format("xFEC660010_Activated: {0}", ex.Message), My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the year and month from the bar editors, then loads and binds the matching issued
    ''' receipts.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                Dim odtComprobantes As New CLS_ComprobanteBAL
                ' CInt throws on a year that is not numeric. The outer Catch then reports it with
                ' the handler name.
                Dim Year As Integer = CInt(YearBarEditItem.EditValue)
                ' The month editor holds a name, not a number. For example, "Marzo" is lowercased
                ' to "marzo" and maps to 3. An unrecognised name gives 0 and is rejected below.
                Dim Month As Integer = GetMesNumber(MonthBarEditItem.EditValue.ToString())

                If Year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Exit Sub inside the Try still runs the Finally block, so bEnableEvents and
                    ' the cursor are restored even when validation fails.
                    Exit Sub
                End If

                If Month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                Dim vTable As DataTable

                vTable = odtComprobantes.GetComprobantesEmitidosTable(Year, Month)

                ' Sorts through a DataView rather than the table itself, so rows appear by series
                ' and then by folio number. The grid binds to the view, so GetFocusedRow and
                ' GetSelectedRow in other handlers return DataRowView objects, which the TryCast
                ' calls rely on.
                Dim vDataView As DataView = New DataView(vTable)
                vDataView.Sort = "FolioSeries,FolioNumber"

                GridControl1.DataSource = vDataView
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the focused row, not the check marks, to choose the receipt to preview.
    ''' </summary>
    Private Sub ViewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If GridView1.RowCount > 0 Then
                    If GridView1.GetFocusedRow IsNot Nothing Then
                        ' The key triple num_doc, BookId and FolioSeries is copied into an
                        ' otherwise empty CLS_ComprobanteInfo. GetComprobante then returns the
                        ' fully loaded receipt, which replaces the key-only object. Every handler
                        ' below uses this same lookup pattern.
                        Dim Id As Integer = TryCast(GridView1.GetFocusedRow, DataRowView).Item("num_doc")
                        Dim BookId As Integer = TryCast(GridView1.GetFocusedRow, DataRowView).Item("BookId")
                        Dim Serie As String = TryCast(GridView1.GetFocusedRow, DataRowView).Item("FolioSeries").ToString

                        Dim odtComprobante As New CLS_ComprobanteBAL
                        Dim oComprobante As New CLS_ComprobanteInfo

                        oComprobante.Id = Id
                        oComprobante.ComprobanteBookId = BookId
                        oComprobante.FolioSeries = Serie
                        oComprobante = odtComprobante.GetComprobante(oComprobante)

                        ' Passes the loaded receipt to the preview selector with 0 as its second
                        ' argument.
                        CLS_FacturaPreview.ShowPreviewSelector(oComprobante, 0)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Colours cancelled receipts. The row background is drawn from Salmon toward SeaShell whenever
    ''' the isCancelled cell converts to True.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        ' Skips negative row handles, which DevExpress uses for group rows and other non-data rows
        ' that have no isCancelled value to read.
        If e.RowHandle >= 0 Then


            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub ExportExcelBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Exportando a Excel. Espere un momento por favor...")
                ' Exports what GridControl1 currently shows, so the sort, filters and visible
                ' columns in the grid carry into the file.
                Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then calls ResignComprobante on each check-marked receipt and shows
    ''' progress as it goes.
    ''' </summary>
    Private Sub ResignBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ResignBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If CheckMarkSelection IsNot Nothing AndAlso CheckMarkSelection.SelectedCount > 0 Then
                    If MessageBox.Show(String.Format("¿Desea resellar las [{0}] factura(s) seleccionada(s)?", CheckMarkSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        ' The progress maximum equals the number of checked rows, and PerformStep
                        ' runs once per row, so the bar fills exactly when the loop ends.
                        XtraProgressControl1.MaxValue = CheckMarkSelection.SelectedCount
                        ' DoEvents lets the progress control paint before the loop starts. The
                        ' cleared bEnableEvents flag makes the guarded handlers ignore clicks that
                        ' arrive during these pumps.
                        Application.DoEvents()

                        Dim hasErrors As Boolean
                        ' Rows are read by selection index, from 0 to SelectedCount minus 1. For
                        ' example, three checked rows give indexes 0, 1 and 2.
                        For i As Integer = 0 To CheckMarkSelection.SelectedCount - 1
                            Dim Id As Integer = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("num_doc")
                            Dim BookId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("BookId")
                            Dim Serie As String = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("FolioSeries").ToString
                            Dim odtComprobante As New CLS_ComprobanteBAL
                            Dim oComprobante As New CLS_ComprobanteInfo

                            oComprobante.Id = Id
                            oComprobante.ComprobanteBookId = BookId
                            oComprobante.FolioSeries = Serie
                            ' This lookup is outside the inner Try. An exception here ends the
                            ' whole loop and goes to the outer Catch, instead of being counted as
                            ' one failed row.
                            oComprobante = odtComprobante.GetComprobante(oComprobante)
                            Try
                                ' A failure on one receipt is shown and recorded in hasErrors, and
                                ' the loop moves on to the next row. One error never stops the
                                ' rest of the batch.
                                odtComprobante.ResignComprobante(oComprobante)
                            Catch ex As Exception
                                hasErrors = True
                                MessageBox.Show(ex.Message)
                            End Try

                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        Next
                        XtraProgressControl1.Visible = False
                        ' hasErrors starts as False, so the success message appears only when no
                        ' ResignComprobante call threw.
                        If Not hasErrors Then
                            MessageBox.Show("Proceso de resellar terminado correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Proceso de resellado terminado pero hubo algunos errores, favor de verificar.")
                        End If

                    End If

                Else
                    MessageBox.Show("Debe seleccionar las facturas que desea resellar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ResignBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the XML viewer for the first check-marked receipt only. Any other checked rows are
    ''' ignored.
    ''' </summary>
    Private Sub XMLViewerBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarLargeButtonItem.ItemClick
        Try
            ''Clic desde el menu
            If CheckMarkSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Sub
            End If

            If CheckMarkSelection.SelectedCount > 0 Then
                Dim Id As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("num_doc")
                Dim BookId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("BookId")
                Dim Serie As String = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString
                Dim odtComprobante As New CLS_ComprobanteBAL
                Dim oComprobante As New CLS_ComprobanteInfo

                oComprobante.Id = Id
                oComprobante.ComprobanteBookId = BookId
                oComprobante.FolioSeries = Serie
                oComprobante = odtComprobante.GetComprobante(oComprobante)

                ' The loaded receipt is passed to the viewer form, which opens modally with this
                ' form as its owner.
                Dim xview As New xFEC750010(oComprobante)
                xview.ShowDialog(Me)

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            ' Clears the check marks after every attempt, whether it succeeded or not, so the next
            ' action starts with an empty selection.
            CheckMarkSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the operation linked to the first checked receipt from the XML stored on that
    ''' receipt, then saves the operation. The values from the XML replace the operation's folio,
    ''' payment, currency, addresses, tax and detail fields.
    ''' </summary>
    Private Sub ReconstruirBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReconstruirBarLargeButtonItem.ItemClick
        Try
            If CheckMarkSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Sub
            End If

            If CheckMarkSelection.SelectedCount > 0 Then
                Dim Id As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("num_doc")
                Dim BookId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("BookId")
                ' OperationBookId and OperationId come from the grid row, not from the loaded
                ' receipt. Together with the series, they locate the operation to overwrite.
                Dim OperationBookId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("OperationBookId")
                Dim OperationId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("OperationId")
                Dim Serie As String = TryCast(CheckMarkSelection.GetSelectedRow(0), DataRowView).Item("FolioSeries").ToString
                Dim odtComprobante As New CLS_ComprobanteBAL
                Dim oComprobante As New CLS_ComprobanteInfo

                oComprobante.Id = Id
                oComprobante.ComprobanteBookId = BookId
                oComprobante.FolioSeries = Serie
                oComprobante = odtComprobante.GetComprobante(oComprobante)

                Dim odtOperacion As New CLS_OperacionBAL
                Dim oOperacion As New CLS_OperacionInfo
                Dim oSerie As New CLS_SerieInfo

                oSerie = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                oOperacion = odtOperacion.GetOperacionByComprobante(oSerie, OperationBookId, OperationId)

                ' Declared As Object, so LoadXml, Save and the later attribute read are late-bound
                ' calls on the XmlDocument.
                Dim xmlDoc As Object = New System.Xml.XmlDocument
                ' The file name joins the series and the folio number. For example, series "A"
                ' with folio 123 gives A123.xml in the configured temp directory.
                Dim xmlPath As String = Path.Combine(gSystemConfig.TempDirectory, oComprobante.FolioSeries & oComprobante.FolioNumber & ".xml")

                xmlDoc.LoadXml(oComprobante.CFDXML.Trim)
                ' The XML must be written to disk before LoadComprobante runs, because that call
                ' reads it from xmlPath and not from xmlDoc.
                xmlDoc.Save(Path.Combine(gSystemConfig.TempDirectory, oComprobante.FolioSeries & oComprobante.FolioNumber & ".xml"))

                Dim importCFDBusiness = New BusinessLayer.Interfaces.CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, gSystemConfig.TempDirectory)


                Dim cfdHandler = New CFDLib.Bussines.FacturaHandler
                ' The document's version attribute decides how LoadComprobante parses the file
                ' and, below, where the exchange rate comes from.
                Dim docVersion As String = cfdHandler.GetDocumentAttribute(xmlDoc, "version")

                '//-- Llenando objeto ComprobanteInfo
                Dim cfdi = importCFDBusiness.LoadComprobante(xmlPath, docVersion)

                ' CFD -> Direction -> Enviado...
                Dim CfdDirection As Object
                CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas

                ' CFD -> Folio -> Folio... 
                oOperacion.FolioNumber = cfdi.folio
                ' A missing serie attribute becomes an empty string, so the series lookup later
                ' receives text rather than Nothing.
                oOperacion.FolioSerie = IIf(cfdi.serie Is Nothing, "", cfdi.serie)

                oOperacion.FechaFactura = cfdi.fecha

                'CFD -> Forma de pago
                oOperacion.FormaPago = cfdi.formaDePago
                'CFD -> Condiciones de pago
                oOperacion.CondicionesPago = cfdi.condicionesDePago
                'CFD -> Metodo de pago
                oOperacion.MetodoPago = cfdi.metodoDePago
                'CFD -> Motivo de descuentos
                oOperacion.MotivoDescuento = cfdi.motivoDescuento

                ' For versions 2.2, 3.0 and 3.2, currency and exchange rate are read from the XML.
                ' Each one is kept from the loaded operation when its attribute is absent.
                If docVersion = "2.2" OrElse docVersion = "3.0" OrElse docVersion = "3.2" Then
                    'CFD -> Moneda
                    If cfdi.moneda IsNot Nothing Then
                        oOperacion.Moneda = cfdi.moneda
                    End If
                    'CFD -> Tipo de cambio
                    If cfdi.TipoCambio IsNot Nothing Then
                        ' For other versions the exchange rate is the stored receipt total divided
                        ' by the XML total. For example, 1000 over 50 gives 20. A zero XML total
                        ' is skipped, which avoids the division.
                        oOperacion.Paridad = cfdi.TipoCambio
                    End If
                Else
                    'Tipo Cambio
                    If cfdi.total <> 0 Then
                        'CFD -> Tipo de cambio
                        oOperacion.Paridad = (oComprobante.Total / cfdi.total)
                    End If
                End If

                ' Falls back to a rate of 1 so the multiplications below keep the XML amounts
                ' unchanged instead of zeroing them.
                If oOperacion.Paridad = 0 Then oOperacion.Paridad = 1

                ' CFD -> Sucursal Expedicion...

                Dim oSurcursal As New CLS_SurcursalInfo

                ' The issuing branch address is copied field by field from the issuer's ExpedidoEn
                ' element onto the operation's branch.
                oOperacion.Sucursal.Calle = cfdi.Emisor.ExpedidoEn.calle
                oOperacion.Sucursal.CodigoPostal = cfdi.Emisor.ExpedidoEn.codigoPostal
                oOperacion.Sucursal.Colonia = cfdi.Emisor.ExpedidoEn.colonia
                oOperacion.Sucursal.Estado = cfdi.Emisor.ExpedidoEn.estado
                oOperacion.Sucursal.Localidad = cfdi.Emisor.ExpedidoEn.localidad
                oOperacion.Sucursal.Municipio = cfdi.Emisor.ExpedidoEn.municipio
                oOperacion.Sucursal.NoExterior = cfdi.Emisor.ExpedidoEn.noExterior
                oOperacion.Sucursal.NoInterior = cfdi.Emisor.ExpedidoEn.noInterior
                oOperacion.Sucursal.Pais = cfdi.Emisor.ExpedidoEn.pais
                oOperacion.Sucursal.Referencia = cfdi.Emisor.ExpedidoEn.referencia


                ' The receiver's single XML name fills both the trade name and the legal name.
                oOperacion.Receptor.Rfc = cfdi.Receptor.rfc
                oOperacion.Receptor.NombreComercial = cfdi.Receptor.nombre
                oOperacion.Receptor.RazonSocial = cfdi.Receptor.nombre

                oOperacion.Receptor.DomicilioFical.Calle = cfdi.Receptor.Domicilio.calle
                oOperacion.Receptor.DomicilioFical.noExterior = cfdi.Receptor.Domicilio.noExterior
                oOperacion.Receptor.DomicilioFical.noInterior = cfdi.Receptor.Domicilio.noInterior
                oOperacion.Receptor.DomicilioFical.Referencia = cfdi.Receptor.Domicilio.referencia
                oOperacion.Receptor.DomicilioFical.Colonia = cfdi.Receptor.Domicilio.colonia
                oOperacion.Receptor.DomicilioFical.Localidad = cfdi.Receptor.Domicilio.localidad
                oOperacion.Receptor.DomicilioFical.Municipio = cfdi.Receptor.Domicilio.municipio
                oOperacion.Receptor.DomicilioFical.Estado = cfdi.Receptor.Domicilio.estado
                oOperacion.Receptor.DomicilioFical.Pais = cfdi.Receptor.Domicilio.pais
                oOperacion.Receptor.DomicilioFical.CodigoPostal = cfdi.Receptor.Domicilio.codigoPostal

                ' CFD -> Subtotal
                oOperacion.Subtotal = cfdi.subTotal * oOperacion.Paridad
                'CFD -> Descuento
                oOperacion.DescuentoImporte = cfdi.descuento * oOperacion.Paridad

                ' CFD -> Retenciones
                If cfdi.Impuestos IsNot Nothing Then
                    If cfdi.Impuestos.Retenciones IsNot Nothing Then
                        If cfdi.Impuestos.Retenciones.Count > 0 Then
                            ' A retention with tax code 0 is added to retained ISR; every other
                            ' code is added to retained IVA. Both totals start from 0.
                            oOperacion.IsrRetenido = 0
                            oOperacion.IvaRetenido = 0
                            ' Each retention amount is also scaled by the rate. For example, a
                            ' retention of 10 at rate 20 adds 200 to its total.
                            For Each x In cfdi.Impuestos.Retenciones
                                If CInt(x.impuesto) = 0 Then
                                    oOperacion.IsrRetenido += x.importe * oOperacion.Paridad
                                Else
                                    oOperacion.IvaRetenido += x.importe * oOperacion.Paridad
                                End If
                            Next
                        End If
                    End If
                End If

                If cfdi.Impuestos IsNot Nothing Then
                    If cfdi.Impuestos.Traslados IsNot Nothing Then
                        If cfdi.Impuestos.Traslados.Count > 0 Then
                            ' Only the first transferred tax entry sets the IVA rate and amount.
                            ' Any further entries in Traslados are not read.
                            oOperacion.TasaIva = cfdi.Impuestos.Traslados.Item(0).tasa
                            oOperacion.TotalIva = cfdi.Impuestos.Traslados.Item(0).importe * oOperacion.Paridad
                        End If
                    End If
                End If

                oOperacion.TotalImporte = cfdi.total * oOperacion.Paridad


                ' Clears the loaded detail lines first, so the XML concepts replace them rather
                ' than being added after them.
                oOperacion.Detalle.Clear()

                If cfdi.Conceptos IsNot Nothing AndAlso cfdi.Conceptos.Count > 0 Then
                    For Each oDetalle In cfdi.Conceptos

                        Dim xDetalle As New CLS_OperacionDetalleInfo

                        xDetalle.Cantidad = oDetalle.cantidad
                        xDetalle.Descripcion = oDetalle.descripcion
                        xDetalle.Importe = oDetalle.importe * oOperacion.Paridad
                        xDetalle.Codigo = oDetalle.noIdentificacion
                        xDetalle.Unidades = oDetalle.unidad
                        ' The unit value and the line amount are scaled by the rate. The quantity,
                        ' description, code and unit are copied as they are.
                        xDetalle.ValorUnitario = oDetalle.valorUnitario * oOperacion.Paridad
                        oOperacion.Detalle.Add(xDetalle)

                    Next

                End If

                Dim odtTipoComprobante As New CLS_TipoComprobanteBAL
                Dim oTipoComprobante As CLS_TipoComprobanteInfo = Nothing

                ' CfdDirection is set to FacturasEmitidas above, so the type is looked up by key:
                ' "F" for an invoice and "CR" for a credit note. Any other type code leaves
                ' oTipoComprobante as Nothing.
                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                    Select Case CInt(cfdi.tipoDeComprobante)
                        Case cfd4.ResourceFile.Items.tdeFactura
                            oTipoComprobante = odtTipoComprobante.GetTipoComprobanteByClave("F")
                        Case cfd4.ResourceFile.Items.tdeNotasDeCredito
                            oTipoComprobante = odtTipoComprobante.GetTipoComprobanteByClave("CR")
                    End Select
                Else
                    oTipoComprobante = New CLS_TipoComprobanteInfo
                    oTipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas

                    Dim lstTipoComp As List(Of CLS_TipoComprobanteInfo) = odtTipoComprobante.FindBy(oTipoComprobante)

                    If lstTipoComp IsNot Nothing AndAlso lstTipoComp.Count > 0 Then
                        oTipoComprobante = lstTipoComp.Item(0)
                    Else
                        Throw New Exception("No es posible importar la factura debido a que no existe el tipo de documento para recepción de facturas.")
                    End If
                End If

                oOperacion.TipoComprobante = oTipoComprobante

                Dim odtSerie As New CLS_SerieBAL

                ' For issued receipts the series to look up is the folio series read from the XML.
                ' An unknown series throws the message below, which the Catch then shows.
                Dim strSerieFolio As String = IIf(CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, oOperacion.FolioSerie, "Recibidas")
                oOperacion.Serie = odtSerie.GetSeriesBySerie(strSerieFolio)
                If oOperacion.Serie IsNot Nothing Then
                    ' The operation's book comes from the series that was found, and IsGenerated
                    ' is set before the DAO writes the rebuilt operation.
                    oOperacion.BookId = oOperacion.Serie.BookId
                    oOperacion.IsGenerated = True

                    Dim odtOperacionBAL As New CLS_OperacionBAL
                    Dim odtOperacionDAO As New CLS_OperacionDAO
                    odtOperacionDAO.Update(oOperacion.Serie, oOperacion)
                Else

                    Throw New Exception(String.Format("No se encuentra registrada la serie {0} en este proyecto", strSerieFolio))
                End If
                ' Clears the local reference once the update has been written. The confirmation
                ' appears only when every step above has succeeded.
                oOperacion = Nothing
                MessageBox.Show("Prefactura actualizada.", "Información", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            CheckMarkSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Devuelve el número del mes
    ''' </summary>
    ''' <param name="MesName">Nombre del mes en Español o Inglés</param>
    ''' <returns>Número del mes</returns>
    ''' <remarks></remarks>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        ' Matching is case-insensitive through ToLower and accepts Spanish or English full names.
        ' Any other text, including an empty string, returns 0.
        Select Case MesName.ToLower
            Case "enero", "january"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo", "march"
                Return 3
            Case "abril", "april"
                Return 4
            Case "mayo", "may"
                Return 5
            Case "junio", "june"
                Return 6
            Case "julio", "july"
                Return 7
            Case "agosto", "august"
                Return 8
            Case "septiembre", "september"
                Return 9
            Case "octubre", "october"
                Return 10
            Case "noviembre", "november"
                Return 11
            Case "diciembre", "december"
                Return 12
            Case Else
                Return 0
        End Select
    End Function


    Private Sub CreateImageColumn()
        ' Adds a check editor to the grid's repository and attaches it to the isCancelled column,
        ' with the Deleted resource image set as the checked picture.
        Dim xdesign As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        xdesign.PictureChecked = My.Resources.Deleted
        xdesign.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        With GridView1.Columns("isCancelled")
            .ColumnEdit = xdesign
            .Caption = .Caption
        End With
    End Sub

    ''' <summary>
    ''' Loops over the checked receipts for the QR code pass with the same progress, confirmation
    ''' and error-counting pattern as the resign handler.
    ''' </summary>
    Private Sub QrCodeBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles QrCodeBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If CheckMarkSelection IsNot Nothing AndAlso CheckMarkSelection.SelectedCount > 0 Then
                    If MessageBox.Show(String.Format("¿Desea reconstruir el código de la(s) factura(s) seleccionada(s)?", CheckMarkSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = CheckMarkSelection.SelectedCount
                        Application.DoEvents()

                        Dim hasErrors As Boolean
                        For i As Integer = 0 To CheckMarkSelection.SelectedCount - 1
                            Dim Id As Integer = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("num_doc")
                            Dim BookId As Integer = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("BookId")
                            Dim Serie As String = TryCast(CheckMarkSelection.GetSelectedRow(i), DataRowView).Item("FolioSeries").ToString
                            Dim odtComprobante As New CLS_ComprobanteBAL
                            Dim oComprobante As New CLS_ComprobanteInfo
                            oComprobante.Id = Id
                            oComprobante.ComprobanteBookId = BookId
                            oComprobante.FolioSeries = Serie
                            oComprobante = odtComprobante.GetComprobante(oComprobante)
                            Dim oSerie As CLS_SerieInfo
                            ' Unlike the other handlers, the series is looked up from the loaded
                            ' receipt's series and folio number. The operation is then read by the
                            ' receipt's OperationId.
                            oSerie = New CLS_SerieBAL().GetSeriesBySerieFolio(oComprobante.FolioSeries, oComprobante.FolioNumber)

                            Dim odtOperacionBAL As CLS_OperacionBAL = New CLS_OperacionBAL

                            Dim oOperacion As CLS_OperacionInfo = odtOperacionBAL.GetOperacion(oSerie, oComprobante.OperationId)

                            Try
                                Dim odtQrCodeDAO As New DataLayer.CLS_QRCodeDAO
                                ' The book id is held as a string and converted back when it is
                                ' reassigned to the receipt below.
                                Dim ComprobanteBookId As String = CType(oComprobante.ComprobanteBookId, String)

                                If oComprobante IsNot Nothing AndAlso oComprobante.OperationId > 0 Then
                                    ' Only versions 3.0 and 3.2 with a positive OperationId reach
                                    ' the QR code branch. Any other version shows a separate
                                    ' message for each such row.
                                    If oComprobante.Version = "3.0" Or oComprobante.Version = "3.2" Then
                                        Dim QrCodeBAL = New CLS_QRCodeBAL
                                        'NOTE: Set BookId
                                        oComprobante.ComprobanteBookId = CType(ComprobanteBookId, Integer)

                                    Else
                                        MessageBox.Show("QR Code no aplica en un CFD.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If

                            Catch ex As Exception
                                hasErrors = True
                                MessageBox.Show(ex.Message)
                            End Try

                            ' The progress steps once per row whether or not that row threw, so
                            ' the bar still reaches its maximum.
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        Next
                        XtraProgressControl1.Visible = False
                        If Not hasErrors Then
                            MessageBox.Show("Proceso terminado correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Proceso de reconstrucción QR Code terminado pero hubo algunos errores, favor de verificar.")
                        End If

                    End If

                Else
                    MessageBox.Show("Debe seleccionar las facturas que desea regenerar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("QrCodeBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
