' Drives a payment-complement form: loading seeds the grid with an initial payment, then offers to
' add more complements while invoices still carry a balance. The factura button checks each
' operation's client account, accounting entry and balance, then generates a payment or
' regenerates an existing one for the complement in the last grid row. Saving builds a payment
' operation, stamps it, may generate the accounting voucher, and persists the payments and the
' operation. PagoList, PagoInfoExtra and PagoComplementoIds are kept parallel by index and are
' read by every handler, so all three must be added to together. Each handler opens the shared
' wait form only if it is not already visible and closes it in its Finally block.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Comprobantes.Fiscal.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports Procnasa.Access.eBook
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Comprobantes.Fiscal.Pagos10
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.XMLs
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.XMLs
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports Procnasa.Access.ProcnasaDB

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Wait form used by every handler; the visibility checks before each show and close let
    ''' handlers call each other, as the load loop does through PerformClick, without showing or
    ''' closing it twice.
    ''' </summary>
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' Runs only if bEnableEvents is true on entry; the Finally block always leaves it true, so a
    ''' failed load does not block later events.
    ''' </summary>
    Private Sub xFEC1130010_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False

        Try
            bEnableEvents = True
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")

            Dim RecepcionPagosBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL

            ' Both tables are prepared before InsertarComplemento and before the initial payment
            ' is tied to complement ID 1 below.
            CargarTablaComplementos()
            CargarTablaDocRel()

            InsertarComplemento()


            ' InitialPag becomes payment 1 in the list. Its extra info and complement ID are added
            ' at the same index, so the three lists stay parallel.
            PagoList.Add(InitialPag)
            PagoInfoExtra.Add(Extra)
            PagoComplementoIds.Add(1)
            ' Links the initial payment's related documents to complement 1, the same ID stored in
            ' PagoComplementoIds for it.
            setDoctoRel(InitialPag, 1)
            ActualizaComplementos(InitialPag)
            GridControlComplementos.RefreshDataSource()


            ' Cleared once stored; from here on the payment is reached only through PagoList.
            InitialPag = Nothing
            Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList) '<-Necesario para el uso del sistema mediante AutoFacturar.

            ' Without a branch the Expedido En item is hidden and its text set to "-", so the save
            ' check for an empty field passes and the expedition postal code is later taken from
            ' the first operation's ExpedidoEn.
            If PF_SucursalInfo Is Nothing Then
                LayoutControlItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                LugarExpedicionButtonEdit.Enabled = False
                LugarExpedicionButtonEdit.Text = "-"
            Else
                ' With a branch, the configured branch list fills whatever the given branch lacks
                ' (name, postal code, Id) from its first entry; an unloadable list aborts the
                ' load.
                SucursalesInfo = SucursalBAL.GetSucursales
                If IsNothing(SucursalesInfo) Then
                    Throw New Exception("No se encuentran sucursales configuradas.")
                End If
                LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
                ' SucursalIDAux holds the chosen branch Id as text; saving compares it with
                ' PF_SucursalInfo.Id to detect that the user picked another branch.
                SucursalIDAux = PF_SucursalInfo.Id
                If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
                    LugarExpedicionButtonEdit.Text = SucursalesInfo(0).Nombre
                End If
                If String.IsNullOrEmpty(PF_SucursalInfo.CodigoPostal) Then
                    PF_SucursalInfo.CodigoPostal = SucursalesInfo(0).CodigoPostal
                End If
                If String.IsNullOrEmpty(PF_SucursalInfo.Nombre) Then
                    PF_SucursalInfo.Nombre = SucursalesInfo(0).Nombre
                End If
                ' Not > 0 treats both zero and negative Ids as missing.
                If Not PF_SucursalInfo.Id > 0 Then
                    PF_SucursalInfo.Id = SucursalesInfo(0).Id
                End If
                If String.IsNullOrEmpty(SucursalIDAux) Then
                    SucursalIDAux = SucursalesInfo(0).Id
                End If
            End If

            ' Loops while any operation still has an unpaid balance. Yes inserts a complement and
            ' clicks the factura button, which runs its handler synchronously and so generates a
            ' payment before the balance is checked again; No ends the loop.
            If CompruebaFacturasSaldo(Auto_OperacionList) Then
                While CompruebaFacturasSaldo(Auto_OperacionList)
                    bEnableEvents = True
                    If Windows.Forms.DialogResult.Yes = MessageBox.Show("Existen facturas sin saldar, ¿Desea insertar un nuevo complemento?", "Complemento", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                        ' The factura handler closes the wait form in its Finally, so it is
                        ' reopened on each pass.
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")
                        InsertarComplemento()
                        ' With Auto set, the factura handler takes the new complement ID from the
                        ' grid row count.
                        SimpleButtonfactura.PerformClick()
                        bEnableEvents = False
                    Else
                        Auto = False
                        Exit While
                    End If
                End While
                ' Auto is cleared once the loop ends by either path, so later manual clicks read
                ' the complement ID from the last grid row instead.
                Auto = False
            End If

            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.UserNameBarStaticItem.Caption = Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username

        Catch ex As Exception
            ' Any failure during load, including the missing branch list, is reported here and the
            ' form remains open.
            MessageBox.Show(String.Format("xFEC1130010_Load: {0}", ex.Message))
        Finally
            bEnableEvents = True
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds a complement row and rebinds the grid to DtComplementos so the new row is shown; errors
    ''' show the full exception text.
    ''' </summary>
    Private Sub SimpleButtonComplemento_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonComplemento.Click
        Try
            InsertarComplemento()

            GridControlComplementos.DataSource = DtComplementos

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Facturas", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Generates or regenerates the payment for the complement in the last grid row; it needs at
    ''' least one complement row.
    ''' </summary>
    Private Sub SimpleButtonfactura_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonfactura.Click

        Try
            bEnableEvents = True
            If Me.DtComplementos.Rows.Count > 0 Then

                ' The operations gathered for the auto flow become the list that is validated and
                ' paid.
                Me.OperacionList = Me.Auto_OperacionList

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' The general configuration is loaded once into the module-wide global; with it
                ' present, the accounting connection string is fetched only if still empty, and
                ' without it nothing is generated.
                If MOD_General.gGeneralConfig Is Nothing Then
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                    MOD_General.gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion
                End If

                If MOD_General.gGeneralConfig IsNot Nothing Then
                    If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then
                        Call GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                Dim ClientBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

                ' Checks every operation before any payment is built, so one failing invoice
                ' aborts the whole generation and leaves the three payment lists unchanged.
                For index = 0 To Me.OperacionList.Count - 1
                    Dim ClientInfo As New CLS_ClientInfo
                    Dim IDCliente As Integer = Me.OperacionList(index).IDCliente
                    ' An IDCliente of 0 looks the client up by RFC alone; otherwise by RFC and Id.
                    If IDCliente = 0 Then
                        ClientInfo = ClientBAL.GetClient(OperacionList(index).Receptor.Rfc)
                    Else
                        ClientInfo = ClientBAL.GetClient(OperacionList(index).Receptor.Rfc, IDCliente)
                    End If

                    If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Me.OperacionList(index).Receptor.Rfc))
                    End If

                    Dim PolizasBAL = New CLS_PolizaBAL() With {.ConnectionString = MOD_General.gSinfConnectionString}
                    ' Outstanding balance of the invoice, read from the accounting system by the
                    ' client's account key and the invoice folio number.
                    Dim saldoFactura As Double = PolizasBAL.GetSaldoFactura(ClientInfo.CveCtaContable, Me.OperacionList(index).FolioNumber)

                    ' An empty or "0" cxcFolioPoliza means the invoice has no accounting voucher
                    ' yet.
                    If String.IsNullOrEmpty(Me.OperacionList(index).cxcFolioPoliza) OrElse Me.OperacionList(index).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Me.OperacionList(index).FolioNumber))
                    End If

                    ' A balance of 0 or below, for example 0.00, means the invoice is fully paid
                    ' and cannot take another payment.
                    If saldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                Next

                Dim pago As New CLS_Pago()
                Dim rowsGrid As Integer


                ' In auto mode the new complement's ID is the grid row count, so rows are taken to
                ' be numbered 1..n with the newest last. By hand it is read from the last row's
                ' "ID" cell.
                If Auto Then
                    ID = GridViewComplementos.DataRowCount
                    ComplementoId = ID
                Else
                    rowsGrid = GridViewComplementos.DataRowCount
                    ' For a last row whose ID cell holds 3, both ComplementoId and ID become 3.
                    ComplementoId = CInt((GridViewComplementos.GetRowCellValue(rowsGrid - 1, "ID")).ToString())
                    ID = CInt((GridViewComplementos.GetRowCellValue(rowsGrid - 1, "ID")).ToString())
                End If
                ' If PagoComplementoIds already has ComplementoId, that payment is passed on to
                ' be regenerated and then updated through ActualizaCompDocRel. Otherwise pago is
                ' Nothing and the result is appended as a new payment.
                If PagoList.Count > 0 Then
                    If PagoComplementoIds.Contains(ComplementoId) Then
                        pago = PagoList(PagoComplementoIds.IndexOf(ComplementoId))
                    Else
                        pago = Nothing
                    End If
                Else
                    pago = Nothing
                End If

                'Cuando se cual sera el ID, consulto si existe en la lista.
                '****PAGO 01****


                Dim PagoCFDPago As New CLS_Pago()


                If Not OperacionList Is Nothing Then

                    If Not OperacionList.Count < 0 Then

                        ' Extra is reset before generation; its value afterwards is what gets
                        ' stored in PagoInfoExtra next to a new payment.
                        Extra = String.Empty

                        ' GenerarPagoMulti receives the operations, the payment to regenerate or
                        ' Nothing, and the full payment list; it is handed the wait form and
                        ' status bar item so it can report progress.
                        PagoCFDPago = New CLS_RecepcionPagos() _
                            With {.SplashScreenManager1 = Me.SplashScreenManager1,
                                  .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}.GenerarPagoMulti(OperacionList,
                                                                                                                  pago,
                                                                                                                  PagoList,
                                                                                                                  Extra,
                                                                                                                  "",
                                                                                                                  False,
                                                                                                                  Nothing)


                        If pago IsNot Nothing Then
                            If PagoCFDPago IsNot Nothing Then
                                ' Regeneration updates the payment at the index matched in
                                ' PagoComplementoIds; nothing is appended, so the lists stay
                                ' aligned.
                                ActualizaCompDocRel(pago, PagoCFDPago, PagoComplementoIds.IndexOf(ComplementoId), CInt(ComplementoId))
                            End If
                        Else
                            If PagoCFDPago IsNot Nothing Then
                                ' Added at the same index in the three lists, keeping them
                                ' parallel.
                                PagoList.Add(PagoCFDPago) '<-Se agrega el pago para generar las pólizas.
                                PagoInfoExtra.Add(Extra)
                                PagoComplementoIds.Add(ComplementoId)
                                setDoctoRel(PagoCFDPago, CStr(ComplementoId))
                                ActualizaComplementos(PagoCFDPago)
                                Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList) '<-Necesario para el uso del sistema mediante AutoFacturar.
                            Else
                                'SI EL INSERT NO A ENCONTRADO CASO NO A CREADO UN PAGO... REINICIO.
                                If Me.GridViewComplementos.RowCount > 0 Then
                                    ' When no payment was produced for a new complement, the last
                                    ' row is removed only if its ID equals the ID just used. With
                                    ' rows 1, 2 and 3 and ID 3, row 3 is dropped, while earlier
                                    ' complements stay.
                                    Dim lastRow As Integer = CInt(Me.GridViewComplementos.GetRowCellValue(Me.GridViewComplementos.RowCount - 1, "ID"))
                                    If lastRow = ID Then
                                        Me.DtComplementos.Rows.RemoveAt(Me.GridViewComplementos.RowCount - 1)
                                        Me.GridControlComplementos.RefreshDataSource()
                                    End If
                                End If
                            End If
                        End If

                        ' The wait form is closed here as well as in Finally; the visibility check
                        ' there prevents a second close.
                        bEnableEvents = True
                        '--------------------------------------------------------
                        If Me.SplashScreenManager1.IsSplashFormVisible Then
                            Me.SplashScreenManager1.CloseWaitForm()
                        End If
                        '--------------------------------------------------------
                    End If

                End If

            Else
                MessageBox.Show("No Existen Pagos de Complementos Creados", "Complementos", MessageBoxButtons.OK)
            End If


        Catch ex As Exception
            ' Validation failures are raised as exceptions and end up here, shown with their
            ' message only.
            MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)
        Finally
            bEnableEvents = True
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Stamps and saves the payment. The Expedido En, complement and related-document checks run
    ''' before the wait form is shown, so leaving early needs no cleanup.
    ''' </summary>
    Private Sub GurdarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GurdarBarButtonItem.ItemClick
        Dim SerieBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim OperacionBal As New CLS_OperacionBAL
        Dim ComprobanteBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

        If String.IsNullOrEmpty(Me.LugarExpedicionButtonEdit.Text) Then
            MessageBox.Show("El campo Expedido En es obligatorio.", "Timbrar Pago", MessageBoxButtons.OK)
            Me.LugarExpedicionButtonEdit.Focus()
            Exit Sub
        End If

        If Not Me.DtComplementos.Rows.Count > 0 Then
            MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        'doctorelacionado debe estar vacío si no tiene facturas ligadas a la hora de facturar.
        If Not Me.DtDocRelacionados.Rows.Count > 0 Then
            MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
        End If

        Try
        ' PagoInfoExtra(0) is read as two comma-separated values; one without a comma is replaced
        ' by "," so Split yields two elements and arrExtras(1) exists. For example "" becomes ","
        ' and splits into two empty strings.
        If Not Me.PagoInfoExtra(0).ToString.Contains(",") Then
            PagoInfoExtra(0) = ","
        End If

        Dim arrExtras As String() = Me.PagoInfoExtra(0).Split(",")

        ' With no operations at hand, they are rebuilt from each payment's related documents:
        ' comprobante by UUID, series by serie, then the operation. A document is skipped when
        ' either lookup returns Nothing.
        If Me.OperacionList Is Nothing OrElse Me.OperacionList.Count <= 0 Then
            If Me.OperacionList Is Nothing Then
                Me.OperacionList = New List(Of CLS_OperacionInfo)
            End If
            For Each pago In PagoList
                For Each doctoRel In pago.Documentos
                    Dim InfoOperacion As New CLS_OperacionInfo
                    Dim serieInfo As New CLS_SerieInfo
                    Dim ComprobanteRelInfo As New CLS_ComprobanteInfo
                    ComprobanteRelInfo = ComprobanteBal.GetComprobanteByUUID(doctoRel.IdDocumento)
                    serieInfo = SerieBal.GetSeriesBySerie(doctoRel.Serie)
                    InfoOperacion = If(ComprobanteRelInfo Is Nothing OrElse serieInfo Is Nothing, Nothing, OperacionBal.GetOperacion(serieInfo, ComprobanteRelInfo.OperationId))
                    If InfoOperacion IsNot Nothing Then
                        Me.OperacionList.Add(InfoOperacion)
                    End If
                Next
            Next
        End If


        If Me.OperacionList.Count = 0 Then
            Throw New Exception("No se encontraron operaciones para los documentos relacionados.")
        End If

        ' Only the first operation supplies the receptor data; its residence and tax registration
        ' number come from the extras only when empty.
        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
            OperacionList(0).ResidenciaFiscal = If(arrExtras(0) IsNot Nothing, arrExtras(0), String.Empty)
        End If
        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
            OperacionList(0).NumRegIdTrib = If(arrExtras(1) IsNot Nothing, arrExtras(1), String.Empty)
        End If

        Dim SucursalInfo As New CLS_SurcursalInfo

        Dim LugarExpedicion As String
        If PF_SucursalInfo IsNot Nothing Then
            ' A differing SucursalIDAux means another branch was chosen; that branch replaces
            ' PF_SucursalInfo only if it loads, and its postal code becomes the expedition place.
            If Not SucursalIDAux.Trim = PF_SucursalInfo.Id.ToString.Trim Then
                'SE CARGA LO DEL BOTON PORQUE CAMBIO EL BOTON.
                SucursalInfo = SucursalBAL.GetSucursal(CInt(SucursalIDAux))
                If Not IsNothing(SucursalInfo) Then
                    PF_SucursalInfo = SucursalInfo
                End If
            End If
            LugarExpedicion = PF_SucursalInfo.CodigoPostal
        Else
            LugarExpedicion = OperacionList(0).ExpedidoEn.CodigoPostal
        End If

        Dim IDcliente As Integer = OperacionList(0).IDCliente


        ' The payment operation is built from the expedition postal code and the first operation's
        ' receptor RFC, name, fiscal residence and tax registration number; the remaining
        ' arguments are passed empty or Nothing.
        OperacionPago = RecepcionPagosBAL.CreateOperacionPago(LugarExpedicion, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial,
                                                              OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")

        ' The client Id is set only when positive, so 0 leaves whatever CreateOperacionPago
        ' assigned.
        If IDcliente > 0 Then
            OperacionPago.IDCliente = IDcliente
        End If

        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

        ' Stamps a single comprobante covering all payments, converted from PagoList; a Nothing
        ' result stops the save before any voucher or record is written.
        Dim ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago,
                                                                          RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList),
                                                                          Nothing,
                                                                          Nothing)

        If ComprobanteInfo Is Nothing Then
            Throw New Exception("No fue posible timbrar el pago.")
        End If

        ' The voucher is generated here only when the contabilization process setting is 0;
        ' otherwise cxcFolioPoliza keeps the value CreateOperacionPago gave it, and that value
        ' appears in the final message.
        If MOD_General.gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
            OperacionPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPagoMulti(PagoList, False, IDcliente, Nothing, Date.MinValue)
        End If

        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")

        ' Only the first payment gets OperacionId, and it is set before OperacionPago.Id is
        ' replaced by the stamped comprobante's operation Id below.
        PagoList(0).OperacionId = OperacionPago.Id
        RecepcionPagosBAL.SaveMulti(PagoList)

        Dim OperacionSaveBAL As New CLS_OperacionBAL

        OperacionPago.Id = ComprobanteInfo.OperationId
        OperacionPago.BookId = ComprobanteInfo.OperationBookId
        ' After the operation is saved, every payment is updated with the comprobante Id, its book
        ' Id and the operation Id.
        OperacionSaveBAL.Save(OperacionPago)
        If Not ComprobanteInfo Is Nothing Then
            For Each pago In PagoList
                RecepcionPagosBAL.UpdatePagoGen(pago.Id, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId, OperacionPago.Id)
            Next
        End If

        ' The comprobante series and folio are added to the message only when OperacionPago is
        ' set.
        Dim s_Comprobante As String = IIf(OperacionPago IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", OperacionPago.FolioSerie, OperacionPago.FolioNumber), "")

        MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperacionPago.cxcFolioPoliza, s_Comprobante), "Información", MessageBoxButtons.OK,
                        MessageBoxIcon.Information)

        If SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.CloseWaitForm()
        End If

        ' The form closes only after a complete save; any exception keeps it open and shows the
        ' message.
        Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Timbrar Pago", MessageBoxButtons.OK)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    Private Sub SimpleButtonVistaPrevia_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonVistaPrevia.Click

    End Sub

End Class
