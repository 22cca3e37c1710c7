' Part of a form that lists pending pre-invoices in a grid and runs actions on the rows the user
' check-marks. VerifyExtraColumnsOfOperation builds the Campos projection and matching grid
' columns from configuration. InitData passes Campos to the pending-operations query and stores
' the result in dtOperationTable, and LoadGridDataSource filters that table into the grid. The
' toolbar handlers read the check-mark selection, which holds DataRowView rows of that view, and
' pass it or its first row's num_doc and serie to business-layer calls or dialogs. Long-running
' handlers share the bEnableEvents flag so that a second click is ignored while one is running.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.AssemblyStructures
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_CartaPorte
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataEntities.DataContracts.BusinessLayer.CFDI_WS
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.Complemento.CLS_CartaPorte
Imports System.Math
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Catalogos
Imports System.ServiceModel
Imports System.Web.Services
Imports LORVAVEX.MINETRA.WinForms.Common
Partial Public Class xFEC500110
    Inherits eBookGeneralRibbonForm

#Region "Methods"

    ''' <summary>
    ''' Refreshes everything the form shows from the data layer. Any exception in these steps is
    ''' shown in a message box and stops the rest of the refresh, including the grid reload.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim tiposcomprob As List(Of CLS_TipoComprobanteInfo) = New CLS_TipoComprobanteBAL().GetTiposComprobante()

            ' Items are cleared and refilled on every InitData call, including the one after a
            ' note is saved.
            With cmbOperacionType.Properties.Items
                .BeginUpdate()
                .Clear()
                For Each tipo As CLS_TipoComprobanteInfo In tiposcomprob
                    .Add(tipo.Descripcion)
                Next
                .EndUpdate()
            End With

            ' serieBALObj is kept because the warning loop below calls GetSerie on it for each
            ' series.
            Dim serieBALObj As CLS_SerieBAL = New CLS_SerieBAL()
            Dim seriesCompr As List(Of CLS_SerieInfo) = serieBALObj.GetSeriesComprobantes()

            ' Notificación de proximidad de inicio de reinicio de folios para series de facturas
            If IsNothing(gGeneralConfig) Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            ' The folio warning runs only for CFD versions other than CFDI33 and CFDI40.
            If gGeneralConfig.CFDVersion <> eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> eCFDVersion.CFDI40 Then
                For Each serieComprob As CLS_SerieInfo In seriesCompr
                    Dim serieRef As CLS_SerieInfo = serieBALObj.GetSerie(serieComprob.Id)
                    ' This works out to 90% of LastFolio, converted to Int32. For example,
                    ' LastFolio 1000 gives 1000 - 100 = 900.
                    Dim monitoreo As Int32 = serieRef.LastFolio * 0.1 * -1 + serieRef.LastFolio
                    ' The warning fires only when the last folio used (NextFolio - 1) equals that
                    ' mark exactly. For example, NextFolio 901 with LastFolio 1000 reports 100
                    ' folios left, while NextFolio 902 shows nothing.
                    If (monitoreo = serieRef.NextFolio - 1) Then
                        MessageBox.Show($"La serie {serieRef.Serie.ToString.Trim} está a {serieRef.LastFolio - monitoreo} folios de terminar.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Next
            End If

            Dim eBookOperationBALComplemento As New CLS_OperacionBAL
            ' Campos is built by VerifyExtraColumnsOfOperation, so the configured extra columns
            ' reach this table only if that method has already run. The grid columns it adds are
            ' bound to these aliases.
            dtOperationTable = eBookOperationBALComplemento.GetOperacionesPendientesTable(Campos, Nothing)


            ' The payment-reception helper is handed this form's status bar item and splash
            ' manager, so its progress appears on this form.
            RecepcionDePagos = New CLS_RecepcionPagos With {.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem, .SplashScreenManager1 = Me.SplashScreenManager1}


            LoadGridDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a filtered view of dtOperationTable without querying the database again,
    ''' so it only shows what InitData last loaded.
    ''' </summary>
    Private Sub LoadGridDataSource()
        Try
            ' The grid is detached first and DoEvents lets it repaint empty before the new view is
            ' attached.
            GridControl1.DataSource = Nothing
            Application.DoEvents()

            Dim dtMovImp As New DataView(dtOperationTable)
            ' Rows whose isGenerated is null count as not generated. ViewSeries is inserted into
            ' the IN clause as it stands, so it must already be a quoted, comma-separated list.
            ' For example, 'A','B' gives "... and Serie in ('A','B')". An empty ViewSeries leaves
            ' the series condition out.
            dtMovImp.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(ViewSeries <> "", $" and Serie in ({ViewSeries})", "")

            GridControl1.DataSource = dtMovImp
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show($"LoadGridDataSource: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Places the progress control in the middle of the client area. Each "/" yields a Double,
    ''' which VB rounds when it is assigned to the integer Top and Left properties.
    ''' </summary>
    Private Sub CenterControls()
        XtraProgressControl1.Top = ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub
    ''' <summary>
    ''' Reads the FieldsOperation setting in the form "expression&amp;alias|expression&amp;alias".
    ''' For each entry, it appends "expression as alias" to Campos and adds a currency-formatted
    ''' grid column named after the alias.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try

            Dim objConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            FieldOperation = objConfig.FieldsOperation

            If FieldOperation <> "" Then
                Dim _Fields As String() = FieldOperation.Split("|")
                For counter As Integer = 0 To _Fields.Count - 1
                    Dim columnGrid As New GridColumn
                    ' An entry without "&" makes field(1) throw. The Catch then reports it and drops
                    ' that entry and every entry after it. Columns added before it stay in the grid.
                    Dim field As String() = _Fields(counter).Split("&")
                    ' Campos is appended to, never reset here, so each call adds to whatever it
                    ' already holds. For example, "Total&Importe|IVA&Impuesto" starting from an
                    ' empty Campos gives "Total as Importe,IVA as Impuesto".
                    Campos &= $"{IIf(Campos = "", "", ",")}{field(0)} as {field(1)}"
                    columnGrid.FieldName = field(1)
                    columnGrid.Caption = field(1)
                    ' Both the footer summary and the cell text use the two-decimal currency
                    ' format, so the configured fields are expected to be numeric.
                    columnGrid.SummaryItem.DisplayFormat = "{0:c2}"
                    columnGrid.DisplayFormat.FormatString = "{0:c2}"
                    columnGrid.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(columnGrid)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show($"VerifyExtraColumnsOfOperation: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the foreign-trade complement catalogs. It registers book structures under the
    ''' Facturak parent, loads data into four catalog books, and then attaches catalog helps to the
    ''' address fields of the company, branch and client books.
    ''' </summary>
    Private Sub CCE()
        Dim objCFGUtils As New cceUtils
        Dim _bookParent As String = "Facturak"
        Dim bookCfgStructure As New List(Of CLS_BookStructure)

        Dim objcceIngresos As New BusinessLayer.AssemblyStructures.CLS_eFacturacion
        Dim objCCE As New CLS_ComercioExteriorBAL
        Dim objMercancia As New CLS_MercanciaBAL
        Dim objDescripcion As New CLS_DescripcionEspecificaBAL
        Dim objCCECodigosPostales As New cceCodigosPostales
        Dim objCCEColonias As New cceColonias
        Dim objCCEEstado As New cceEstado
        Dim objCCECFraccionArancelaria As New cceFraccionArancelaria
        Dim objCCEIncoterm As New cceIncoterm
        Dim objCCELocalidades As New cceLocalidades
        Dim objCCEMoneda As New cceMoneda
        Dim objCCEMunicipio As New cceMunicipio
        Dim objCCEPais As New ccePais
        Dim objCCEUnidadMedida As New cceUnidadMedida
        Dim filtro As String() = {"eFact_CompanyInfo", "eFact_Sucursales"}

        ' The wait form is shown before the Try, and the Finally closes it even if any step fails.
        ' The exception itself still reaches the caller.
        SplashScreenManager.ShowForm(Me, GetType(WaitForm1), True, True, False)
        Try
        SplashScreenManager.Default.SetWaitFormDescription("Creando Books para Complemento Comercio Exterior")
        bookCfgStructure.Add(objCCE.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objMercancia.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objDescripcion.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objCCECodigosPostales.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objCCEMoneda.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objCCEPais.GetBookStructure(_bookParent))
        bookCfgStructure.Add(objCCEUnidadMedida.GetBookStructure(_bookParent))

        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Codigo Postal")
        ' FillHelpBook is called only for postal code, currency, country and unit of measure. The
        ' other catalogs below are used only through GetorCreateHelp.
        objCCECodigosPostales.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Moneda")
        objCCEMoneda.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Pais")
        objCCEPais.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Unidad Medida")
        objCCEUnidadMedida.FillHelpBook()

        SplashScreenManager.Default.SetWaitFormDescription("Creando ayuda")
        ' The same six address fields get helps in both the company-info and branch books. For the
        ' client book, only Pais is linked.
        For Each _book As String In filtro
            objCFGUtils.VerifyHelpInField(_book, "Pais", objCCEPais.GetorCreateHelp)
            objCFGUtils.VerifyHelpInField(_book, "Estado", objCCEEstado.GetorCreateHelp)
            objCFGUtils.VerifyHelpInField(_book, "Municipio", objCCEMunicipio.GetorCreateHelp)
            objCFGUtils.VerifyHelpInField(_book, "Colonia", objCCEColonias.GetorCreateHelp)
            objCFGUtils.VerifyHelpInField(_book, "Localidad", objCCELocalidades.GetorCreateHelp)
            objCFGUtils.VerifyHelpInField(_book, "CodigoPostal", objCCECodigosPostales.GetorCreateHelp)
        Next
        objCFGUtils.VerifyHelpInField("eClient", "Pais", objCCEPais.GetorCreateHelp)

        objCCE.ChangeHelpMoneda()

        Finally
            SplashScreenManager.CloseForm()
        End Try
    End Sub


    ''' <summary>
    ''' Runs after an invoice is stamped. If any detail line's ClaveUnidad is marked recurrent, it
    ''' offers to register the invoice as a scheduled fixed invoice with a next date taken from the
    ''' periodicity the user picks.
    ''' </summary>
    Private Sub GenerarFacturaFija(ComprobanteInfo As CLS_ComprobanteInfo, m_OperacionInfo As CLS_OperacionInfo)
        Try
            Dim recurrente As Boolean = False

            Dim BALProducto As New CLS_ProductoBAL

            ' The loop stops at the first recurrent line, because one is enough to offer the fixed
            ' invoice.
            For Each detItem In m_OperacionInfo.Detalle
                If BALProducto.ValidarProductoRecurrente(detItem.ClaveUnidad) Then
                    recurrente = True
                    Exit For
                End If
            Next

            If recurrente Then
                If MessageBox.Show("El comprobante timbrado tiene productos recurrentes, ¿generar la pre-factura fija correspondiente?.", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Const REPORTQUESTION_PERIODICIDAD_ID As Integer = 1
                    Const FILTERPROMPT_HINT As String = "AYUDA-PeriodicidadFactFijas"

                    Dim questions As New List(Of CLS_ReportQuestionInfo)
                    ' The single required numeric question uses the periodicity help catalog found
                    ' by name, so the dialog offers its values as choices.
                    Dim question As New CLS_ReportQuestionInfo With {
                        .CompareOperator = "=",
                        .FilterPrompt = "Periodicidad",
                        .FieldType = "NUMERO",
                        .FilterName = "@Periodicidad",
                        .Obligatorio = True,
                        .HelpId = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP).GetHelpId(FILTERPROMPT_HINT),
                        .Id = REPORTQUESTION_PERIODICIDAD_ID
                        }
                    questions.Add(question)
                    Dim xProgUI As New xEBR230013 With {.Text = "Ingresar los datos solicitados"}
                    xProgUI.ReportQuestions = questions
                    ' If this dialog is cancelled, the "no generada" message is shown. Answering
                    ' No to the earlier question shows nothing.
                    If xProgUI.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                        Dim answers As Hashtable = xProgUI.GetAnswers
                        Dim Periodicidad As String = (answers.Item("@PERIODICIDAD"))
                        ' The next date starts from the current local time. Any value not listed
                        ' below leaves it unchanged.
                        Dim fechaProxima As DateTime = Now
                        Select Case Periodicidad
                            Case Is = "0"
                                'Mensual
                                fechaProxima = fechaProxima.AddMonths(1)
                            Case Is = "1"
                                'Anual
                                fechaProxima = fechaProxima.AddYears(1)
                            Case Is = "2"
                                'Extraordinaria
                                fechaProxima = Nothing
                            Case Is = "3"
                                'Trimestral
                                fechaProxima = fechaProxima.AddMonths(3)
                            Case Is = "4"
                                'Semestral
                                fechaProxima = fechaProxima.AddMonths(6)
                        End Select

                        ' The periodicity code is sent as its raw string, along with the computed
                        ' date.
                        Dim result As Boolean = New CLS_ComprobanteBAL().SendOperationToFacturasFijas(ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId, ComprobanteInfo.FolioSeries, fechaProxima, Periodicidad)
                        If result Then
                            MessageBox.Show("Factura fija generada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("Factura fija no generada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and rethrown, so the caller must handle
            ' it. The original stack trace is not kept.
            Throw New Exception($"GenerarFacturaFija: {ex.Message}")
        End Try
    End Sub


    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ' bEnableEvents acts as a reentrancy guard. A click while another guarded action runs is
        ' ignored, and the Finally always sets the flag back.
        If bEnableEvents = False Then Return

        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ' The confirmation gives the number of check-marked rows, which are the ones
            ' SendPreFacToFacturasFijas receives.
            If MessageBox.Show($"¿Confirma que desea agendar {TempGridCheckMarksSelection.SelectedCount} factura(s) seleccionada(s)?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                SetProgramMessage("Calendarizando factura seleccionada...")
                ' Success is reported only when the call returns True. A False result closes
                ' silently.
                Dim result As Boolean = InvoiceFunctions.SendPreFacToFacturasFijas(TempGridCheckMarksSelection)
                If result Then
                    MessageBox.Show("Factura agendada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"AgendarBarButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills cancelled documents with a salmon-to-seashell background.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        'Pinta el color de la celda de acuerdo a si el documento ya esta cancelado.
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView
        view = sender
        ' Negative row handles are skipped, because they are not data rows and have no isCancelled
        ' value to read.
        If e.RowHandle >= 0 Then
            Dim CurrentRow As Boolean = CBool(view.GetRowCellValue(e.RowHandle, view.Columns("isCancelled")))
            If CurrentRow Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ''' <summary>
    ''' The complement works on exactly one pre-invoice. Selecting more than one clears the whole
    ''' selection, so the user must mark the row again.
    ''' </summary>
    Private Sub PagoTerceroBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagoTerceroBarButtonItem.ItemClick

        If TempGridCheckMarksSelection.SelectedCount = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
            MessageBox.Show($"Se ha seleccionado más de una Pre-Factura para agregar el complemento,{vbCrLf}Debe seleccionar únicamente una pre-factura para agregar el complemento.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TempGridCheckMarksSelection.ClearSelection()
            Return
        End If

        ' The cast to DataRowView relies on the grid being bound to the DataView set in
        ' LoadGridDataSource.
        Dim intNumDoc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
        Dim strSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

        ' The Using block disposes the modal dialog when it closes, whatever its result.
        Using xFEDUI As New xFED100010
            xFEDUI.OperationID = intNumDoc
            xFEDUI.SerieName = strSerie
            xFEDUI.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Same single-selection rule as the third-party payment complement, but it opens the legend
    ''' complement dialog.
    ''' </summary>
    Private Sub LeyendaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles LeyendaBarButtonItem.ItemClick

        If TempGridCheckMarksSelection.SelectedCount = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
            MessageBox.Show($"Se ha seleccionado más de una Pre-Factura para agregar el complemento,{vbCrLf}Debe seleccionar únicamente una pre-factura para agregar el complemento.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TempGridCheckMarksSelection.ClearSelection()
            Return
        End If

        Dim intNumDoc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
        Dim strSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

        Using xFEDUI As New xFED140010
            xFEDUI.OperationID = intNumDoc
            xFEDUI.SerieName = strSerie
            xFEDUI.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Links the form's Pedido value to the one selected pre-invoice and then closes this form. Any
    ''' failure is shown, and the form then stays open.
    ''' </summary>
    Private Sub AdjuntarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AdjuntarBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para relacionar al pedido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show($"Se ha seleccionado más de una Pre-Factura para relacionar al pedido,{vbCrLf}Debe seleccionar únicamente una pre-factura.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            End If

            Dim intNumDoc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim strSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

            Dim eBookCLSBAL As New CLS_OperacionBAL
            eBookCLSBAL.UpdatePedidoPreFactura(intNumDoc, strSerie, Pedido)
            MessageBox.Show("Pedido correctamente relacionado a Prefactura", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show($"AdjuntarBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Only an empty selection is rejected. When several rows are checked, the note goes to the
    ''' first selected row.
    ''' </summary>
    Private Sub NotasFacturaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotasFacturaBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            SetProgramMessage("Ejecutando el formulario para agregar una nota...")
            Dim intNumDoc As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim strSerie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
            ' The series row and the operation are looked up only to find the operation's BookId,
            ' which gives the header table the note dialog writes against.
            Dim SerieItem As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(strSerie)
            Dim In_OperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(SerieItem, intNumDoc)
            Dim Catalogo As String = New CLS_MAESTRA().GetHeaderTableName(In_OperacionInfo.BookId)
            Dim xFormUI As New xEBN180021(Catalogo, intNumDoc)
            xFormUI.ShowDialog(Me)
            If xFormUI IsNot Nothing AndAlso xFormUI.DialogResult = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor

                ' Num_Doc is set again just before saving, so the note goes to this document
                ' whatever the dialog changed.
                xFormUI.Num_Doc = intNumDoc
                xFormUI.SaveNote()

            End If
            xFormUI.Dispose()

            ' The grid is reloaded whether or not a note was saved, which also refills the
            ' operation-type combo.
            InitData()
            Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show($"NotasFacturaBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same bEnableEvents guard as the scheduling action. The shared progress control
    ''' shows the progress of the send.
    ''' </summary>
    Private Sub EnviarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EnviarBarButtonItem.ItemClick
        If bEnableEvents = False Then Return

        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando enviar las pre-facturas seleccionadas...")
            ' Focus moves to the next control before the send starts.
            ProcessTabKey(True)
            InvoiceFunctions.SendPrefactEmail(TempGridCheckMarksSelection, XtraProgressControl1)
        Catch ex As Exception
            MessageBox.Show($"EnviarBarButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exports the PDFs of the checked pre-invoices under the same reentrancy guard. Failures are
    ''' only shown, and the status text, flag and cursor are reset in the Finally.
    ''' </summary>
    Private Sub ExportarPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarPDFBarButtonItem.ItemClick
        If bEnableEvents = False Then Return

        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando exportar el pdf de las pre-facturas seleccionadas...")
            InvoiceFunctions.ExportPDFPrefact(TempGridCheckMarksSelection, XtraProgressControl1)
        Catch ex As Exception
            MessageBox.Show($"BarLargeButtonItemExportarPDF_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region '"Methods"

End Class
