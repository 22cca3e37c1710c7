' Lists pending pre-invoices in a check-mark grid and drives every action on them: creating,
' editing, previewing, deleting, attaching addenda and complements, and generating electronic
' vouchers from the ticked rows. Load reads permissions, builds the extra select fields into
' Campos, then InitData fills dtOperationTable with pending operations from series whose voucher
' type isn't PrefacturaPendientePAgo, and LoadGridDataSource shows it through a DataView that
' hides generated rows. Most single-document handlers read num_doc and serie from one ticked row,
' resolve the series with GetSeriesBySerie, load the operation with GetOperacion and open a
' dialog. Generation marks rows IsGenerated in the shared table so the rebuilt view drops them,
' and handlers clear the ticks when they finish.
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
Imports DevExpress.XtraPivotGrid.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Public Class xFEC501010
    ''' <summary>
    ''' Created in Load only after the first InitData call, so it is Nothing while that call runs.
    ''' Handlers read SelectedCount and cast GetSelectedRow(i) to DataRowView to get the num_doc and
    ''' serie columns.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' InitData fills it, LoadGridDataSource wraps it in a filtered DataView, and bbtnCFD writes
    ''' IsGenerated into its rows through that view. Generated rows therefore drop out on the next
    ''' LoadGridDataSource call without another query.
    ''' </summary>
    Private dtOperationTable As DataTable
    ''' <summary>
    ''' Indexed 0 to 4 by LoadUserPermissions to enable the five main buttons. While it is Nothing
    ''' those buttons keep their current Enabled state.
    ''' </summary>
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    Public Property ViewOperation() As String
    ''' <summary>
    ''' Goes verbatim into the In list of the grid's RowFilter, so it must already be in DataView
    ''' expression syntax, for example 'A','B' for two string series. An empty value applies no
    ''' series filter.
    ''' </summary>
    Public Property ViewSeries() As String
    ''' <summary>
    ''' Set from the general configuration by VerifyExtraColumnsOfOperation. It holds entries
    ''' separated by "|", and each entry is "expression&amp;alias".
    ''' </summary>
    Public Property FieldOperation() As String


    ''' <summary>
    ''' Looks for the first emission voucher type whose TipoOperacion is PrefacturaPendientePAgo and
    ''' passes its Id as text. If no type matches, an empty string is passed.
    ''' </summary>
    Private Sub bbtnNuevo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        Dim nOperationType As String = String.Empty
        Dim tipocomprobantebusinesslayer As New CLS_TipoComprobanteBAL
        Dim TiposComprobante = tipocomprobantebusinesslayer.GetTiposComprobanteParaEmision
        For Each TipoComprobante As CLS_TipoComprobanteInfo In TiposComprobante
            If TipoComprobante.TipoOperacion = TipoOperacion.PrefacturaPendientePAgo Then
                nOperationType = TipoComprobante.Id.ToString
                Exit For
            End If
        Next
        PerformMenuNuevaOperacionClick(nOperationType, String.Empty)

        ' After the new-operation flow returns, the ticks are cleared and the whole list is
        ' re-read so the new document can appear.
        TempGridCheckMarksSelection.ClearSelection()
        InitData()
    End Sub

    ''' <summary>
    ''' Any exception is swallowed, so a layout save error never keeps the form from closing.
    ''' </summary>
    Private Sub xFEC500110_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ModGlobal.SaveDevexpressLayout(Me, GridView1)
        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The order matters here. The extra columns must exist before InitData because InitData passes
    ''' Campos to the query, the check-mark helper is attached after the grid has data, and the
    ''' saved layout is restored last so it overrides the defaults set above.
    ''' </summary>
    Private Sub xFEC500110_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Me.Name
        LoadUserPermissions()
        VerifyExtraColumnsOfOperation()
        InitData()
        TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(GridView1)
        XtraProgressControl1.Visible = False
        GridView1.ShowFindPanel()
        CenterControls()
        ' Every column, including those added by VerifyExtraColumnsOfOperation, filters by
        ' "contains" in its auto-filter row.
        Dim CountGridColumn As Integer = GridView1.Columns.Count
        For index As Integer = 0 To CountGridColumn - 1
            GridView1.Columns(index).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Next
        ' Restored after the filter setup, so a saved layout wins over the defaults set in this
        ' method.
        ModGlobal.RestoreDevexpressLayout(Me, GridView1)
    End Sub


    ''' <summary>
    ''' Needs exactly one ticked row. The editor opens only when the series has a BookId above zero,
    ''' and on BookId zero or below nothing happens and the tick stays set.
    ''' </summary>
    Private Sub bbtnEditar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick

        Try

            ' With zero ticks this returns at once. With more than one, the ticks are cleared as
            ' well so the next attempt starts from an empty selection.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para editar,{0}" & _
                "Debe seleccionar únicamente una pre-factura a editar.{0}No se realizará ninguna acción.", vbCrLf), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' num_doc is converted implicitly to Integer. If the row isn't a DataRowView the
                ' indexer throws, and the Catch below shows the message.
                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                Dim serieBAL As New CLS_SerieBAL
                Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)
                Dim OperacionBusinessLayer As New CLS_OperacionBAL
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)

                Dim xFEC501011 As xFEC501011
                ' The editor receives the series BookId with the document number and is limited to
                ' that one document. Closing it clears the ticks and re-reads the list so changes
                ' show.
                If (serieInfo.BookId > 0) Then
                    xFEC501011 = New xFEC501011
                    xFEC501011.BookId = serieInfo.BookId
                    xFEC501011.DocumentNumber = lngNumDoc
                    xFEC501011.OnlyOneDocument = True
                    xFEC501011.ShowDialog()
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If


            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the preview of one ticked pre-invoice, stamped with the current time as its invoice
    ''' date.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim OperacionBusinessLayer As New CLS_OperacionBAL
            Dim TPCOperacion As CLS_OperacionInfo
            Dim SeriesBusinessLayer As New CLS_SerieBAL

            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

            ' The progress control is shown before the selection checks. The Finally block hides
            ' it again and clears the ticks on every exit, including the early Returns.
            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()


            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Visualizar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para visualizar,{0}" & _
                "Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim lngNumDoc As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))


                Dim serieInfo As CLS_SerieInfo = SeriesBusinessLayer.GetSeriesBySerie(strSerie)
                ' The voucher type comes from the series' OperationType and is attached to the
                ' operation before the preview, so the preview selector sees the same type it is
                ' given separately.
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)
                TPCOperacion = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)
                ' The preview uses the current moment, not the date chosen during generation in
                ' bbtnCFD.
                TPCOperacion.InvoiceDate = Now

                TPCOperacion.TipoComprobante = TipoComprobanteInfo
                CLS_FacturaPreview.ShowPreviewSelector(TPCOperacion, serieInfo, TipoComprobanteInfo)

                XtraProgressControl1.PerformStep()
                Application.DoEvents()
            Else
                MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
            End If
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}",
                                          ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the addenda editor for one ticked pre-invoice. The shared bEnableEvents flag makes a
    ''' second click ignored while the first is still running.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            ' Cleared before the Try so the Finally block can always restore it, even after the
            ' early Returns inside.
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para addenda.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para addenda,{0}" & _
                    "Debe seleccionar únicamente una pre-factura para agregar addenda.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return
                ElseIf Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

                    Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                    Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                    Dim serieBAL As New CLS_SerieBAL
                    Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)

                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

                    Dim OperacionBusinessLayer As New CLS_OperacionBAL
                    Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)
                    ' This must come before SelectAddenda, which reads
                    ' TipoComprobante.TipoOperacion from the operation.
                    OperacionInfo.TipoComprobante = TipoComprobanteInfo
                    ' An addenda is chosen by the receiver's RFC, the operation type and the order
                    ' number, the same key bbtnCFD uses during generation.
                    Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, OperacionInfo.TipoComprobante.TipoOperacion, OperacionInfo.NumeroOrden)
                    CLS_Addenda.PerformAddendaEditForm(OperacionInfo, AddendaInfo)

                Else
                    MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}",
                                              ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Generates electronic vouchers for every ticked pre-invoice in tick order. Each row goes
    ''' through checks in turn: series allowed, invoice date not before the process month, client
    ''' and product accounts under CFDI33, and a non-empty detail. Rows that fail are skipped, while
    ''' a cancelled PUE prompt, a missing payment account or an exception stops the whole run.
    ''' Generated rows are marked IsGenerated, can be posted to CxC, and the grid is rebuilt at the
    ''' end.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        ' Set to 1 only once the voucher was created. It decides whether the row is marked
        ' generated and posted.
        Dim i As Integer = 0
        Dim Fha_Factura As Date
        Dim clienteInfo As CLS_ClientInfo
        Dim clienteBDL As New Client
        Dim ProductoInfo As New CLS_ProductoInfo
        Dim ProductoBusinessLayer As New CLS_ProductoBAL
        Dim CveProd As String = ""
        ' Reset to True only for CFDI33 rows that reach the product check. After the loop its last
        ' value decides whether the summary message appears, so if the last checked row had a
        ' product without an account, no summary is shown even when earlier rows were generated.
        Dim ValidProd As Boolean = True
        ' Set when any row is skipped for a date before the process month. It only changes the
        ' summary wording.
        Dim FechaAnteriorToAñoMesProceso As Boolean = False

        Try

            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim CLS_OperacionBusinessLayer As New CLS_OperacionBAL
                Dim serieBAL As New CLS_SerieBAL
                Dim tipocomprobantebusinesslayer As New CLS_TipoComprobanteBAL

                Dim TPCOperacion As CLS_OperacionInfo
                Dim serieInfo As CLS_SerieInfo
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo

                Dim dr As DialogResult
                Dim xFEC520010 As xFEC520010


                Dim MinetraConfigBusinessLayer As New CLS_GeneralConfigBAL
                Dim GeneralConfigInfo As CLS_GeneralConfigInfo = MinetraConfigBusinessLayer.LoadGeneralConfiguracion
                ' Throwing here lands in the handler's Catch, which shows the text, and nothing is
                ' generated.
                If GeneralConfigInfo Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                ' When the option is on, the date dialog picks the invoice date. Its SelectedDate
                ' is read even on cancel, but it is only used when the result is OK. Without the
                ' option the date is now and the result is forced to OK.
                If GeneralConfigInfo.MostrarFhaGenerarCFD Then
                    Fha_Factura = Date.Now

                    xFEC520010 = New xFEC520010
                    dr = xFEC520010.ShowDialog(Me)
                    Fha_Factura = xFEC520010.SelectedDate
                    xFEC520010.Dispose()
                Else
                    dr = Windows.Forms.DialogResult.OK
                    Fha_Factura = Date.Now
                End If

                Dim ConnectionString As String = GetSinfConnectionString()


                ' A cancelled date dialog ends the run with nothing generated, and the Finally
                ' block still clears the ticks.
                If dr = Windows.Forms.DialogResult.OK Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()


                    ' Loads MesProceso and AnioProceso before any row is checked. If that fails,
                    ' the exception reaches the Catch below and no row is processed.
                    cargaVariableGlobales()
                    ' Indexes into the ticked rows. Rows marked IsGenerated during the loop stay
                    ' ticked until ClearSelection runs after it, so indexes stay stable.
                    For index As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("num_doc"))
                        Dim Serie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("serie"))

                        serieInfo = serieBAL.GetSeriesBySerie(Serie)

                        ' A message appears for each ticked row of such a series. These rows, like
                        ' those skipped by the later checks, don't advance the progress bar, so it
                        ' can stop short of its maximum.
                        If serieInfo.OmitirFactura Then
                            MessageBox.Show("Esta serie no está configurada para generar facturas.")
                            Continue For
                        End If


                        TipoComprobanteInfo = tipocomprobantebusinesslayer.GetTipoComprobante(serieInfo.OperationType)

                        TPCOperacion = CLS_OperacionBusinessLayer.GetOperacion(serieInfo, NumDoc)
                        TPCOperacion.InvoiceDate = Fha_Factura
                        TPCOperacion.TipoComprobante = TipoComprobanteInfo

                        ' The limit is midnight on day one of the process month. For example, with
                        ' MesProceso 5 the limit is the first of month 5, so an invoice dated in
                        ' month 4 is skipped without a message and only the summary wording
                        ' changes. A MesProceso outside 1 to 12 makes this constructor throw,
                        ' which ends the run.
                        If TPCOperacion.InvoiceDate < New Date(AnioProceso, MesProceso, 1) Then
                            FechaAnteriorToAñoMesProceso = True
                            Continue For
                        End If


                        ' The client is found by the receiver's RFC. If the lookup returns
                        ' Nothing, the next line throws and the run ends, but rows generated
                        ' before it remain generated.
                        clienteInfo = clienteBDL.GetClient(TPCOperacion.Receptor.Rfc)

                        ' The client account is required only under CFDI33. A failing row gets its
                        ' own message, built from the series and number run together, for example
                        ' "A15".
                        If String.IsNullOrEmpty(clienteInfo.CveCtaContable) AndAlso GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            MessageBox.Show("El Cliente " & clienteInfo.RFC & " no Tiene una CveCtaContable. Prefactura: " & Serie & NumDoc, "Clientes", MessageBoxButtons.OK)
                            Continue For
                        End If


                        ' A pre-invoice with no detail lines is skipped without a message and
                        ' without a progress step.
                        If TPCOperacion.Detalle.Count > 0 Then

                            ' Validar los productos x Cuenta Contable
                            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                ' This table is fetched again for every CFDI33 row. Each detail
                                ' line's Identificacion is looked up as Clave in it.
                                Dim dtSinCta As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                ValidProd = True
                                For xDet1 As Integer = 0 To TPCOperacion.Detalle.Count - 1
                                    Dim Filtrado As DataRow() = dtSinCta.Select("Clave='" & TPCOperacion.Detalle(xDet1).Identificacion.ToString & "'")
                                    If Not IsNothing(Filtrado) AndAlso Filtrado.Length > 0 Then
                                        ' Only the last product that matches is kept. For example,
                                        ' if products B and C both lack an account, the message
                                        ' names C.
                                        CveProd = TPCOperacion.Detalle(xDet1).Identificacion.ToString
                                        ValidProd = False
                                    End If
                                Next
                            End If

                            'Validaciones del detalle y producto
                            If ValidProd Then

                                Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(TPCOperacion.Receptor.Rfc, TPCOperacion.TipoComprobante.TipoOperacion, TPCOperacion.NumeroOrden)


                                Dim CFDITemp As CLS_ComprobanteInfo

                                ' Applies only when all three hold: CFDI33, a voucher of type CFDI
                                ' and payment method PUE. Answering No, or leaving the bank
                                ' account empty, returns from the whole handler, so the remaining
                                ' ticked rows are not processed and the summary isn't shown.
                                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso TPCOperacion.TipoComprobante.TipoCfd = TypeCFD.CFDI AndAlso TPCOperacion.MetodoPago = "PUE" Then
                                    Dim dialogResult As Object = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?",
                                        "Pago",
                                        MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Question)
                                    TPCOperacion.GenPago = IIf(dialogResult = Windows.Forms.DialogResult.Yes, True, False)

                                    If dialogResult = Windows.Forms.DialogResult.Yes Then
                                        If String.IsNullOrEmpty(TPCOperacion.CveCtaContablePago) Then
                                            ' A throwaway ButtonEdit carries the value picked in
                                            ' the account help. RecepcionDePagos is the field
                                            ' InitData builds, so InitData must have run first.
                                            Dim cuenta As New ButtonEdit
                                            RecepcionDePagos.AyudaCuentasPago(cuenta)

                                            If cuenta.EditValue IsNot Nothing Then
                                                TPCOperacion.CveCtaContablePago = cuenta.EditValue
                                            Else
                                                MessageBox.Show("Debe seleccionar una cuenta de banco para el pago.")
                                                Return
                                            End If

                                        End If
                                    Else
                                        Return
                                    End If
                                End If

                                i = 0
                                ' A Nothing result leaves i at 0, so the row isn't marked or
                                ' posted, but it still advances the progress bar below.
                                CFDITemp = CLS_OperacionBusinessLayer.CreateCfdWithLorvavexLibrary2(TPCOperacion, AddendaInfo)

                                If Not CFDITemp Is Nothing Then
                                    Dim ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}
                                    ' The second and third arguments follow the print and mail
                                    ' settings. Both on sends True twice, mail only sends False
                                    ' then True, and print only sends True then False. If neither
                                    ' setting is on, the voucher is neither printed nor sent.
                                    If gGeneralConfig.SeEnviaAlGenerar = True Or gGeneralConfig.SeImprimeAlGenerar = True Then
                                        If GeneralConfigInfo.SeEnviaAlGenerar = True And gGeneralConfig.SeImprimeAlGenerar = True Then
                                            ComprobanteBAL.PrintAndSendByMail(CFDITemp, True, True)
                                        Else
                                            If gGeneralConfig.SeEnviaAlGenerar = True Then
                                                ComprobanteBAL.PrintAndSendByMail(CFDITemp, False, True)
                                            Else
                                                ComprobanteBAL.PrintAndSendByMail(CFDITemp, True, False)
                                            End If
                                        End If
                                    End If

                                    ' Set whenever the voucher was created, whether or not it was
                                    ' printed or sent.
                                    i = 1
                                End If


                                If i > 0 Then
                                    ' Written through the shared DataRowView, this changes the row
                                    ' in dtOperationTable itself. The view rebuilt by
                                    ' LoadGridDataSource after the loop then filters it out.
                                    TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("IsGenerated") = 1

                                    ' Posting needs the folio assigned during generation, so it
                                    ' must stay after CreateCfdWithLorvavexLibrary2. CFDI types
                                    ' are posted as invoices with "F", and credit-note types with
                                    ' "N". Other types are not posted. Each posting result is
                                    ' shown in its own message.
                                    If GeneralConfigInfo.CxCContabilizaAutomatica Then
                                        Dim resp As String = ""
                                        Dim Contabiliza As New CLS_ContabilizaBAL
                                        Dim Book_id As Integer = serieInfo.BookId
                                        Dim Folio As Integer = TPCOperacion.FolioNumber

                                        ' The document is read back by series and folio, so
                                        ' posting sees the data stored during generation rather
                                        ' than the in-memory operation.
                                        Dim MinetraDocument = Contabiliza.ObtenInfoFACTURA(serieInfo.Serie, Folio)

                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.CFDI Then
                                            resp = Contabiliza.ContabilizaFactura("F", MinetraDocument)
                                            System.Windows.Forms.MessageBox.Show("CxC Contabilización Factura: " & resp, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If

                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(serieInfo.OperationType).TipoCfd = TypeCFD.CFDCREDIT Then
                                            resp = Contabiliza.ContabilizaNotaDeCredito("N", MinetraDocument)
                                            System.Windows.Forms.MessageBox.Show("CxC Contabilización Nota de Crédito: " & resp, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                End If
                                ' Steps only for rows that reach generation, whatever its result.
                                XtraProgressControl1.PerformStep()
                                Application.DoEvents()

                            Else

                                MessageBox.Show("El Producto " & CveProd & vbCrLf & " no tiene Configurado una CveCtaContable. Pre-Factura: " & Serie & NumDoc, "Productos", MessageBoxButtons.OK)
                            End If
                        Else
                            'Condición de detalle vacio
                        End If

                    Next
                    ' After the loop the progress bar is hidden, the ticks are cleared and the
                    ' grid is rebuilt from the updated table, so generated rows disappear.
                    XtraProgressControl1.Visible = False
                    TempGridCheckMarksSelection.ClearSelection()
                    LoadGridDataSource()

                    If ValidProd Then
                        Dim ResultString As String = "generado(s) correctamente"
                        Dim CFDString As String = String.Empty
                        Dim TestModeString As String = String.Empty
                        If FechaAnteriorToAñoMesProceso Then
                            ResultString = "Existen facturas que son anterior al Mes y Año en proceso"
                        End If

                        ' The prefix depends only on the numeric CFDVersion and the production
                        ' flag. Values 0 or 2 give "CFD(s)", 1 or 3 give "CFDi(s)" with a
                        ' test-mode warning added when not in production, and any other value
                        ' leaves the prefix empty. For example, 3, not in production and with one
                        ' date-skipped row gives "CFDi(s) Existen facturas ... . ESTE DOCUMENTO
                        ' ...".
                        If (GeneralConfigInfo.CFDVersion = 0 OrElse GeneralConfigInfo.CFDVersion = 2) Then
                            CFDString = "CFD(s)"
                        ElseIf (GeneralConfigInfo.CFDVersion = 1 OrElse GeneralConfigInfo.CFDVersion = 3) AndAlso GeneralConfigInfo.CFDIEnProduccion = False Then
                            CFDString = "CFDi(s)"
                            TestModeString = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
                        ElseIf (GeneralConfigInfo.CFDVersion = 1 OrElse GeneralConfigInfo.CFDVersion = 3) AndAlso GeneralConfigInfo.CFDIEnProduccion Then
                            CFDString = "CFDi(s)"
                        End If

                        MessageBox.Show(String.Format("{0} {1}. {2}",
                                                      CFDString,
                                                      ResultString,
                                                      TestModeString),
                                        "Presione el boton para continuar",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    End If

                End If

            Else
                MessageBox.Show("Debe seleccionar al menos un documento para generar.")
            End If

        Catch ex As Exception
            ' Any exception stops the remaining rows. Rows generated before it keep their
            ' IsGenerated mark in the table, but the grid isn't rebuilt on this path.
            MessageBox.Show(ex.Message & "")

        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick
        ' Exports what the grid shows, including its current filters and the extra columns, and
        ' opens the file.
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub searchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles searchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    ''' <summary>
    ''' Opens the notaries complement for one ticked row. Only num_doc is passed as the operation
    ''' id, without the series.
    ''' </summary>
    Private Sub NotariosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotariosBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else
                ' Reached only with exactly one tick. The Using block disposes the dialog once it
                ' closes.
                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Using xFEC860010 = New xFEC860010
                    xFEC860010.OperationId = lngNumDoc
                    xFEC860010.ShowDialog()
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the addenda handler, guarded by bEnableEvents, but it opens the used-vehicle
    ''' complement editor with no existing complement passed in.
    ''' </summary>
    Private Sub AutosUsadosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AutosUsadosBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return
                ElseIf Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

                    Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                    Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                    Dim serieBAL As New CLS_SerieBAL
                    Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)

                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

                    Dim OperacionBusinessLayer As New CLS_OperacionBAL
                    Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)
                    ' The voucher type is attached before the editor runs, in the same way as the
                    ' addenda handler.
                    OperacionInfo.TipoComprobante = TipoComprobanteInfo
                    CLS_VehiculosUsados.PerformComplementoVehiculoUsadoEditForm(OperacionInfo, Nothing)
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AutosUsadosBarButtonItem_ItemClick: {0}",
                                              ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same guard and lookup sequence as the used-vehicle handler, but it opens the new-vehicle
    ''' sale complement editor with no existing complement passed in.
    ''' </summary>
    Private Sub iComplementoAutosNuevos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles iComplementoAutosNuevos.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                    "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return
                ElseIf Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

                    Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                    Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                    Dim serieBAL As New CLS_SerieBAL
                    Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)

                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

                    Dim OperacionBusinessLayer As New CLS_OperacionBAL
                    Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)
                    OperacionInfo.TipoComprobante = TipoComprobanteInfo
                    CLS_VentaVehiculos.PerformComplementoVentaVehiculosEditForm(OperacionInfo, Nothing)
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AutosNuevosBarButtonItem_ItemClick: {0}",
                                              ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the partial-services complement dialog for one ticked row, passing only num_doc as the
    ''' operation id.
    ''' </summary>
    Private Sub ServiciosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ServiciosBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else
                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))

                Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBAL.GetBook(CLS_ServiciosParcialesBAL.BookName)
                Using ermserviciosParciales As New xFEC890010
                    With ermserviciosParciales
                        .OperationID = lngNumDoc
                        .ShowDialog()
                    End With
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the foreign-trade complement dialog for one ticked row. On first use, the books and
    ''' helps it needs are created beforehand.
    ''' </summary>
    Private Sub ComExtBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ComExtBarButtonItem.ItemClick
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else

                Dim bookAydCCE = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceCodigosPostales()
                ' The postal-code help book serves as the marker for the whole foreign-trade set.
                ' If it doesn't exist yet, CCE builds all thirteen book structures and their helps
                ' before the dialog opens.
                If Not bookAydCCE.BookIsCreated Then CCE()

                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))


                Dim serieBAL As New CLS_SerieBAL
                Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)
                Dim OperacionBusinessLayer As New CLS_OperacionBAL
                ' The operation is loaded only so its BookId can be passed to the dialog along
                ' with num_doc.
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)

                Using ermComercioExterior As New xFEC900010
                    With ermComercioExterior
                        .OperationID = lngNumDoc
                        .OperationBookID = OperacionInfo.BookId
                        .ShowDialog()
                    End With
                End Using


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the INE complement dialog for one ticked row, passing only num_doc as the operation
    ''' id.
    ''' </summary>
    Private Sub INEBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles INEBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else
                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))

                Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBAL.GetBook(CLS_INEBAL.BookName)
                Using ermComercioExterior As New xFEC960010
                    With ermComercioExterior
                        .OperationID = lngNumDoc
                        .ShowDialog()
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the payment reception dialog for one ticked row with num_doc and the operation's
    ''' BookId.
    ''' </summary>
    Private Sub PagosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagosBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else


                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                Dim serieBAL As New CLS_SerieBAL
                Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)
                Dim OperacionBusinessLayer As New CLS_OperacionBAL
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, lngNumDoc)
                OperacionInfo.TipoComprobante = TipoComprobanteInfo
                ' Inside this Using block the name RecepcionDePagos means the xFEC1020010 dialog,
                ' not the form field of the same name.
                Using RecepcionDePagos As New xFEC1020010
                    With RecepcionDePagos
                        .OperationID = lngNumDoc
                        .BookID = OperacionInfo.BookId
                        .ShowDialog()
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Defaults to the current month and year when the form is built. cargaVariableGlobales
    ''' replaces both from project variables before each generation run.
    ''' </summary>
    Private MesProceso As Integer = Now.Month
    Private AnioProceso As Integer = Now.Year
    ''' <summary>
    ''' Reads MesProceso and then AnioProceso from the Polizas project variables. If the second read
    ''' fails, MesProceso is already updated. Any exception, including a Nothing variable, goes back
    ''' to bbtnCFD, whose handler shows it and generates nothing.
    ''' </summary>
    Private Sub cargaVariableGlobales()
        Try
            Dim ProjectVariableBusinessLayer As New CLS_ProjectVariableBAL
            Dim ProjectVariableInfo As CLS_ProjectVariableInfo
            ProjectVariableInfo = ProjectVariableBusinessLayer.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            MesProceso = ProjectVariableInfo.NumeroValue

            ProjectVariableInfo = ProjectVariableBusinessLayer.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            AnioProceso = ProjectVariableInfo.NumeroValue
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Only the five buttons set here depend on permissions, and the delete and complement buttons
    ''' are not affected. A failure shows a message prefixed with the method name and leaves the
    ''' buttons as they were.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try

            Dim PermissionBusinessLayer As New CLS_PermissionBAL
            FacturakPermissions = PermissionBusinessLayer.GetUserPermissionsOverFacturak()

            If Not FacturakPermissions Is Nothing Then
                ' The permission positions map in order: new, edit, print preview, addenda,
                ' voucher generation.
                bbtnNuevo.Enabled = FacturakPermissions(0)
                bbtnEditar.Enabled = FacturakPermissions(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
                bbtnCFD.Enabled = FacturakPermissions(4)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}",
                                          ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' The extra select list built once at load by VerifyExtraColumnsOfOperation and passed on
    ''' every InitData call. It stays empty when no extra fields are configured.
    ''' </summary>
    Dim Campos As String = ""
    ''' <summary>
    ''' Rebuilt on every InitData call with the form's status bar item and splash manager. bbtnCFD
    ''' uses it for the bank account help.
    ''' </summary>
    Private RecepcionDePagos As CLS_RecepcionPagos
    ''' <summary>
    ''' Re-reads everything the grid depends on. It refills the voucher-type combo, warns about
    ''' series close to their last folio, collects the series ids to show, queries pending
    ''' operations with the extra fields, and rebuilds the grid view. Handlers call it after any
    ''' change that affects the database. An error only shows its message and leaves the previous
    ''' table in place.
    ''' </summary>
    Private Sub InitData()

        Try
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim lstTiposComprobante As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteBAL.GetTiposComprobante

            Dim myCmbItems As DevExpress.XtraEditors.Controls.ComboBoxItemCollection = cmbOperacionType.Properties.Items
            ' The combo holds only the descriptions, in the order the types are returned, and
            ' BeginUpdate and EndUpdate refill it in one pass.
            myCmbItems.BeginUpdate()
            myCmbItems.Clear()
            For Each ComprobanteInfo As CLS_TipoComprobanteInfo In lstTiposComprobante
                myCmbItems.Add(ComprobanteInfo.Descripcion)
            Next

            myCmbItems.EndUpdate()

            Dim SeriesBusinessLayer As New CLS_SerieBAL
            Dim lstSeriesComprobante As List(Of CLS_SerieInfo) = SeriesBusinessLayer.GetSeriesComprobantes()


            ' The shared configuration is loaded only once and reused by later calls and by
            ' bbtnCFD.
            If IsNothing(gGeneralConfig) Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If

            If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                For Each SerieComprobante As CLS_SerieInfo In lstSeriesComprobante
                    Dim serieInfo As CLS_SerieInfo = SeriesBusinessLayer.GetSerie(SerieComprobante.Id)

                    ' Ninety percent of LastFolio, converted to Integer. For example, LastFolio
                    ' 1000 gives 900, so the warning appears only when NextFolio is exactly 901
                    ' and reports 100 folios left. LastFolio 15 gives 13.5, which rounds to 14.
                    Dim foliosUsados As Integer = -(serieInfo.LastFolio * 0.1) + serieInfo.LastFolio
                    If foliosUsados = (serieInfo.NextFolio - 1) Then
                        MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", serieInfo.Serie.ToString.Trim, (serieInfo.LastFolio - foliosUsados)), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Next
            End If


            Dim lstSeriesDisponibles As New List(Of Integer)

            ' A series is shown only if its OperationType matches a voucher type that isn't
            ' PrefacturaPendientePAgo. For example, a series whose type is PrefacturaPendientePAgo
            ' is left out of the query.
            For Each SerieComprobante As CLS_SerieInfo In lstSeriesComprobante
                For Each Tipocomprobanteinfo As CLS_TipoComprobanteInfo In lstTiposComprobante
                    If Tipocomprobanteinfo.TipoOperacion <> TipoOperacion.PrefacturaPendientePAgo Then
                        If (SerieComprobante.OperationType = Tipocomprobanteinfo.Id) Then
                            lstSeriesDisponibles.Add(SerieComprobante.Id)
                        End If
                    End If
                Next
            Next

            Dim OperacionBusinessLayer As New CLS_OperacionBAL()
            ' Campos is added to the query's select list, so the aliases created by
            ' VerifyExtraColumnsOfOperation come back as columns that the added grid columns bind
            ' to by name.
            dtOperationTable = OperacionBusinessLayer.GetOperacionesPendientesTable(Campos, lstSeriesDisponibles)
            RecepcionDePagos = New CLS_RecepcionPagos With {.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem, .SplashScreenManager1 = SplashScreenManager1}

            LoadGridDataSource()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the grid to a fresh DataView over dtOperationTable. Clearing DataSource first and
    ''' pumping messages forces the grid to drop the old view.
    ''' </summary>
    Private Sub LoadGridDataSource()
        Try

            GridControl1.DataSource = Nothing

            System.Windows.Forms.Application.DoEvents()

            Dim ViewDataTable As New DataView(dtOperationTable)
            ' Rows with IsGenerated null or any value but 1 are shown. For example, ViewSeries
            ' 'A','B' gives "(isGenerated<>1 or isGenerated is null)  and Serie in ('A','B')".
            ViewDataTable.RowFilter = "(isGenerated<>1 or isGenerated is null) " & IIf(ViewSeries <> "", String.Format(" and Serie in ({0})", ViewSeries), "")
            GridControl1.DataSource = ViewDataTable

            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}",
                                          ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Runs once at load, so the progress control is centred for the starting size only. The Double
    ''' results are rounded into Integer, for example a 600-pixel-high client area and a 100-pixel
    ''' control give Top 250.
    ''' </summary>
    Private Sub CenterControls()
        XtraProgressControl1.Top = (Me.ClientSize.Height / 2) - (XtraProgressControl1.Height / 2)
        XtraProgressControl1.Left = (Me.ClientSize.Width / 2) - (XtraProgressControl1.Width / 2)
    End Sub
    ''' <summary>
    ''' Turns FieldOperation into the Campos select list and matching grid columns. For example,
    ''' "a.Monto&amp;Importe|b.Iva&amp;Impuesto" gives Campos "a.Monto as Importe,b.Iva as Impuesto"
    ''' and two columns bound to Importe and Impuesto. An entry without "&amp;" throws inside the
    ''' loop, and the empty Catch keeps the entries added before it.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            Dim minetraBusinessLayer As New CLS_GeneralConfigBAL
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = minetraBusinessLayer.LoadGeneralConfiguracion
            FieldOperation = GeneralConfigInfo.FieldsOperation
            If FieldOperation <> "" Then


                Dim strFields As String() = FieldOperation.Split("|"c)
                For count As Integer = 0 To strFields.Count - 1
                    Dim Column As New GridColumn
                    Dim fieldInfo As String() = strFields(count).Split("&"c)

                    ' A comma goes before every entry except the first. Because Campos is only
                    ' appended to, this method runs once, at load.
                    Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), fieldInfo(0), fieldInfo(1))
                    Column.FieldName = fieldInfo(1)
                    Column.Caption = fieldInfo(1)
                    ' Every extra column gets a currency format with two decimals, whatever its
                    ' data type.
                    Column.SummaryItem.DisplayFormat = "{0:c2}"
                    Column.DisplayFormat.FormatString = "{0:c2}"
                    Column.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(Column)


                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the thirteen book structures the foreign-trade complement uses (its three books and
    ''' ten help books) and verifies them together. It then fills each help book and links the helps
    ''' to the location fields of eFact_CompanyInfo, eFact_Sucursales and eClient. Structure
    ''' verification comes before any data load or help linking, and the splash form is closed in
    ''' Finally even when a step throws.
    ''' </summary>
    Private Sub CCE()
        Dim utl = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceUtils()
        Dim prcss = "Facturak"
        Dim listBookStruct = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        'Comercio Exterior
        Dim eFact = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion()
        Dim books As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ComercioExteriorBAL
        Dim bookMercancia As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_MercanciaBAL
        Dim bookDescripcionEspecifica As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL
        books = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ComercioExteriorBAL()
        bookMercancia = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_MercanciaBAL()
        bookDescripcionEspecifica = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL()

        'Helps
        Dim bookAydCodigoPostal = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceCodigosPostales()
        Dim bookAydColonias = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceColonias()
        Dim bookAydEstado = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceEstado()
        Dim bookAydFraccionArancelaria = New BookDeAyudas.cceFraccionArancelaria()
        Dim bookAydIncoterm = New BookDeAyudas.cceIncoterm()
        Dim bookAydLocalidad = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceLocalidades()
        Dim bookAydMoneda = New BookDeAyudas.cceMoneda()
        Dim bookAydMunicipio = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceMunicipio()
        Dim bookAydPais = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.ccePais()
        Dim bookAydUnidadMedida = New BookDeAyudas.cceUnidadMedida()

        Dim helpUnique = New String() {"eFact_CompanyInfo", "eFact_Sucursales"}

        ' Shown before the Try, so if showing it fails there is no form to close.
        SplashScreenManager.ShowForm(Me,
                          GetType(WaitForm1), True, True, False)
        Try

        SplashScreenManager.Default.SetWaitFormDescription("Creando Books para Complemento Comercio Exterior")

        'Books
        listBookStruct.Add(books.GetBookStructure(prcss))
        listBookStruct.Add(bookMercancia.GetBookStructure(prcss))
        listBookStruct.Add(bookDescripcionEspecifica.GetBookStructure(prcss))
        listBookStruct.Add(bookAydCodigoPostal.GetBookStructure(prcss))
        listBookStruct.Add(bookAydColonias.GetBookStructure(prcss))
        listBookStruct.Add(bookAydEstado.GetBookStructure(prcss))
        listBookStruct.Add(bookAydFraccionArancelaria.GetBookStructure(prcss))
        listBookStruct.Add(bookAydIncoterm.GetBookStructure(prcss))
        listBookStruct.Add(bookAydLocalidad.GetBookStructure(prcss))
        listBookStruct.Add(bookAydMoneda.GetBookStructure(prcss))
        listBookStruct.Add(bookAydMunicipio.GetBookStructure(prcss))
        listBookStruct.Add(bookAydPais.GetBookStructure(prcss))
        listBookStruct.Add(bookAydUnidadMedida.GetBookStructure(prcss))

        ' Every structure in the list is passed in a single call, together with the active splash
        ' form so it can report progress.
        eFact.VerifyStruct(listBookStruct, SplashScreenManager.Default)

        'Helps
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Codigo Postal")
        bookAydCodigoPostal.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Colonias")
        bookAydColonias.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Estado")
        bookAydEstado.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Fraccion Arancelia")
        bookAydFraccionArancelaria.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Incoterm")
        bookAydIncoterm.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Localidad")
        bookAydLocalidad.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Moneda")
        bookAydMoneda.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Municipio")
        bookAydMunicipio.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Pais")
        bookAydPais.FillHelpBook()
        SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book Unidad Medida")
        bookAydUnidadMedida.FillHelpBook()

        'Creando ayudas
        SplashScreenManager.Default.SetWaitFormDescription("Creando ayuda")
        ' The same six location helps are linked in both company-info and branch books. The client
        ' book gets only the country help.
        For Each itemBook In helpUnique
            utl.VerifyHelpInField(itemBook, "Pais", bookAydPais.GetorCreateHelp)
            utl.VerifyHelpInField(itemBook, "Estado", bookAydEstado.GetorCreateHelp)
            utl.VerifyHelpInField(itemBook, "Municipio", bookAydMunicipio.GetorCreateHelp)
            utl.VerifyHelpInField(itemBook, "Colonia", bookAydColonias.GetorCreateHelp)
            utl.VerifyHelpInField(itemBook, "Localidad", bookAydLocalidad.GetorCreateHelp)
            utl.VerifyHelpInField(itemBook, "CodigoPostal", bookAydCodigoPostal.GetorCreateHelp)
        Next

        utl.VerifyHelpInField("eClient", "Pais", bookAydPais.GetorCreateHelp)

        ' Runs last, after the help books exist and are filled.
        books.ChangeHelpMoneda()

        Finally
            SplashScreenManager.CloseForm()
        End Try
    End Sub

    ''' <summary>
    ''' Works only for one ticked row whose voucher type has an operation type configured, and only
    ''' when the series has a BookId above zero. An exception is shown in a message.
    ''' </summary>
    Private Sub RelacionadosBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RelacionadosBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}" & _
                "Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", vbCrLf), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' num_doc is read as Double here and passed unchanged to GetOperacion and to the
                ' dialog's OperationId.
                Dim dblNumDoc As Double = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                Dim serieBAL As New CLS_SerieBAL
                Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)
                Dim OperacionBusinessLayer As New CLS_OperacionBAL
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBusinessLayer.GetOperacion(serieInfo, dblNumDoc)

                Dim tipocomprobanteBusinessLayer As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
                TipoComprobanteInfo = tipocomprobanteBusinessLayer.GetTipoComprobante(serieInfo.OperationType)

                If TipoComprobanteInfo.TipoOperacion = TipoOperacion.SinOperacion Then
                    MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim xFEC590010 As xFEC590010
                If (serieInfo.BookId > 0) Then
                    xFEC590010 = New xFEC590010
                    xFEC590010.SerieInfo = serieInfo
                    xFEC590010.OperationId = dblNumDoc
                    xFEC590010.ShowDialog()
                    ' Once the dialog closes, the ticks are cleared and the list re-read. When
                    ' BookId is zero or below, neither happens.
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Asks once, then deletes every ticked pre-invoice by series BookId and num_doc. An exception
    ''' ends the loop with a message, documents deleted before it stay deleted, and the grid is
    ''' reloaded.
    ''' </summary>
    Private Sub EliminarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                If MessageBox.Show("Desea eliminar las Prefacturas Seleccionadas?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    ' Deletion acts on the database only, and dtOperationTable keeps its rows
                    ' until InitData re-reads it, so GetSelectedRow(index) stays valid for the
                    ' whole loop.
                    For index As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim dblNumDoc As Double = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("num_doc"))
                        Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(index), DataRowView)("serie"))

                        Dim serieBAL As New CLS_SerieBAL
                        Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(strSerie)


                        Dim OperacionBusinessLayer As New CLS_OperacionBAL
                        ' The delete is keyed by the series BookId and num_doc, so equal numbers
                        ' in different series refer to different documents.
                        OperacionBusinessLayer.Delete(serieInfo.BookId, dblNumDoc)

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False

                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The error path also hides the progress bar, clears the ticks and reloads, so rows
            ' already deleted vanish from the grid.
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the third-party payment dialog for one ticked row with num_doc and the series name.
    ''' </summary>
    Private Sub PagoTerceroBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagoTerceroBarButtonItem.ItemClick

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else


                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
                ' The series name is passed as text, so the dialog resolves the series itself.
                Using PagoTercerosForm As New xFED100010
                    With PagoTercerosForm
                        .OperationID = lngNumDoc
                        .SerieName = strSerie
                        .ShowDialog()
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same xFED100010 dialog, with the same num_doc and series values, as the
    ''' third-party payment handler.
    ''' </summary>
    Private Sub LeyendasBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles LeyendasBarButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}" & _
                "Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            Else


                Dim lngNumDoc As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim strSerie As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))

                Using PagoTercerosForm As New xFED100010
                    With PagoTercerosForm
                        .OperationID = lngNumDoc
                        .SerieName = strSerie
                        .ShowDialog()
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
