' Code-behind for a payment-complement form: it builds payment complements for a set of invoice
' operations, then stamps them as one CFDI, saves them and can generate the accounting entry.
' Loading inserts a first complement from InitialPag and may keep offering further complements
' while unpaid invoices remain. Each extra complement is generated by the invoice button's
' handler. PagoList, PagoInfoExtra and PagoComplementoIds are parallel lists: the same index holds
' a pago, its extra text and its complement id. The save button reads these lists and
' OperacionList to stamp, persist and post the whole payment.
Imports LORVAVEX.PROCNASA.MSGBOX
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class xFEC1130011
  Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

  ''' <summary>
  ''' One wait form is shared by every handler here. Each handler shows it only if it is not already
  ''' visible and closes it in Finally or Catch, so nested work (the load calling the invoice
  ''' button) reuses the same window.
  ''' </summary>
  Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager


  ''' <summary>
  ''' The form's Load handler. It registers InitialPag as complement id 1, works out the issuing
  ''' branch, and then loops to add complements while invoices still have a balance.
  ''' </summary>
  Private Sub xFEC1130010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If bEnableEvents = True Then
      bEnableEvents = False

      Try

        ' The flag is back to True before any work starts, so it only blocks re-entry during the
        ' two lines above. The handlers triggered below, such as the PerformClick, run with events
        ' enabled.
        bEnableEvents = True

        If SplashScreenManager1.IsSplashFormVisible = False Then
          SplashScreenManager1.ShowWaitForm()
        End If

        SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")

        Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
        ' The complement and related-document tables must exist before InsertarComplemento and
        ' setDoctoRel fill them. The three Add calls keep the parallel lists aligned at index 0
        ' with complement id 1.
        CargarTablaComplementos()
        CargarTablaDocRel()
        InsertarComplemento()
        PagoList.Add(InitialPag)
        PagoInfoExtra.Add(Extra)
        PagoComplementoIds.Add(1)
        setDoctoRel(InitialPag, 1)
        ActualizaComplementos(InitialPag)
        GridControlComplementos.RefreshDataSource()
        ' InitialPag is cleared once it has been copied into PagoList, so only the list refers to
        ' it from here on.
        InitialPag = Nothing

        ' Auto_OperacionList is recomputed from the pagos, and CompruebaFacturasSaldo below reads
        ' this recomputed list.
        Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)


        ' Without a preset branch, the issue-place field is hidden, disabled and shows "-". That
        ' keeps it non-empty, which the save button requires.
        If PF_SucursalInfo Is Nothing Then
          LayoutControlItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
          LugarExpedicionButtonEdit.Enabled = False
          LugarExpedicionButtonEdit.Text = "-"
        Else
          ' With a preset branch, every blank field (name, postal code, id <= 0, auxiliary id)
          ' falls back to the first configured branch. A missing branch list raises an error
          ' instead.
          SucursalesInfo = SucursalBAL.GetSucursales

          If IsNothing(SucursalesInfo) Then
            Throw New Exception("No se encuentran sucursales configuradas.")
          End If

          LugarExpedicionButtonEdit.Text = PF_SucursalInfo.Nombre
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

          If PF_SucursalInfo.Id <= 0 Then
            PF_SucursalInfo.Id = SucursalesInfo(0).Id
          End If

          If String.IsNullOrEmpty(SucursalIDAux) Then
            SucursalIDAux = SucursalesInfo(0).Id
          End If
        End If

        ' Each Yes inserts a complement and runs the invoice button synchronously. That handler
        ' recomputes Auto_OperacionList from PagoList after a new pago, which is what lets the
        ' check eventually return False. A No ends the loop.
        If CompruebaFacturasSaldo(Auto_OperacionList) = True Then
          While CompruebaFacturasSaldo(Auto_OperacionList) = True

            bEnableEvents = True
            If DialogResult.Yes = MessageBox.Show("Existen facturas sin saldar, ¿Desea insertar un nuevo complemento?", "Complemento",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then

              If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
              End If
              SplashScreenManager1.SetWaitFormDescription("Generando Complemento...")
              InsertarComplemento()
              ' The loop leaves Auto set while this click runs. The handler therefore takes the
              ' new complement id from the grid row count instead of the last row's ID cell.
              SimpleButtonfactura.PerformClick()
              bEnableEvents = False

            Else
              Auto = False
              Exit While
            End If
          End While
          ' Auto is cleared on both exits, so later manual clicks use the last-row ID path.
          Auto = False
        End If
        Me.FormNameBarStaticItem.Caption = Me.Name
        Me.UserNameBarStaticItem.Caption = PROCNASA.GLOBAL.CONFIG.Username

      Catch ex As Exception
        MessageBox.Show(String.Format("xFEC1130010_Load: {0}", ex.Message))
      Finally
        ' Runs after success or failure, so the flag is re-enabled and the wait form never stays
        ' open.
        bEnableEvents = True
        If SplashScreenManager1.IsSplashFormVisible = True Then
          SplashScreenManager1.CloseWaitForm()
        End If

      End Try
    End If
  End Sub


  ''' <summary>
  ''' Adds a complement row and rebinds the grid to DtComplementos.
  ''' </summary>
  Private Sub SimpleButtonComplemento_Click(sender As Object, e As EventArgs) Handles SimpleButtonComplemento.Click
    Try
      InsertarComplemento()
      GridControlComplementos.DataSource = DtComplementos
    Catch ex As Exception
      MessageBox.Show(ex.ToString, "Facturas", MessageBoxButtons.OK)
    End Try
  End Sub

  ''' <summary>
  ''' Validates every operation against accounting data, then generates or updates the pago for the
  ''' current complement id. Any failed check throws before a pago is touched, and the Catch shows
  ''' only the message.
  ''' </summary>
  Private Sub SimpleButtonfactura_Click(sender As Object, e As EventArgs) Handles SimpleButtonfactura.Click
    Try
      bEnableEvents = True

      If DtComplementos.Rows.Count > 0 Then
        ' OperacionList is assigned the same list as Auto_OperacionList. The save button later
        ' reuses it, or rebuilds it if it is empty.
        OperacionList = Auto_OperacionList
        If SplashScreenManager1.IsSplashFormVisible = False Then
          SplashScreenManager1.ShowWaitForm()
        End If
        SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
        ' The general configuration and the accounting connection string load lazily, on first use
        ' only. The balance queries below need both.
        If gGeneralConfig Is Nothing Then
          gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        End If

        If Not gGeneralConfig Is Nothing Then
          If String.IsNullOrEmpty(gSinfConnectionString) Then
            GetSinfConnectionString()
          End If
        Else
          Throw New Exception("No fue posible cargar la configuración general de facturak.")
        End If


        SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

        Dim clsClient As New DefaultBooks.Client
        ' Each invoice must resolve to a client with an accounting account, be already posted (a
        ' folio other than empty or "0") and have a positive balance. A balance of 0 throws.
        For i = 0 To OperacionList.Count - 1

          Dim clientInfo As New CLS_ClientInfo
          Dim clients As Integer = OperacionList(i).IDCliente

          ' IDCliente 0 means the client is looked up by RFC alone. Any other value narrows the
          ' lookup by that id.
          If clients = 0 Then
            clientInfo = clsClient.GetClient(OperacionList(i).Receptor.Rfc)
          Else
            clientInfo = clsClient.GetClient(OperacionList(i).Receptor.Rfc, clients)

          End If

          If clientInfo Is Nothing OrElse String.IsNullOrEmpty(clientInfo.CveCtaContable) Then
            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(i).Receptor.Rfc))
          End If

          Dim saldoFact As Double = Convert.ToDouble(New CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}.GetSaldoFactura(clientInfo.CveCtaContable, OperacionList(i).FolioNumber))


          If String.IsNullOrEmpty(OperacionList(i).cxcFolioPoliza) OrElse OperacionList(i).cxcFolioPoliza = "0" Then
            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(i).FolioNumber))
          End If

          If saldoFact <= 0 Then
            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
          End If


        Next i


        ' In Auto mode, with 2 grid rows the complement id is 2. Otherwise the id is read from the
        ' "ID" cell of the last grid row.
        Dim PagoACT As New CLS_Pago
        Dim IndexRow As Integer
        If Auto = True Then
          ID = GridViewComplementos.DataRowCount
          ComplementoId = ID

        Else
          IndexRow = GridViewComplementos.DataRowCount
          ComplementoId = CType(GridViewComplementos.GetRowCellValue(IndexRow - 1, "ID").ToString, Integer)
          ID = CType(GridViewComplementos.GetRowCellValue(IndexRow - 1, "ID").ToString, Integer)
        End If


        ' PagoComplementoIds.IndexOf gives the position in PagoList of an existing pago for this
        ' complement. If none exists, PagoACT stays Nothing and a new pago is created.
        If PagoList.Count > 0 Then
          If PagoComplementoIds.Contains(ComplementoId) Then
            PagoACT = PagoList(PagoComplementoIds.IndexOf(ComplementoId))
          Else
            PagoACT = Nothing
          End If


        Else
          PagoACT = Nothing
        End If

        Dim Pago As New CLS_Pago

        If OperacionList IsNot Nothing AndAlso OperacionList.Count >= 0 Then
          Extra = String.Empty

          ' Extra is cleared before the call. Whatever it holds afterwards is stored with a new
          ' pago in PagoInfoExtra, and the save button later splits it on a comma.
          Pago = New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}.GenerarPagoMulti(OperacionList, PagoACT, PagoList, Extra, "", False, Nothing)

          ' An existing pago is merged through ActualizaCompDocRel at its list index. A new pago
          ' is appended to all three parallel lists so they stay aligned.
          If PagoACT IsNot Nothing Then

            If Pago IsNot Nothing Then

              ActualizaCompDocRel(PagoACT, Pago, PagoComplementoIds.IndexOf(ComplementoId), ComplementoId)


            End If
          Else
            If Pago IsNot Nothing Then


              PagoList.Add(Pago)
              PagoInfoExtra.Add(Extra)
              PagoComplementoIds.Add(ComplementoId)
              setDoctoRel(Pago, ComplementoId)
              ActualizaComplementos(Pago)
              Auto_OperacionList = ActualizaOperacionList(Auto_OperacionList, PagoList)
            Else
              ' When no pago came back for a new complement, the last grid row is removed, but
              ' only if its ID matches the id just used.
              If GridViewComplementos.RowCount > 0 Then
                If CType(GridViewComplementos.GetRowCellValue(GridViewComplementos.RowCount - 1, "ID"), Integer) = ID Then

                  DtComplementos.Rows.RemoveAt(GridViewComplementos.RowCount - 1)
                  GridControlComplementos.RefreshDataSource()
                End If
              End If

            End If
          End If

          bEnableEvents = True
          If SplashScreenManager1.IsSplashFormVisible = True Then
            SplashScreenManager1.CloseWaitForm()
          End If
        End If

      Else
        MessageBox.Show("No Existen Pagos de Complementos Creados", "Complementos", MessageBoxButtons.OK)
      End If


    Catch ex As Exception
      MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)
    Finally
      bEnableEvents = True
      If SplashScreenManager1.IsSplashFormVisible = True Then
        SplashScreenManager1.CloseWaitForm()

      End If

    End Try

  End Sub

  ''' <summary>
  ''' Stamps all pagos as one payment CFDI, saves them, stores the resulting operation and
  ''' comprobante ids, optionally posts the entry, and then closes the form.
  ''' </summary>
  Private Sub GurdarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GurdarBarButtonItem.ItemClick
    Try

      Dim CLS_SerieBAL = New CLS_SerieBAL
      Dim OperacionBAL As New CLS_OperacionBAL
      Dim ComprobanteBAL As New CLS_ComprobanteBAL

      ' The issue place must be non-empty. Without a preset branch the load sets it to "-".
      If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
        MessageBox.Show("El campo Expedido En es obligatorio.", "Timbrar Pago", MessageBoxButtons.OK)
        LugarExpedicionButtonEdit.Focus()
        Exit Sub
      End If

      If DtComplementos.Rows.Count > 0 Then

        If DtDocRelacionados.Rows.Count > 0 Then
          If SplashScreenManager1.IsSplashFormVisible = False Then
            SplashScreenManager1.ShowWaitForm()
          End If

          ' Extra text without a comma is replaced by ",". Split then always returns at least two
          ' items, here two empty strings, so indexes 0 and 1 below are present.
          If PagoInfoExtra(0).ToString.Contains(",") = False Then
            PagoInfoExtra(0) = ","
          End If

          ' For example, "USA,123" gives the fiscal residence "USA" and the tax registration
          ' "123".
          Dim ResidenciaFiscalyNumRegIdTrib() As String = PagoInfoExtra(0).Split(",")

          ' If no operations are loaded, they are rebuilt from each related document: the
          ' comprobante by UUID, the series by name, then the operation. Documents that fail to
          ' resolve are skipped.
          If OperacionList Is Nothing OrElse OperacionList.Count <= 0 Then
            If OperacionList Is Nothing Then
              OperacionList = New List(Of CLS_OperacionInfo)
            End If

            For Each eachitem As CLS_Pago In PagoList


              For Each eachElement As CLS_DoctoRelacionado In eachitem.Documentos
                Dim newOP As New CLS_OperacionInfo
                Dim oSerie As New CLS_SerieInfo
                Dim newComp As New CLS_ComprobanteInfo
                newComp = ComprobanteBAL.GetComprobanteByUUID(eachElement.IdDocumento)
                oSerie = CLS_SerieBAL.GetSeriesBySerie(eachElement.Serie)
                If newComp IsNot Nothing AndAlso oSerie IsNot Nothing Then
                  newOP = OperacionBAL.GetOperacion(oSerie, newComp.OperationId)
                Else
                  newOP = Nothing
                End If

                If newOP IsNot Nothing Then
                  OperacionList.Add(newOP)
                End If
              Next eachElement

            Next eachitem
          End If

          ' Only the first operation is used from here on. It supplies the residence, tax id,
          ' postal code and client of the payment.
          If OperacionList.Count = 0 Then
            Throw New Exception("No se encontraron operaciones para los documentos relacionados.")
          End If

          If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
            OperacionList(0).ResidenciaFiscal = If(ResidenciaFiscalyNumRegIdTrib(0) IsNot Nothing, ResidenciaFiscalyNumRegIdTrib(0), String.Empty)
          End If

          If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
            OperacionList(0).NumRegIdTrib = If(ResidenciaFiscalyNumRegIdTrib(1) IsNot Nothing, ResidenciaFiscalyNumRegIdTrib(1), String.Empty)
          End If

          Dim cp As String


          Dim nuevaSucursal As New CLS_SurcursalInfo



          ' If the chosen branch id differs from the preset branch, that branch is loaded and
          ' replaces the preset when found. Without a preset branch, the first operation's own
          ' postal code is kept.
          If PF_SucursalInfo IsNot Nothing Then

            If SucursalIDAux.Trim <> PF_SucursalInfo.Id.ToString.Trim Then
              nuevaSucursal = SucursalBAL.GetSucursal(SucursalIDAux)
              If Not IsNothing(nuevaSucursal) Then

                PF_SucursalInfo = nuevaSucursal

              End If

            End If
            cp = PF_SucursalInfo.CodigoPostal
          Else
            cp = OperacionList(0).ExpedidoEn.CodigoPostal
          End If

          OperacionList(0).ExpedidoEn.CodigoPostal = cp

          ' The payment operation is built from the first operation. Its client id is overridden
          ' only when the source id is positive.
          OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList(0), "", "")
          Dim outId As Integer = OperacionList(0).IDCliente
          If outId > 0 Then
            OperacionPago.IDCliente = outId
          End If

          SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

          Dim CLS_ComprobanteInfo As CLS_ComprobanteInfo

          ' The CFDI version selects the converter: 3.3 or 4.0. Any other version leaves the
          ' comprobante Nothing, which triggers the error below.
          Try
            If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
              CLS_ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList), Nothing, Nothing)
            End If

            If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
              CLS_ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago40(PagoList), Nothing, Nothing)
            End If

          Catch tim_ex As Exception
            Throw tim_ex
          End Try

          If CLS_ComprobanteInfo Is Nothing Then
            Throw New Exception("No fue posible timbrar el pago.")
          End If

          SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")

          ' The pagos get the operation id as CreateOperacionPago returned it. The next lines
          ' replace OperacionPago.Id with the stamped comprobante's operation id.
          PagoList(0).OperacionId = OperacionPago.Id
          RecepcionPagosBAL.SaveMulti(PagoList)

          '''''''''''' Actualizar número de operación en el comprobante ''''''''''''
          Dim opBal As New CLS_OperacionBAL
          ' The operation takes its id and book from the stamped comprobante before it is saved.
          ' Each pago is then linked to the comprobante and to that operation id.
          OperacionPago.Id = CLS_ComprobanteInfo.OperationId
          OperacionPago.BookId = CLS_ComprobanteInfo.OperationBookId

          opBal.Save(OperacionPago)

          If Not CLS_ComprobanteInfo Is Nothing Then
            For Each eachitem As CLS_Pago In PagoList
              RecepcionPagosBAL.UpdatePagoGen(eachitem.Id, CLS_ComprobanteInfo.Id, CLS_ComprobanteInfo.ComprobanteBookId, OperacionPago.Id)
            Next eachitem
          End If

          ' The accounting entry is generated here only when the configured posting process is 0.
          ' It is dated with the stamp date.
          If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")

            OperacionPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPagoMulti(PagoList, False, outId, Nothing, CLS_ComprobanteInfo.FechaTimbrado)
          End If

          ' The folio is written back only when an entry was produced. The success message shows
          ' the folio either way.
          If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then
            opBal.UpdateFolioPolizaCXC(OperacionPago, False)
          End If

          If SplashScreenManager1.IsSplashFormVisible = True Then
            SplashScreenManager1.CloseWaitForm()
          End If
          Dim MsgPagoAddendum As String = IIf(OperacionPago IsNot Nothing, (String.Format(" y el comprobante [{0}-{1}]", OperacionPago.FolioSerie, OperacionPago.FolioNumber)), "")
          MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperacionPago.cxcFolioPoliza, MsgPagoAddendum), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

          Me.Close()
        Else
          MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
      Else
        MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If


    Catch ex As Exception
      ' This handler has no Finally, so the wait form is closed here on error. The form stays open
      ' and the lists are kept.
      If SplashScreenManager1.IsSplashFormVisible = True Then
        SplashScreenManager1.CloseWaitForm()
      End If
      MessageBox.Show(String.Format("GurdarBarButtonItem_ItemClick: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Try
  End Sub

  Private Sub SimpleButtonVistaPrevia_Click(sender As Object, e As EventArgs) Handles SimpleButtonVistaPrevia.Click

  End Sub



End Class
