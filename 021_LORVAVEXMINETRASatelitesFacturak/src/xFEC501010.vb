' Lists pending pre-invoices, meaning operations whose IsGenerated is not 1, in a check-mark grid
' and runs toolbar actions on the checked rows: edit, preview, addenda and complement forms,
' related documents, delete, and batch generation of electronic invoices. Load reads the user's
' permissions, then builds the extra select list and grid columns from the general configuration,
' then InitData loads the pending table into dtOperationTable and LoadGridDataSource shows a
' filtered view of it. Most actions need exactly one checked row and rebuild the series and
' operation from its serie and num_doc columns. bbtnCFD_ItemClick loops over every checked row,
' validates accounts, creates the comprobante, optionally posts accounting and marks the row
' generated.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraSplashScreen

Imports System.Linq

Imports DevExpress.XtraReports.UI


Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CFDI
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes

''' <summary>
''' The form keeps no operation objects between clicks. Every handler reads serie and num_doc from
''' the checked grid row and loads the series and operation again through CLS_SerieBAL and
''' CLS_OperacionBAL, so edits made in other forms are picked up on the next action.
''' </summary>
Public Class xFEC501010

#Region " Propiedades del Combo Operaciones y Series "
    Public Property ViewOperation As String
    ''' <summary>
    ''' LoadGridDataSource pastes this value unchanged inside a "Serie in (...)" row filter, so it
    ''' must already be a comma-separated list of quoted literals such as 'A','B'. An empty value
    ''' adds no series filter. Nothing does the same, because VB compares Nothing as equal to "".
    ''' </summary>
    Public Property ViewSeries As String
    ''' <summary>
    ''' VerifyExtraColumnsOfOperation overwrites this from the general configuration during Load, so
    ''' a value set before Load is lost. Its format is entries of "expression&amp;alias" joined by
    ''' "|".
    ''' </summary>
    Public Property FieldOperation As String
#End Region

#Region " Varaibles "

    ''' <summary>
    ''' Check-mark selection over GridView1, created in Load after InitData. Every toolbar handler
    ''' reads the checked rows through GetSelectedRow(i) as DataRowView and uses the "num_doc" and
    ''' "serie" columns. Most handlers clear it after acting so the next action starts with nothing
    ''' checked.
    ''' </summary>
    Dim TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' Table of pending operations returned by GetOperacionesPendientesTable in InitData. The grid
    ''' never binds to it directly, only to a DataView built over it in LoadGridDataSource, so rows
    ''' marked IsGenerated in memory drop out when that view is rebuilt.
    ''' </summary>
    Dim dtOperationTable As DataTable
    ''' <summary>
    ''' Indexed 0 to 4 in LoadUserPermissions, one index per toolbar button.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Extra select list such as "Importe as Monto,Saldo as Pendiente", built once in
    ''' VerifyExtraColumnsOfOperation and passed to GetOperacionesPendientesTable on every InitData.
    ''' It is appended to and never cleared, so building it twice would duplicate the columns.
    ''' </summary>
    Private Campos As String = ""
    ''' <summary>
    ''' Created again on each InitData and bound to the status bar item and splash manager.
    ''' bbtnCFD_ItemClick uses it only to open the bank account help when a PUE payment has no
    ''' account yet.
    ''' </summary>
    Private RecepcionDePagos As CLS_RecepcionPagos
