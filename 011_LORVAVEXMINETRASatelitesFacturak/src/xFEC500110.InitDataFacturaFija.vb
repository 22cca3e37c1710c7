' Sets up and drives a form that lists pending pre-invoice operations in a DevExpress grid and
' acts on the rows the user check-marks. VerifyExtraColumnsOfOperation adds configured extra
' fields to the shared Campos text and to the grid, InitData then loads the operation table with
' those fields, and LoadGridDataSource shows a filtered view of that table. Ribbon button handlers
' read the check-mark selection to schedule pre-invoices, open complement dialogs or link an order
' to one pre-invoice. CCE prepares the help books for the foreign-trade complement behind a wait
' form, and GenerarFacturaFija offers to register a stamped voucher that has recurring products as
' a fixed invoice.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak_CFDI
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Declaraciones"

#End Region

    ''' <summary>
    ''' Turns the permission list into button states by position: entries 0 to 4 drive New, Edit,
    ''' print preview, Addenda and CFD in that order. When no list comes back, the buttons keep
    ''' their designer state, and any error is only shown in a message box.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim permissionsbl As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = permissionsbl.GetUserPermissionsOverFacturak
            If FacturakPermissions IsNot Nothing Then
                ' The list must have at least five entries, since indices 0 to 4 are read without
                ' a count check.
                bbtnNuevo.Enabled = FacturakPermissions(0)
                bbtnEditar.Enabled = FacturakPermissions(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
                bbtnCFD.Enabled = FacturakPermissions(4)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Fills the voucher-type combo, may warn about series close to running out of folios, loads
    ''' the pending operations table and then binds it to the grid. Campos must already hold any
    ''' extra fields from VerifyExtraColumnsOfOperation, because it is passed to the query here.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim oCLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TiposComprobante As List(Of CLS_TipoComprobanteInfo) = oCLS_TipoComprobanteBAL.GetTiposComprobante
            Dim ComboItems As ComboBoxItemCollection = cmbOperacionType.Properties.Items
            ' BeginUpdate and EndUpdate bracket the refill so the combo redraws once instead of
            ' once per added description.
            ComboItems.BeginUpdate()
            ComboItems.Clear()
            For Each TipoComprobanteInfo As CLS_TipoComprobanteInfo In TiposComprobante
                ComboItems.Add(TipoComprobanteInfo.Descripcion)
            Next
            ComboItems.EndUpdate()

            Dim oCLS_SerieBAL As New BusinessLayer.CLS_SerieBAL
            Dim Series As List(Of CLS_SerieInfo) = oCLS_SerieBAL.GetSeriesComprobantes
            Dim oCLS_SerieInfo As CLS_SerieInfo

            ' The general configuration is loaded lazily here and kept in the shared
            ' gGeneralConfig for later use.
            If IsNothing(gGeneralConfig) Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

            ' The folio warning runs only when CFDVersion is neither 4 nor 5.
            If gGeneralConfig.CFDVersion <> 4 AndAlso Not gGeneralConfig.CFDVersion = 5 Then
                For Each oCLS_SerieInfo In Series
                    Dim SerieInfo As CLS_SerieInfo = oCLS_SerieBAL.GetSerie(oCLS_SerieInfo.Id)
                    ' The alert point is 90 percent of the last folio, stored as an Integer. With
                    ' LastFolio 100 this gives 100 - 10 = 90, so the message appears only when
                    ' NextFolio is exactly 91 and reports 10 folios left; any other NextFolio
                    ' gives no warning.
                    Dim percentAlert As Integer = SerieInfo.LastFolio - (SerieInfo.LastFolio * 0.1)
                    If percentAlert = (SerieInfo.NextFolio - 1) Then
                        MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", SerieInfo.Serie.ToString.Trim, SerieInfo.LastFolio - percentAlert), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Next
            End If

            Dim oCLS_OperacionBAL As New CLS_OperacionBAL
            ' The table is kept in dtOperationTable so LoadGridDataSource can rebuild filtered
            ' views from it without another query.
            dtOperationTable = oCLS_OperacionBAL.GetOperacionesPendientesTable(Campos, Nothing)

            ' The payment-reception helper gets the form's status bar item and splash manager so
            ' it can report progress on this form.
            RecepcionDePagos = New CLS_RecepcionPagos With {.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem, .SplashScreenManager1 = SplashScreenManager1}

            LoadGridDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a new DataView over dtOperationTable that hides generated operations and
    ''' can be limited to chosen series.
    ''' </summary>
    Private Sub LoadGridDataSource()
        Try
            ' Clearing the source and pumping messages first lets the grid release the old view
            ' before the new one is attached.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dvTable As DataView = New DataView(dtOperationTable)
            ' Rows whose isGenerated is null count as not generated and stay visible. ViewSeries
            ' is pasted unchanged inside IN (...), so it must already be a list in DataView filter
            ' syntax; for example "'A','B'" adds " and Serie in ('A','B')". An empty ViewSeries
            ' adds no series condition.
            dvTable.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(ViewSeries <> "", String.Format(" and Serie in ({0})", ViewSeries), "")
            GridControl1.DataSource = dvTable
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Places the progress control in the middle of the client area. With a client height of 400
    ''' and a control height of 100, Top becomes 200 - 50 = 150; width works the same way.
    ''' </summary>
    Private Sub CenterControls()
        XtraProgressControl1.Top = ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub

    ''' <summary>
    ''' Reads FieldsOperation from the general configuration in the form
    ''' "expression&amp;alias|expression&amp;alias". For each entry it appends "expression as alias"
    ''' to Campos and adds a grid column bound to the alias. For example
    ''' "Total&amp;Importe|Iva&amp;IVA" with an empty Campos yields "Total as Importe,Iva as IVA"
    ''' and two columns named Importe and IVA.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            Dim oCLS_GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
            Dim TempGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
            TempGeneralConfig = oCLS_GeneralConfigBAL.LoadGeneralConfiguracion
            ' An empty FieldsOperation leaves Campos and the grid columns unchanged.
            FieldOperation = TempGeneralConfig.FieldsOperation
            If FieldOperation <> "" Then
                Dim arrFields As String() = FieldOperation.Split("|")
                For i As Integer = 0 To arrFields.Count - 1
                    Dim NewColumn As New GridColumn
                    ' An entry without "&" throws on arrField(1). The Catch then reports it and
                    ' ends the loop, and the columns added before that entry stay in place.
                    Dim arrField As String() = arrFields(i).Split("&")
                    ' The comma goes in only when Campos already holds text, so the first added
                    ' field does not start with a separator.
                    Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), arrField(0), arrField(1))
                    NewColumn.FieldName() = arrField(1)
                    NewColumn.Caption() = arrField(1)
                    ' Both the column summary and the cell display use the currency format with
                    ' two decimals, so every extra field is shown as money.
                    NewColumn.SummaryItem.DisplayFormat = "{0:c2}"
                    NewColumn.DisplayFormat.FormatString = "{0:c2}"
                    NewColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(NewColumn)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Builds and fills the help books used by the foreign-trade complement, then attaches those
    ''' helps to address fields in the invoicing tables. The structures are verified first so that
    ''' each book exists before FillHelpBook loads its data and before GetorCreateHelp links it to a
    ''' field.
    ''' </summary>
    Private Sub CCE()
        Dim UTCCE As New cceUtils
        Dim _systemName As String = "Facturak"
        Dim oListOfBooks As New List(Of CLS_BookStructure)
        Dim oCLS_eFacturacionAS As New CLS_eFacturacion

        Dim oCLS_ComercioExteriorBAL As New CLS_ComercioExteriorBAL
        Dim oCLS_MercanciaBAL As New CLS_MercanciaBAL
        Dim oCLS_DescripcionEspecificaBAL As New CLS_DescripcionEspecificaBAL

        Dim oBookCodigosPostales As New cceCodigosPostales
        Dim oBookColonias As New cceColonias
        Dim oBookEstados As New cceEstado
        Dim oBookFracionArancelaria As New cceFraccionArancelaria
        Dim oBookIncoterm As New cceIncoterm
        Dim oBookLocalidades As New cceLocalidades
        Dim oBookMoneda As New cceMoneda
        Dim oBookMunicipios As New cceMunicipio
        Dim oBookPaises As New ccePais
        Dim oBookUnidadesdeMedida As New cceUnidadMedida

        Dim arrEInvoicingTables As String() = {"eFact_CompanyInfo", "eFact_Sucursales"}

        ' The wait form is shown before the Try so the Finally can always close it, including when
        ' a step throws; exceptions are not caught here and go to the caller.
        SplashScreenManager.ShowForm(Me, GetType(WaitForm1), True, True, False)
        Try

        SplashScreenManager.Default.SetWaitFormDescription("Creando Books para Complemento Comercio Exterior")

        ' The first three structures come from business-layer classes and the next ten from the
        ' catalogue book classes; VerifyStruct receives all thirteen in one list.
        oListOfBooks.Add(oCLS_ComercioExteriorBAL.GetBookStructure(_systemName))
        oListOfBooks.Add(oCLS_MercanciaBAL.GetBookStructure(_systemName))
        oListOfBooks.Add(oCLS_DescripcionEspecificaBAL.GetBookStructure(_systemName))

        oListOfBooks.Add(oBookCodigosPostales.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookColonias.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookEstados.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookFracionArancelaria.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookIncoterm.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookLocalidades.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookMoneda.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookMunicipios.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookPaises.GetBookStructure(_systemName))
        oListOfBooks.Add(oBookUnidadesdeMedida.GetBookStructure(_systemName))

        ' The wait form is passed along so VerifyStruct can report its progress on the same
        ' screen.
        oCLS_eFacturacionAS.VerifyStruct(oListOfBooks, SplashScreenManager.Default)


        ' Each catalogue book is filled one after another, and the wait-form text is updated
        ' before each fill so the user sees which book is loading.
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Codigo Postal")
        oBookCodigosPostales.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Colonias")
        oBookColonias.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Estado")
        oBookEstados.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Fraccion Arancelia")
        oBookFracionArancelaria.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Incoterm")
        oBookIncoterm.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Localidad")
        oBookLocalidades.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Moneda")
        oBookMoneda.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Municipio")
        oBookMunicipios.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Pais")
        oBookPaises.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Unidad Medida")
        oBookUnidadesdeMedida.FillHelpBook()

        SplashScreenManager.Default.SetWaitFormDescription("Creando ayuda")
        ' Both eFact_CompanyInfo and eFact_Sucursales get the same six address helps (Pais,
        ' Estado, Municipio, Colonia, Localidad, CodigoPostal).
        For Each EInvoicingTables As String In arrEInvoicingTables
            UTCCE.VerifyHelpInField(EInvoicingTables, "Pais", oBookPaises.GetorCreateHelp())
            UTCCE.VerifyHelpInField(EInvoicingTables, "Estado", oBookEstados.GetorCreateHelp())
            UTCCE.VerifyHelpInField(EInvoicingTables, "Municipio", oBookMunicipios.GetorCreateHelp())
            UTCCE.VerifyHelpInField(EInvoicingTables, "Colonia", oBookColonias.GetorCreateHelp())
            UTCCE.VerifyHelpInField(EInvoicingTables, "Localidad", oBookLocalidades.GetorCreateHelp())
            UTCCE.VerifyHelpInField(EInvoicingTables, "CodigoPostal", oBookCodigosPostales.GetorCreateHelp())
        Next
        ' In eClient only the Pais field gets a help.
        UTCCE.VerifyHelpInField("eClient", "Pais", oBookPaises.GetorCreateHelp())

        oCLS_ComercioExteriorBAL.ChangeHelpMoneda()

        Finally
            SplashScreenManager.CloseForm()
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether any line of the stamped operation has a recurring product, asks the user,
    ''' collects a periodicity through a question dialog, and sends the voucher to fixed invoices
    ''' with a start date derived from that periodicity.
    ''' </summary>
    Private Sub GenerarFacturaFija(ComprobanteInfo As CLS_ComprobanteInfo, m_OperacionInfo As CLS_OperacionInfo)
        Try
            'INICIO GENERAR FACTURA FIJAS
            Dim EsFacturaFija As Boolean = False
            Dim oCLS_ProductoBAL As New CLS_ProductoBAL()
            For Each detail As CLS_OperacionDetalleInfo In m_OperacionInfo.Detalle
                ' A line's ClaveUnidad decides whether it is recurring, and the loop stops at the
                ' first match because one recurring line is enough.
                Dim ESProductoRecurrente = oCLS_ProductoBAL.ValidarProductoRecurrente(detail.ClaveUnidad)
                If ESProductoRecurrente = True Then
                    EsFacturaFija = True
                    Exit For
                End If
            Next

            If EsFacturaFija = True Then
                Dim result As DialogResult = MessageBox.Show("El comprobante timbrado tiene productos recurrentes, ¿generar la pre-factura fija correspondiente?.", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If result = DialogResult.Yes Then

                    ' A single mandatory numeric question is built for the answer dialog, with its
                    ' help taken from the named help entry.
                    Dim listReportQuestion As New List(Of CLS_ReportQuestionInfo)
                    Dim ReportQuestionInfo As New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .CompareOperator = "="
                        .FilterPrompt = "Periodicidad"
                        .FieldType = "NUMERO"
                        .FilterName = "@Periodicidad"
                        .Obligatorio = True
                        .HelpId = New CLS_HELP().GetHelpId("AYUDA-PeriodicidadFactFijas")
                        .Id = 1
                    End With
                    listReportQuestion.Add(ReportQuestionInfo)

                    Dim oEBR230013 As New xEBR230013
                    With oEBR230013
                        .Text = "Ingresar los datos solicitados"
                        .ReportQuestions = listReportQuestion
                    End With

                    ' Cancelling the question dialog shows the "not generated" message; answering
                    ' No to the first prompt ends silently.
                    If (oEBR230013.ShowDialog(Me.ParentForm) = DialogResult.OK) Then
                        Dim Respuestas As Hashtable = oEBR230013.GetAnswers

                        Dim Periodicidad = Respuestas("@PERIODICIDAD")
                        Dim FechaInicioRep As DateTime = Now()
                        ' The first run date is counted from the current time: "0" adds one month,
                        ' "1" one year, "3" three months and "4" six months. "2" sets the date to
                        ' Nothing, which for DateTime is its default value, and any other answer
                        ' leaves the current time unchanged.
                        Select Case Periodicidad
                            Case "0"
                                FechaInicioRep = FechaInicioRep.AddMonths(1)
                            Case "1"
                                FechaInicioRep = FechaInicioRep.AddYears(1)
                            Case "2"
                                FechaInicioRep = Nothing
                            Case "3"
                                FechaInicioRep = FechaInicioRep.AddMonths(3)
                            Case "4"
                                FechaInicioRep = FechaInicioRep.AddMonths(6)
                            Case Else

                        End Select

                        Dim oCLS_ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                        ' Only a True result gets a confirmation message; a False result shows
                        ' nothing.
                        Dim Pre As Boolean = oCLS_ComprobanteBAL.SendOperationToFacturasFijas(ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId, ComprobanteInfo.FolioSeries, FechaInicioRep, Periodicidad)
                        If Pre = True Then
                            MessageBox.Show("Factura fija generada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("Factura fija no generada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any error is rethrown as a plain Exception whose message starts with the method
            ' name, so the caller must handle it.
            Throw New Exception(String.Format("GenerarFacturaFija: {0}", ex.Message))
        End Try
    End Sub


    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ' bEnableEvents works as a re-entry guard: while a scheduling run is active a second click
        ' does nothing, and the Finally turns it back on even after an error.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The prompt gives the number of check-marked rows, which are the ones the
                ' scheduling call below works on.
                Dim result As DialogResult = MessageBox.Show(String.Format("¿Confirma que desea agendar {0} factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    SetProgramMessage("Calendarizando factura seleccionada...")
                    InvoiceFunctions.SendPreFacToFacturasFijas(TempGridCheckMarksSelection)
                    MessageBox.Show("Factura agendada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AgendarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Colours cancelled rows with a salmon to seashell background, based on the isCancelled cell.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim gv As GridView = DirectCast(sender, GridView)
        ' Negative row handles are DevExpress group or special rows, which have no data cell to
        ' read, so they are skipped.
        If e.RowHandle >= 0 Then
            Dim cancelada As Boolean = gv.GetRowCellValue(e.RowHandle, gv.Columns("isCancelled"))
            If cancelada Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the third-party payment dialog for exactly one check-marked pre-invoice. With none
    ''' selected it stops with a message; with more than one it clears the whole selection and does
    ''' nothing else.
    ''' </summary>
    Private Sub PagoTerceroBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PagoTerceroBarButtonItem.ItemClick
        If TempGridCheckMarksSelection.SelectedCount = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If TempGridCheckMarksSelection.SelectedCount > 1 Then
            MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TempGridCheckMarksSelection.ClearSelection()
            Exit Sub
        End If

        ' The operation number and series come from the num_doc and serie columns of the single
        ' selected row and identify the pre-invoice for the dialog.
        Dim id As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
        Dim serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
        Using dialog As New xFED100010 With {.OperationID = id, .SerieName = serie}
            dialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Follows the same one-selection rule as the third-party payment handler but opens the legend
    ''' complement dialog for the chosen pre-invoice.
    ''' </summary>
    Private Sub LeyendaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles LeyendaBarButtonItem.ItemClick
        If TempGridCheckMarksSelection.SelectedCount = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If TempGridCheckMarksSelection.SelectedCount > 1 Then
            MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TempGridCheckMarksSelection.ClearSelection()
            Exit Sub
        End If

        Dim id As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
        Dim serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

        Using dialog As New xFED140010 With {.OperationID = id, .SerieName = serie}
            dialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Links the order held in Pedido to the one check-marked pre-invoice, then closes the form on
    ''' success. The same zero and more-than-one checks apply, and any failure is only reported in a
    ''' message box with the form left open.
    ''' </summary>
    Private Sub AdjuntarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AdjuntarBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para relacionar al pedido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para relacionar al pedido,{0}Debe seleccionar únicamente una pre-factura.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If


            Dim id As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

            Dim oBAL As New CLS_OperacionBAL
            oBAL.UpdatePedidoPreFactura(id, serie, Pedido)

            MessageBox.Show("Pedido correctamente relacionado a Prefactura", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The form closes only after the update call returns without an error, so the user
            ' sees the form again when linking fails.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("AdjuntarBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