#End Region
    ''' <summary>
    ''' Inicializar Datos para la generacion.
    ''' </summary>
    ''' <remarks></remarks>
    Private MesProceso As Integer = Now.Month
    ''' <summary>
    ''' Both start at the current month and year when the form object is built.
    ''' cargaVariableGlobales replaces them with the project variables at the start of each
    ''' generation run. Pre-invoices dated before day 1 of that month are skipped.
    ''' </summary>
    Private AnioProceso As Integer = Now.Year
    ''' <summary>
    ''' Looks for the first voucher type whose TipoOperacion is Anticipos and opens the
    ''' new-operation menu for it. The grid itself excludes Anticipos series, so an operation
    ''' created here does not show up in this list.
    ''' </summary>
    Private Sub bbtnNuevo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick

        Dim bID As String = String.Empty
        ' Only types returned for emission are searched. The loop stops at the first Anticipos
        ' match, so with several such types the earlier one in the list wins.
        Dim bookList As List(Of CLS_TipoComprobanteInfo) = New CLS_TipoComprobanteBAL().GetTiposComprobanteParaEmision()
        For Each tipoComprobante As CLS_TipoComprobanteInfo In bookList
            If tipoComprobante.TipoOperacion = TipoOperacion.Anticipos Then
                bID = tipoComprobante.Id.ToString
                Exit For
            End If
        Next
        ' When no Anticipos type exists, bID stays String.Empty and that empty id is passed on
        ' unchanged.
        ModGlobal.PerformMenuNuevaOperacionClick(bID, String.Empty)
        ' Checks are cleared before InitData because the reload replaces the grid's data source,
        ' and checks held against the old rows would no longer match.
        TempGridCheckMarksSelection.ClearSelection()
        InitData()
    End Sub

    ''' <summary>
    ''' Any exception while saving the grid layout is swallowed, so a layout problem never stops the
    ''' form from closing.
    ''' </summary>
    Private Sub xFEC500110_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ModGlobal.SaveDevexpressLayout(Me, GridView1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The order matters here. Permissions come first. VerifyExtraColumnsOfOperation must run
    ''' before InitData, because it builds Campos, which InitData passes to the query, and it adds
    ''' the grid columns the query's aliases fill. The saved layout is restored last, once every
    ''' column exists.
    ''' </summary>
    Private Sub xFEC500110_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.FormNameBarStaticItem.Caption = Me.Name
        LoadUserPermissions()
        VerifyExtraColumnsOfOperation()
        InitData()

        ' The selection helper is built only after InitData has bound the grid. Handlers clicked
        ' before Load finishes would find it Nothing.
        Me.TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(Me.GridView1)
        Me.XtraProgressControl1.Visible = False
        Me.GridView1.ShowFindPanel()

        CenterControls()

        ' Every column, including the extra ones added from configuration, gets a "Contains" auto
        ' filter, so typing part of a value in the filter row matches anywhere in the cell.
        For index As Integer = 0 To Me.GridView1.Columns.Count - 1

            Me.GridView1.Columns(index).OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains

        Next

        ' The layout is restored after the extra columns and filter conditions are in place, so
        ' the saved layout can refer to the configured columns by field name.
        ModGlobal.RestoreDevexpressLayout(Me, GridView1)

    End Sub

    ''' <summary>
    ''' Opens the single checked pre-invoice in xFEC501011 as a modal dialog, limited to that one
    ''' document. It then clears the checks and reloads the list, so any changes made in the dialog
    ''' appear.
    ''' </summary>
    Private Sub bbtnEditar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            ' This follows the same guard as the other single-row actions. Zero checked rows only
            ' shows a message. More than one shows a message and clears the checks. Only exactly
            ' one row goes on to the action.
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para editar," & vbCrLf & _
                                    "Debe seleccionar únicamente una pre-factura a editar." & vbCrLf & _
                                    "No se realizará ninguna acción.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim NumDoc As Integer
                        ' num_doc is converted implicitly from the row's object value to Integer.
                        ' A DBNull or non-numeric value throws, and the Catch below shows its
                        ' message.
                        NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim Serie As String = CStr(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                        Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                        Dim operacion As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, NumDoc)

                        ' A series with BookId zero or less opens nothing and shows no message. In
                        ' that case the checks are not cleared and the list is not reloaded.
                        If serieInfo.BookId > 0 Then
                            Dim formOperacion As New xFEC501011
                            formOperacion.BookId = serieInfo.BookId
                            formOperacion.DocumentNumber = NumDoc
                            formOperacion.OnlyOneDocument = True
                            formOperacion.ShowDialog()
                            Me.TempGridCheckMarksSelection.ClearSelection()
                            InitData()
                        End If
                    End If
                End If
            End If
        Catch eX As Exception
            MessageBox.Show(eX.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the selected operation with its voucher type and shows the preview selector for it.
    ''' It works on one checked row only.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick

        Try
            Dim ControlOperacion As CLS_OperacionBAL = New CLS_OperacionBAL
            Dim ControlSerie As CLS_SerieBAL = New CLS_SerieBAL
            Dim ControlTipoComprobante As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL

            ' The progress control is shown and sized before the selection count is checked. Every
            ' Exit Sub below still passes through Finally, which hides it again.
            Me.XtraProgressControl1.Visible = True
            Me.XtraProgressControl1.BringToFront()
            Me.XtraProgressControl1.Reset()
            Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Visualizar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para visualizar," & vbCrLf & _
                    "Debe seleccionar únicamente una factura a visualizar." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                        ' NumDoc is kept as String here and converted with CInt only when the
                        ' operation is loaded. A non-numeric num_doc therefore fails at
                        ' GetOperacion and lands in the Catch.
                        Dim NumDoc As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim Serie As String = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
                        Dim ControlSerieInfo As CLS_SerieInfo
                        Dim ControlTipoComprobanteInfo As CLS_TipoComprobanteInfo
                        Dim ControlOperacionInfo As CLS_OperacionInfo


                        ControlSerieInfo = ControlSerie.GetSeriesBySerie(Serie)
                        ControlTipoComprobanteInfo = ControlTipoComprobante.GetTipoComprobante(ControlSerieInfo.OperationType)
                        ControlOperacionInfo = ControlOperacion.GetOperacion(ControlSerieInfo, CInt(NumDoc))
                        ' The preview receives the current moment as the invoice date and the
                        ' looked-up voucher type, both set only on the in-memory object. Nothing
                        ' in this handler saves it.
                        ControlOperacionInfo.InvoiceDate = DateAndTime.Now
                        ControlOperacionInfo.TipoComprobante = ControlTipoComprobanteInfo
                        CLS_FacturaPreview.ShowPreviewSelector(ControlOperacionInfo, ControlSerieInfo, ControlTipoComprobanteInfo)

                        Me.XtraProgressControl1.PerformStep()

                        Application.DoEvents()
                    Else
                        MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
                    End If
                End If
            End If

            ' The hide-and-clear also runs in Finally. On the normal path it runs twice, which is
            ' harmless, and on exception or Exit Sub only the Finally copy runs.
            Me.XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            Me.XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' bEnableEvents is a re-entry guard. While a click is being handled the flag is False, and a
    ''' second click does nothing until Finally sets it back.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick

        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para addenda.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub inside Try still runs Finally, which restores bEnableEvents and the
                    ' cursor. Without that reset the button would stay inert for the rest of the
                    ' form's life.
                    Exit Sub
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show("Se ha seleccionado más de una Pre-Factura para addenda," & vbCrLf & _
                        "Debe seleccionar únicamente una pre-factura para agregar addenda." & vbCrLf & _
                        "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    Else
                        If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                            Dim NumDoc As Integer
                            Dim Serie As String
                            NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                            Dim TempSerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                            Dim tempTipoComprobanteInfo As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(TempSerieInfo.OperationType)

                            Dim TempOperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(TempSerieInfo, NumDoc)

                            TempOperacionInfo.TipoComprobante = tempTipoComprobanteInfo

                            ' The addenda is looked up by the receptor's RFC, the operation type
                            ' and the order number. Whatever comes back is handed to the edit form
                            ' together with the operation, which carries its voucher type.
                            Dim TempAddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(TempOperacionInfo.Receptor.Rfc, TempOperacionInfo.TipoComprobante.TipoOperacion, TempOperacionInfo.NumeroOrden)

                            CLS_Addenda.PerformAddendaEditForm(TempOperacionInfo, TempAddendaInfo)

                        Else
                            MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.TempGridCheckMarksSelection.ClearSelection()
                Me.bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Generates comprobantes for every checked pre-invoice. It loads the general configuration,
    ''' optionally asks for the issue date, loads the process month and year, and then handles each
    ''' row in turn: series check, date check, client account check (CFDI40 only), product account
    ''' check (CFDI40 only), optional PUE payment setup, creation, print or mail, IsGenerated mark
    ''' and optional accounting. At the end it rebuilds the grid and shows one summary message.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Dim zAmountComprobantesCreatedOnCFDv1 As Integer
        Dim NumDoc As Integer
        Dim serie As String
        Dim dFHA_EMISION As Date
        Dim SelectedFhaEmision As DialogResult
        Dim ControlClient As New Client
        Dim ProductoInfo As New CLS_ProductoInfo
        Dim ControlProducto As New CLS_ProductoBAL
        Dim CveProd As String = ""
        ' Declared once for the whole run and set back to True for each pre-invoice. It moves
        ' from True to False at 339, on a line item whose key is in the list of products
        ' without an account. That row then takes the branch at 424, and when it is the last
        ' row the summary at 437 is not shown.
        Dim bCveProd As Boolean = True
        ' Set once any checked pre-invoice is dated before the process month. Those rows are
        ' skipped, and the flag only changes the wording of the final summary.
        Dim PreFacturaFuera As Boolean = False
        Try
            If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim ControlOperacion As New CLS_OperacionBAL
                Dim ControlSerie As New CLS_SerieBAL
                Dim ControlTipoComprobante As New CLS_TipoComprobanteBAL()
                Dim ControlOperacionInfo As CLS_OperacionInfo
                Dim ControlSerieInfo As CLS_SerieInfo

                Dim ControlTipoComprobanteInfo As CLS_TipoComprobanteInfo
                'Verificamos la Configuracion de la Empresa si genera Cfd o CFDv2(CFDi)
                Dim ConfigGeneral As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                If ConfigGeneral Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                ' When MostrarFhaGenerarCFD is set, the user picks the issue date in xFEC520010.
                ' SelectedDate is read whatever the dialog result, but it is only used when the
                ' result is OK.
                If ConfigGeneral.MostrarFhaGenerarCFD Then
                    dFHA_EMISION = Date.Now
                    'Mensaje para Indicar Fha de Emision
                    Dim FhaEmisionForm As New xFEC520010()
                    SelectedFhaEmision = FhaEmisionForm.ShowDialog(Me)
                    dFHA_EMISION = FhaEmisionForm.SelectedDate
                    FhaEmisionForm.Dispose()
                Else
                    ' With the dialog turned off, the run behaves as if OK was pressed and uses
                    ' the current moment as the issue date.
                    SelectedFhaEmision = Windows.Forms.DialogResult.OK
                    dFHA_EMISION = Date.Now
                End If


                GetSinfConnectionString()

                ' Cancelling the date dialog skips the whole run. Finally still hides the progress
                ' control and clears the checks.
                If SelectedFhaEmision = Windows.Forms.DialogResult.OK Then

                    Me.XtraProgressControl1.Visible = True
                    Me.XtraProgressControl1.BringToFront()
                    Me.XtraProgressControl1.Reset()
                    Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                    ' cargaVariableGlobales rethrows any failure. A missing or unreadable process
                    ' variable therefore ends the run in the Catch before any row is processed.
                    Call cargaVariableGlobales()

                    ' The index c walks the checked rows in selection order, and each iteration
                    ' reads row c again for num_doc, serie and later the IsGenerated mark.
                    For c As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1

                        NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(c), DataRowView)("num_doc")
                        serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(c), DataRowView)("serie"))

                        ControlSerieInfo = ControlSerie.GetSeriesBySerie(serie)
                        ' A series flagged OmitirFactura shows a message for each such row and
                        ' moves to the next one, without a progress step.
                        If ControlSerieInfo.OmitirFactura Then

                            MessageBox.Show("Esta serie no está configurada para generar facturas.")
                            Continue For

                        Else

                            ' Voucher type, operation, issue date and type are set on the
                            ' in-memory operation before any check, because
                            ' CreateCfdWithLorvavexLibrary2 later reads them from it.
                            ControlTipoComprobanteInfo = ControlTipoComprobante.GetTipoComprobante(ControlSerieInfo.OperationType)
                            ControlOperacionInfo = ControlOperacion.GetOperacion(ControlSerieInfo, NumDoc)
                            ControlOperacionInfo.InvoiceDate = dFHA_EMISION
                            ControlOperacionInfo.TipoComprobante = ControlTipoComprobanteInfo
                            'inserta cuentas Contables al producto
                            Dim CtaClient As CLS_ClientInfo

                            ' The comparison is with day 1 of the process month. For example, with
                            ' MesProceso 3, an issue date on day 28 of month 2 of AnioProceso is
                            ' earlier, so the row is skipped and PreFacturaFuera is set. Any day
                            ' of month 3 or later goes on.
                            If ControlOperacionInfo.InvoiceDate < New Date(AnioProceso, MesProceso, 1) Then
                                PreFacturaFuera = True
                            Else


                                ' The client is looked up by the receptor's RFC so that its
                                ' accounting key can be checked.
                                CtaClient = ControlClient.GetClient(ControlOperacionInfo.Receptor.Rfc)

                                ' Only CFDI40 requires the client's accounting key. Other versions
                                ' skip this test. The message joins serie and number with no
                                ' separator, so serie "A" and document 15 read "A15".
                                If String.IsNullOrEmpty(CtaClient.CveCtaContable) AndAlso ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    MessageBox.Show("El Cliente " & CtaClient.RFC & " no Tiene una CveCtaContable. Prefactura: " & serie & CStr(NumDoc), "Clientes", MessageBoxButtons.OK)


                                Else
                                    ' An operation with no detail lines gets no message, no
                                    ' progress step and no generation.
                                    If ControlOperacionInfo.Detalle.Count > 0 Then
                                        If ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                            ' The table of products without an account is reloaded
                                            ' for each operation, and bCveProd is reset before its
                                            ' lines are scanned, so each operation is judged on
                                            ' its own lines.
                                            Dim dtProducts As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta
                                            bCveProd = True
                                            For i As Integer = 0 To ControlOperacionInfo.Detalle.Count - 1
                                                Dim rows() As DataRow
                                                ' Each line's Identificacion is matched against the
                                                ' Clave column. Any match clears bCveProd, and
                                                ' CveProd ends as the key of the last matching line,
                                                ' which is the one the message names.
                                                rows = dtProducts.Select("Clave='" & ControlOperacionInfo.Detalle(i).Identificacion.ToString & "'")
                                                If Not IsNothing(rows) Then
                                                    If rows.Length > 0 Then
                                                        CveProd = ControlOperacionInfo.Detalle(i).Identificacion.ToString
                                                        bCveProd = False
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' Generation goes ahead only while no product of this
                                        ' operation lacks an accounting account.
                                        If bCveProd Then

                                            'Carga la Addenda
                                            Dim addenda As CLS_AddendaInfo
                                            addenda = CLS_Addenda.SelectAddenda(ControlOperacionInfo.Receptor.Rfc, ControlOperacionInfo.TipoComprobante.TipoOperacion, ControlOperacionInfo.NumeroOrden)

                                            Dim cfdi As CLS_ComprobanteInfo

                                            ' The PUE question is asked only for CFDI40 Ingreso
                                            ' vouchers whose payment method is exactly "PUE". Any
                                            ' other case goes straight to creation.
                                            If ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso
                                                ControlOperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso
                                                ControlOperacionInfo.MetodoPago = "PUE" Then
                                                Dim dlgResult = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?", "Pago", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                                ' GenPago records the answer on the operation, True
                                                ' for Yes and False otherwise, before the account
                                                ' check below.
                                                ControlOperacionInfo.GenPago = IIf(dlgResult = DialogResult.Yes, True, False)
                                                If dlgResult = DialogResult.Yes Then
                                                    ' The bank account help is opened only when the
                                                    ' operation has no payment account yet. It edits a
                                                    ' temporary ButtonEdit that is never placed on the
                                                    ' form, and the chosen value is copied from it.
                                                    If String.IsNullOrEmpty(ControlOperacionInfo.CveCtaContablePago) Then
                                                        Dim cuentaBanco As New DevExpress.XtraEditors.ButtonEdit
                                                        RecepcionDePagos.AyudaCuentasPago(cuentaBanco)
                                                        If Not cuentaBanco.EditValue Is Nothing Then
                                                            ControlOperacionInfo.CveCtaContablePago = cuentaBanco.EditValue
                                                        Else
                                                            MessageBox.Show("Debe seleccionar una cuenta de banco para el pago.")
                                                            ' Exit Sub ends the whole batch, not only this row.
                                                            ' Later checked rows are not processed, rows
                                                            ' generated earlier in the loop stay generated, the
                                                            ' grid rebuild is skipped, and Finally clears the
                                                            ' checks.
                                                            Exit Sub
                                                        End If
                                                    End If
                                                Else
                                                    ' Answering No also ends the whole batch through
                                                    ' Exit Sub, with the same effect on the remaining
                                                    ' rows.
                                                    Exit Sub
                                                End If
                                            End If
                                            ' The counter is reset for each operation and set to 1
                                            ' only when a comprobante object comes back, so the
                                            ' IsGenerated mark and the accounting below depend on
                                            ' this operation alone.
                                            zAmountComprobantesCreatedOnCFDv1 = 0
                                            cfdi = ControlOperacion.CreateCfdWithLorvavexLibrary2(ControlOperacionInfo, addenda)

                                            If Not cfdi Is Nothing Then

                                                Dim compBal As New CLS_ComprobanteBAL
                                                compBal.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                                                ' The print and mail call is made when either flag
                                                ' is set. With both flags set it prints and mails.
                                                ' With only mail set it mails without printing. With
                                                ' only print set it prints without mailing.
                                                If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then
                                                    If ConfigGeneral.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                                        compBal.PrintAndSendByMail(cfdi, True, True)
                                                    ElseIf gGeneralConfig.SeEnviaAlGenerar Then
                                                        compBal.PrintAndSendByMail(cfdi, False, True)
                                                    Else
                                                        compBal.PrintAndSendByMail(cfdi, True, False)
                                                    End If
                                                End If
                                                zAmountComprobantesCreatedOnCFDv1 = 1
                                            End If

                                            ' Setting IsGenerated to 1 on the row is what removes
                                            ' it from the list. When LoadGridDataSource rebuilds
                                            ' the view after the loop, the "isGenerated<>1" filter
                                            ' drops it without a new query.
                                            If zAmountComprobantesCreatedOnCFDv1 > 0 Then

                                                ' Marca la operacion como generada
                                                CType(Me.TempGridCheckMarksSelection.GetSelectedRow(c),
                                                    DataRowView)("IsGenerated") = 1

                                                ' With automatic accounting on, the document is
                                                ' fetched by serie and the operation's FolioNumber,
                                                ' not by num_doc. Ingreso vouchers post an invoice
                                                ' with "F", Egreso vouchers post a credit note with
                                                ' "N", and any other type posts nothing. Each
                                                ' posting shows its returned message.
                                                If ConfigGeneral.CxCContabilizaAutomatica Then
                                                    Dim msgPoliza As String = ""
                                                    Dim oConta As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                                    Dim bookId As Integer = ControlSerieInfo.BookId
                                                    Dim numOperacion As Integer = ControlOperacionInfo.FolioNumber

                                                    Dim oFacInfo As CLS_Book_Document
                                                    oFacInfo = oConta.ObtenInfoFACTURA(ControlSerieInfo.Serie, numOperacion)

                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(ControlSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                        msgPoliza = oConta.ContabilizaFactura("F", oFacInfo)
                                                        MessageBox.Show("CxC Contabilización Factura: " & msgPoliza, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(ControlSerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                                        msgPoliza = oConta.ContabilizaNotaDeCredito("N", oFacInfo, Nothing, "")
                                                        MessageBox.Show("CxC Contabilización Nota de Crédito: " & msgPoliza, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                End If

                                            End If


                                            ' A progress step happens for every operation that
                                            ' reaches creation, whether or not a comprobante came
                                            ' back. Skipped rows do not step, so the bar may stop
                                            ' short of its maximum.
                                            Me.XtraProgressControl1.PerformStep()

                                            Application.DoEvents()
                                        Else
                                            ' The message names the last product key that matched
                                            ' the no-account table, together with the serie and
                                            ' number.
                                            MessageBox.Show("El Producto " & CveProd & vbCrLf & _
                                                            " no tiene Configurado una CveCtaContable. Pre-Factura: " & serie & CStr(NumDoc), "Productos", MessageBoxButtons.OK)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' Checks are cleared before the view is rebuilt, because the rebuild replaces
                    ' the rows the selection pointed at.
                    Me.XtraProgressControl1.Visible = False
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Me.LoadGridDataSource()

                    ' The summary appears only when bCveProd is True at the end. It is reset only
                    ' for CFDI40 operations with detail lines, so it reflects the last such
                    ' operation checked.
                    If bCveProd Then
                        Dim sMensaje As String = "generado(s) correctamente"
                        Dim cfd As String = String.Empty
                        Dim mensajeTruchoCFDv2 As String = String.Empty
                        ' When any row was skipped for its date, this replaces the "generated
                        ' correctly" text, so the summary no longer claims full success.
                        If PreFacturaFuera Then
                            sMensaje = "Existen facturas que son anterior al Mes y Año en proceso"
                        End If

                        ' CFD and CFDI22 are labelled "CFD(s)". CFDI and CFDI32 are labelled
                        ' "CFDi(s)", and in test mode a warning is added. Any other version,
                        ' CFDI40 included, leaves the label empty.
                        If ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD OrElse ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                            'Cfd
                            cfd = "CFD(s)"
                        Else
                            If ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                                'Cfdi
                                If ConfigGeneral.CFDIEnProduccion = False Then
                                    cfd = "CFDi(s)"
                                    mensajeTruchoCFDv2 = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
                                    ' The GoTo skips the production check below, so the test-mode
                                    ' label and warning are kept as set.
                                    GoTo cfdIncremented
                                End If
                            End If
                            If ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse ConfigGeneral.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                                If ConfigGeneral.CFDIEnProduccion Then
                                    cfd = "CFDi(s)"
                                    'Cfdi
                                End If
                            End If
                        End If
cfdIncremented:
                        ' For example, CFDI in production with no early-dated rows shows "CFDi(s)
                        ' generado(s) correctamente. ". With CFDI40 the label is empty, so the
                        ' text starts with a space.
                        MessageBox.Show(String.Format("{0} {1}. {2}", cfd, sMensaje, mensajeTruchoCFDv2), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Else
                ' This is reached when nothing is checked or the selection helper is Nothing.
                MessageBox.Show("Debe seleccionar al menos un documento para generar.")
            End If
        Catch ex As Exception
            ' An exception in any row ends the batch. Rows already generated keep their
            ' IsGenerated mark in the table, but the grid is not rebuilt here.
            MessageBox.Show(ex.Message & "")
        Finally
            Me.XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Sub

    ''' <summary>
    ''' Exports the grid control's current contents to an Excel file and opens it.
    ''' </summary>
    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick

        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)

    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.GridView1.ShowPrintPreview()
    End Sub

    ''' <summary>
    ''' The find panel is also opened on Load, so this brings it back after the user closes it.
    ''' </summary>
    Private Sub searchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles searchBarButtonItem.ItemClick
        Me.GridView1.ShowFindPanel()
    End Sub

    ''' <summary>
    ''' Opens xFEC860010 for the single checked row. Only num_doc is passed, and the serie is not
    ''' read.
    ''' </summary>
    Private Sub NotariosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotariosBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            ' This point is reached only with exactly one checked row, so index 0 is that row.
            Dim OperacionID As Integer
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")


            Using EditForm As xFEC860010 = New xFEC860010()
                EditForm.OperationId = OperacionID
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the checked operation with its voucher type and opens the used-vehicle complement
    ''' edit form with Nothing as the second argument. It has the same guard, single-row rule and
    ''' Finally reset as the addenda handler.
    ''' </summary>
    Private Sub AutosUsadosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AutosUsadosBarButtonItem.ItemClick

        If Me.bEnableEvents Then

            Me.bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                        "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                        "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    Else
                        If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                            Dim NumDoc As Integer
                            Dim Serie As String
                            NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                            Dim TempSerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                            Dim tempTipoComprobanteInfo As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(TempSerieInfo.OperationType)

                            Dim TempOperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(TempSerieInfo, NumDoc)
                            TempOperacionInfo.TipoComprobante = tempTipoComprobanteInfo

                            CLS_VehiculosUsados.PerformComplementoVehiculoUsadoEditForm(TempOperacionInfo, Nothing)

                        Else
                            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("AutosUsadosBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.TempGridCheckMarksSelection.ClearSelection()
                Me.bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Builds the checked operation with its voucher type and opens the vehicle-sale complement
    ''' edit form with Nothing as the second argument. It uses the bEnableEvents guard and the
    ''' single-row rule.
    ''' </summary>
    Private Sub iComplementoAutosNuevos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles iComplementoAutosNuevos.ItemClick
        If Me.bEnableEvents Then

            Me.bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                                        "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                                        "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    Else
                        If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                            Dim NumDoc As Integer
                            Dim Serie As String
                            NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                            Dim TempSerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                            Dim tempTipoComprobanteInfo As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(TempSerieInfo.OperationType)

                            Dim TempOperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(TempSerieInfo, NumDoc)
                            TempOperacionInfo.TipoComprobante = tempTipoComprobanteInfo

                            CLS_VentaVehiculos.PerformComplementoVentaVehiculosEditForm(TempOperacionInfo, Nothing)

                        Else
                            MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("AutosNuevosBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.TempGridCheckMarksSelection.ClearSelection()
                Me.bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens xFEC890010 for the checked row's num_doc. The book lookup by
    ''' CLS_ServiciosParcialesBAL.BookName runs first, so an exception there ends the handler in the
    ''' Catch before the form opens.
    ''' </summary>
    Private Sub ServiciosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ServiciosBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            Dim OperacionID As Integer
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")

            Dim Book = New CLS_Book().GetBook(Complementos.CLS_ServiciosParcialesBAL.BookName)

            Using EditForm As xFEC890010 = New xFEC890010()
                EditForm.OperationID = OperacionID
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The foreign-trade books are built and filled by CCE the first time, before the form opens.
    ''' The form then receives the document number and the operation's BookId.
    ''' </summary>
    Private Sub ComExtBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ComExtBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            'al abrir el formulario verificar catalogo ciudades, entidad y poner funcion de ayudas
            Dim controlCodPosts As New BookDeAyudas.cceCodigosPostales

            ' CCE runs only while the postal code book does not exist, so the costly
            ' create-and-fill happens on first use and is skipped afterwards.
            If Not controlCodPosts.BookIsCreated() Then
                CCE()
            End If

            Dim OperacionID As Integer
            ' OperacionID and NumDoc both come from num_doc, and NumDoc is used with the serie to
            ' load the operation.
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim NumDoc As Integer
            Dim Serie As String
            NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

            Dim TempSerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)

            Dim OperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(TempSerieInfo, NumDoc)

            Using EditForm As xFEC900010 = New xFEC900010()
                EditForm.OperationID = OperacionID
                ' The BookId comes from the loaded operation, not from the series.
                EditForm.OperationBookID = OperacionInfo.BookId
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens xFEC960010 for the checked row's num_doc. The book lookup by CLS_INEBAL.BookName runs
    ''' first, so an exception there ends the handler in the Catch.
    ''' </summary>
    Private Sub INEBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles INEBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            Dim OperacionID As Integer
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")

            Dim Book = New CLS_Book().GetBook(Complementos.CLS_INEBAL.BookName)

            Using EditForm As xFEC960010 = New xFEC960010()
                EditForm.OperationID = OperacionID
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the operation and its voucher type for the checked row and passes the document number
    ''' and the operation's BookId to xFEC1020010.
    ''' </summary>
    Private Sub PagosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagosBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            Dim OperacionID As Integer
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim serie As String = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
            Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
            Dim tipoComprobante As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(serieInfo.OperationType)
            Dim operacion As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, OperacionID)
            operacion.TipoComprobante = tipoComprobante

            Using EditForm As New xFEC1020010
                EditForm.OperationID = OperacionID
                EditForm.BookID = operacion.BookId
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Carga los datos de la variables Globales
    ''' </summary>
    Private Sub cargaVariableGlobales()
        ' Reads the two values through the "Polizas" module and group. Any failure is rethrown,
        ' which stops bbtnCFD_ItemClick before it processes any row.
        Try

            Dim ctlCvaPry As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            Dim oCvaPry As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo

            oCvaPry = ctlCvaPry.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            ' NumeroValue is converted with CInt, so a fractional value is rounded with banker's
            ' rounding. For example, 2.5 becomes 2.
            MesProceso = CInt(oCvaPry.NumeroValue)

            oCvaPry = ctlCvaPry.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            AnioProceso = CInt(oCvaPry.NumeroValue)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Carga los permisos para el usuario en base a los permisos en el satelite facturak.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadUserPermissions()
        Try
            Dim permissionsBAL As New CLS_PermissionBAL

            ' When this returns Nothing, the five buttons keep the enabled state they had before.
            ' Any exception is shown and Load goes on.
            FacturakPermissions = permissionsBAL.GetUserPermissionsOverFacturak()

            If Not FacturakPermissions Is Nothing Then
                ' Indices 0 to 4 enable Nuevo, Editar, preview, addenda and CFD generation in that
                ' order. Other buttons, such as delete and the complement buttons, are not touched
                ' here.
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
    ''' Refreshes everything the list depends on: the operation-type combo, the folio warnings, the
    ''' list of series ids, the pending table, the payment helper and the grid view. Any exception
    ''' is shown and the previous data stays bound.
    ''' </summary>
    Private Sub InitData()
        Try
            'Tabla de Tipos de Comprobante
            Dim bookList As List(Of CLS_TipoComprobanteInfo) = New CLS_TipoComprobanteBAL().GetTiposComprobante()

            Dim fillCombo As DevExpress.XtraEditors.Controls.ComboBoxItemCollection = Me.cmbOperacionType.Properties.Items
            fillCombo.BeginUpdate()
            fillCombo.Clear()
            For Each tipoComprobante As CLS_TipoComprobanteInfo In bookList
                fillCombo.Add(tipoComprobante.Descripcion)
            Next
            fillCombo.EndUpdate()

            'Tabla de Series de Comprobantes.
            Dim serieBal As New CLS_SerieBAL
            Dim series As List(Of CLS_SerieInfo) = serieBal.GetSeriesComprobantes()

            'Alert del folio
            If IsNothing(gGeneralConfig) Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            ' Folio warnings are shown only for versions other than CFDI40.
            If gGeneralConfig.CFDVersion <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                For Each Serie As CLS_SerieInfo In series
                    Dim SerieInfo As CLS_SerieInfo = serieBal.GetSerie(Serie.Id)
                    ' The threshold is 90% of LastFolio, rounded by CInt. For example, LastFolio
                    ' 1000 gives 900, and the warning appears only when NextFolio is exactly 901,
                    ' reporting 100 folios left. LastFolio 1005 gives 904.5, which rounds to 904.
                    Dim lastIfolio As Integer = CInt(-(SerieInfo.LastFolio * 0.1) + SerieInfo.LastFolio)
                    If lastIfolio = SerieInfo.NextFolio - 1 Then
                        MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", SerieInfo.Serie.ToString().Trim(), (SerieInfo.LastFolio - lastIfolio)), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Next
            End If
            ' newList collects the ids of series whose type is not Anticipos. It is the only
            ' series filter the pending query receives.
            Dim newList As List(Of Integer) = New List(Of Integer)()

            'Series Diferentes a Anticipos
            For Each Serie As CLS_SerieInfo In series
                For Each tipo As CLS_TipoComprobanteInfo In bookList
                    ' A series whose OperationType matches no listed type is left out, so its
                    ' operations never appear here.
                    If tipo.TipoOperacion <> TipoOperacion.Anticipos AndAlso Serie.OperationType = tipo.Id Then
                        newList.Add(Serie.Id)
                    End If
                Next
            Next

            Dim ControlOperacion As New CLS_OperacionBAL
            ' Campos adds the configured extra columns to the query. An empty Campos requests only
            ' the base columns.
            Dim tableOfOperationBook As DataTable = ControlOperacion.GetOperacionesPendientesTable(Campos, newList)

            dtOperationTable = tableOfOperationBook

            RecepcionDePagos = New CLS_RecepcionPagos
            RecepcionDePagos.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
            RecepcionDePagos.SplashScreenManager1 = SplashScreenManager1
            LoadGridDataSource()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub LoadGridDataSource()
        Try
            ' The source is set to Nothing and messages are pumped before the new view is bound,
            ' so the grid lets go of the old view first.
            Me.GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dataView As DataView = New DataView(Me.dtOperationTable)
            ' For example, with ViewSeries "'A','B'" the filter becomes "(isGenerated<>1 or
            ' isGenerated is null)  and Serie in ('A','B')". The null test keeps rows that were
            ' never marked.
            dataView.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(Me.ViewSeries <> "", String.Format(" and Serie in ({0})", Me.ViewSeries), "")

            Me.GridControl1.DataSource = dataView
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' "/" yields a Double, and assigning it to Top or Left rounds it to an Integer. For example,
    ''' height 601 and control 100 give 300.5 - 50 = 250.5, which becomes 250.
    ''' </summary>
    Private Sub CenterControls()
        Me.XtraProgressControl1.Top = (Me.ClientSize.Height / 2) - (Me.XtraProgressControl1.Height / 2)
        Me.XtraProgressControl1.Left = (Me.ClientSize.Width / 2) - (Me.XtraProgressControl1.Width / 2)
    End Sub

    ''' <summary>
    ''' Turns the configured FieldsOperation into the select list in Campos and one
    ''' currency-formatted grid column per entry. Load calls it once.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()

        Try

            Dim ctrlConfigGrl As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL
            Dim cfgGrlInf As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = ctrlConfigGrl.LoadGeneralConfiguracion()

            FieldOperation = cfgGrlInf.FieldsOperation

            If Me.FieldOperation <> "" Then
                Dim StringSplitFieldOperation() As String = FieldOperation.Split("|")

                For i As Integer = 0 To StringSplitFieldOperation.Count - 1
                    Dim gridColumn As New DevExpress.XtraGrid.Columns.GridColumn
                    ' Each entry must hold "expression&alias". The part before "&" goes into the
                    ' query and the part after becomes the column's field name and caption.
                    Dim StringSplitFields() As String = StringSplitFieldOperation(i).Split("&")

                    ' For example, "Importe&Monto|Saldo&Pendiente" builds Campos as "Importe as
                    ' Monto,Saldo as Pendiente", and the comma is added only after the first
                    ' entry.
                    Campos = Campos & String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), StringSplitFields(0), StringSplitFields(1))

                    gridColumn.FieldName = StringSplitFields(1)
                    gridColumn.Caption = StringSplitFields(1)
                    ' Every extra column gets currency format with two decimals, whatever the
                    ' source type.
                    gridColumn.SummaryItem.DisplayFormat = "{0:c2}"
                    gridColumn.DisplayFormat.FormatString = "{0:c2}"
                    gridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(gridColumn)
                Next
            End If
        Catch ex As Exception
            ' Any error, such as an entry without "&", ends the method silently. Columns and
            ' Campos parts added before the bad entry stay in place.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Creates or verifies the book structures for the foreign-trade complement and its catalogs,
    ''' fills each catalog, and attaches help lookups to address fields, all behind a wait form.
    ''' </summary>
    Private Sub CCE()

        Dim bookCce As New cceUtils
        Dim appName As String = "Facturak"
        Dim bookToCreate As New List(Of CLS_BookStructure)

        Dim assemblyStructures As New AssemblyStructures.CLS_eFacturacion

        Dim cceComExt As New Complementos.CLS_ComercioExteriorBAL
        Dim cceCompMercanciaCtrl As New Complementos.CLS_MercanciaBAL

        Dim cceDescEspecifCtrl As New Complementos.CLS_DescripcionEspecificaBAL

        Dim cceCodPstDefault As New BookDeAyudas.cceCodigosPostales
        Dim cceColoniasDefault As New BookDeAyudas.cceColonias
        Dim cceEstadosDefault As New BookDeAyudas.cceEstado
        Dim cceFraccArancelariaDefault As New cceFraccionArancelaria
        Dim cceIncotermsDefault As New cceIncoterm
        Dim cceLocalidadesDefault As New BookDeAyudas.cceLocalidades
        Dim cceMonedaDefault As New cceMoneda
        Dim cceMunicipiosDefault As New BookDeAyudas.cceMunicipio
        Dim ccePaisesDefault As New BookDeAyudas.ccePais
        Dim cceUnidadMedidaDefault As New cceUnidadMedida

        ' These two books get help lookups on their country, state, municipality, neighborhood,
        ' locality and postal code fields in the loop below.
        Dim bookAyudasAlert As String() = {"eFact_CompanyInfo", "eFact_Sucursales"}

        ' The wait form is shown before Try so that Finally can always close it, even when a
        ' structure or fill call throws.
        SplashScreenManager.ShowForm(Me, GetType(WaitForm1), True, True, False)
        Try
        SplashScreenManager.Default.SetWaitFormDescription("Creando Books para Complemento Comercio Exterior")

        'Complemento Comercio Exterior
        bookToCreate.Add(cceComExt.GetBookStructure(appName))
        bookToCreate.Add(cceCompMercanciaCtrl.GetBookStructure(appName))
        bookToCreate.Add(cceDescEspecifCtrl.GetBookStructure(appName))

        bookToCreate.Add(cceCodPstDefault.GetBookStructure(appName))
        bookToCreate.Add(cceColoniasDefault.GetBookStructure(appName))
        bookToCreate.Add(cceEstadosDefault.GetBookStructure(appName))
        bookToCreate.Add(cceFraccArancelariaDefault.GetBookStructure(appName))
        bookToCreate.Add(cceIncotermsDefault.GetBookStructure(appName))
        bookToCreate.Add(cceLocalidadesDefault.GetBookStructure(appName))
        bookToCreate.Add(cceMonedaDefault.GetBookStructure(appName))
        bookToCreate.Add(cceMunicipiosDefault.GetBookStructure(appName))
        bookToCreate.Add(ccePaisesDefault.GetBookStructure(appName))
        bookToCreate.Add(cceUnidadMedidaDefault.GetBookStructure(appName))

        ' Structures are verified or created before any FillHelpBook call, because filling needs
        ' the books to exist.
        assemblyStructures.VerifyStruct(bookToCreate, SplashScreenManager.Default)

        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Codigo Postal")
        ' The fills run one catalog at a time, and the wait form's text is updated first so the
        ' user can see which book is loading.
        cceCodPstDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Colonias")
        cceColoniasDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Estado")
        cceEstadosDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Fraccion Arancelia")
        cceFraccArancelariaDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Incoterm")
        cceIncotermsDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Localidad")
        cceLocalidadesDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Moneda")
        cceMonedaDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Municipio")
        cceMunicipiosDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Pais")
        ccePaisesDefault.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Unidad Medida")
        cceUnidadMedidaDefault.FillHelpBook()

        SplashScreenManager.Default.SetWaitFormDescription("Creando ayuda")

        'Creating and verifying help Fields---eExportacion
        For Each str As String In bookAyudasAlert

            ' GetorCreateHelp on each catalog supplies the help that is attached to the named
            ' field of the current book.
            Call bookCce.VerifyHelpInField(str, "Pais", ccePaisesDefault.GetorCreateHelp)
            Call bookCce.VerifyHelpInField(str, "Estado", cceEstadosDefault.GetorCreateHelp)
            Call bookCce.VerifyHelpInField(str, "Municipio", cceMunicipiosDefault.GetorCreateHelp)
            Call bookCce.VerifyHelpInField(str, "Colonia", cceColoniasDefault.GetorCreateHelp)
            Call bookCce.VerifyHelpInField(str, "Localidad", cceLocalidadesDefault.GetorCreateHelp)
            Call bookCce.VerifyHelpInField(str, "CodigoPostal", cceCodPstDefault.GetorCreateHelp)

        Next
        ' The client book gets only the country help.
        bookCce.VerifyHelpInField("eClient", "Pais", ccePaisesDefault.GetorCreateHelp)

        'Creating and verifying help Fields---eMoneda
        cceComExt.ChangeHelpMoneda()

        Finally
            SplashScreenManager.CloseForm()
        End Try

    End Sub

    ''' <summary>
    ''' Opens xFEC590010 with the series and document number of the single checked pre-invoice, then
    ''' clears the checks and reloads the list.
    ''' </summary>
    Private Sub RelacionadosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RelacionadosBarButtonItem.ItemClick

        Try

            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos," & vbCrLf & _
                "Debe seleccionar únicamente una pre-factura a relacionar." & vbCrLf & _
                "No se realizará ninguna acción.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TempGridCheckMarksSelection.ClearSelection()
                Exit Sub

            End If

            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim NumDoc As Double
                Dim Serie As String
                ' NumDoc is a Double here and is passed as such to GetOperacion and to
                ' OperationId.
                NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                Dim Operationinfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, NumDoc)

                Dim tipoComprobante As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                Dim tipoComprobanteinfo As New CLS_TipoComprobanteInfo

                tipoComprobanteinfo = tipoComprobante.GetTipoComprobante(serieInfo.OperationType)
                ' A voucher type with TipoOperacion 0 stops the handler with a message before the
                ' form opens.
                If tipoComprobanteinfo.TipoOperacion = 0 Then
                    MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' A series with BookId zero or less opens nothing and shows no message.
                If serieInfo.BookId > 0 Then
                    Dim formOperacion As New xFEC590010
                    formOperacion.SerieInfo = serieInfo
                    formOperacion.OperationId = NumDoc
                    formOperacion.ShowDialog()
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every checked pre-invoice after one confirmation, stepping the progress bar for
    ''' each. With nothing checked it does nothing and shows no message.
    ''' </summary>
    Private Sub EliminarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show("Desea eliminar las Prefacturas Seleccionadas?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim NumDoc As Double
                    Dim Serie As String

                    Me.XtraProgressControl1.Visible = True
                    Me.XtraProgressControl1.BringToFront()
                    Me.XtraProgressControl1.Reset()
                    Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    ' An exception on any row ends the loop. Rows deleted before it stay
                    ' deleted; the Catch shows the message and reloads the grid.
                    For c As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1

                        NumDoc = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(c), DataRowView)("num_doc")
                        Serie = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(c), DataRowView)("serie"))

                        Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(Serie)
                        ' Each row is deleted by its series' BookId and its document number, so
                        ' the serie must resolve to a series with a valid book.
                        Call New CLS_OperacionBAL().Delete(serieInfo.BookId, NumDoc)
                        Me.XtraProgressControl1.PerformStep()

                        Application.DoEvents()

                    Next
                    Me.XtraProgressControl1.Visible = False
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    ' The list is reloaded from the database so that deleted operations disappear.
                    InitData()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
            InitData()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Opens xFED100010 for the single checked row, passing the document number and the serie name.
    ''' </summary>
    Private Sub PagoTerceroBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagoTerceroBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            Dim OperacionID As Integer
            OperacionID = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim serie As String = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

            Using EditForm As New xFED100010
                EditForm.OperationID = OperacionID
                EditForm.SerieName = serie
                EditForm.ShowDialog()
            End Using

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same xFED100010 form with the same two values, the checked row's document number
    ''' and serie name.
    ''' </summary>
    Private Sub LeyendasBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles LeyendasBarButtonItem.ItemClick
        Try
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," & vbCrLf & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento." & vbCrLf & _
                    "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
            End If

            Dim operacionId As Integer
            operacionId = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            Dim serie As String = CStr(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

            Using editForm As New xFED100010()
                editForm.OperationID = operacionId
                editForm.SerieName = serie
                editForm.ShowDialog()
            End Using
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
