' Configures an invoice grid form and runs its actions: it enables ribbon buttons from user
' permissions, shows or hides columns and ribbon groups from the general configuration, sends
' selected invoices to the Zalrevik project, checks an invoice's status with the SAT query
' service, and generates payments for selected operations. Several methods share form-level state.
' gGeneralConfig drives the setup methods and the Zalrevik project lookups, IdZalrevikProject is
' set during column setup and required by the send button, and bEnableEvents keeps the payment
' action from running twice at once. Both Zalrevik paths resolve their connection string the same
' way: a Sinf project entry first, then the stored project data. Long actions show
' SplashScreenManager1 and refresh the grid through SearchSimpleButton.PerformClick.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables Globales"

  ' Variables de campos del grid

  ' Variables de botones del ribbon bar

#End Region
#Region "Methods"

  ''' <summary>
  ''' Each ribbon button reads a fixed position of the permission collection. If no permissions come
  ''' back, the buttons keep whatever Enabled state they already had.
  ''' </summary>
  Private Sub LoadUserPermissions()
    Try
      Dim objBAL As New CLS_PermissionBAL
      FacturakPermissions = objBAL.GetUserPermissionsOverFacturak
      If FacturakPermissions IsNot Nothing Then
        ' The positions are not in order; for example, the XML viewer reads position 13, which
        ' comes after the buttons at 15 and 16.
        ViewBarButtonItem.Enabled = FacturakPermissions(10)
        ReSendBarButtonItem.Enabled = FacturakPermissions(11)
        CopyOperationBarButtonItem.Enabled = FacturakPermissions(15)
        CancelBarButtonItem.Enabled = FacturakPermissions(16)
        XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
        AddAddendaBarButtonItem.Enabled = FacturakPermissions(14)
        ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
        ValidarVsSATBarButtonItem.Enabled = FacturakPermissions(18)
      End If
    Catch ex As Exception
      MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
    End Try
  End Sub

  ''' <summary>
  ''' Does nothing unless a configuration is loaded with an Id above zero.
  ''' </summary>
  Private Sub VerifyExtraColumnsAndModulesConfiguration()
    Try
      If gGeneralConfig IsNot Nothing Then
        If gGeneralConfig.Id > 0 Then
          ' The order of these checks matters: for a CFDI22 configuration the Zalrevik group is
          ' hidden here, but the project check just below makes it visible again when a project Id
          ' is set.
          If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
            UUIDGridColumn.Visible = False
            FechaTimbradoGridColumn.Visible = False
            ZalrevikRibbonPageGroup.Visible = False
          End If
          ' Verifica o no la configuración del módulo de control de documentos
          If gGeneralConfig.IdZalrevikProject > 0 Then
            'Asigno el proyecto del zalrevik para procesar el envio del xml
            IdZalrevikProject = gGeneralConfig.IdZalrevikProject
            ' IdZalrevikProject is stored on the form here, and the Zalrevik send button does
            ' nothing while it is zero.
            ZalrevikRibbonPageGroup.Visible = True
          Else
            IsInZalrevikGridColumn.Visible = False
          End If
          ' Verifica o no la configuración del módulo de digitalización
          If gGeneralConfig.IsDigitalizadorFacturak Then
            ' The ribbon group and the digitalization button are always switched together, so the
            ' button is never shown without its group.
            DigitalizadorRibbonPageGroup.Visible = True
            DigitalizacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
          Else
            DigitalizadorRibbonPageGroup.Visible = False
            DigitalizacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
          End If
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
    End Try
  End Sub

  ' Agrega columnas al grid de contpaq dependiendo de los campos requeridos
  ' para configuraciones especiales
  Private Sub VerifyExtraColumnsOfOperation()
    Try
      Dim oGridColumn As DevExpress.XtraGrid.Columns.GridColumn
      Dim LinesOfFields As String()

      ' FieldsOperation holds definitions separated by "|", and each one is a column name with an
      ' optional "&" alias. For example, starting from an empty Campos, "Importe&Monto|Descuento"
      ' appends "Importe as Monto,Descuento" to Campos.
      FieldOperation = gGeneralConfig.FieldsOperation
      If FieldOperation <> "" Then
        LinesOfFields = FieldOperation.Split("|")
        ' Recorre cada uno de los campos de la linea de campos
        For IntIdx = 0 To LinesOfFields.Count - 1
          ' Crea un objeto de columna para agregar
          oGridColumn = New DevExpress.XtraGrid.Columns.GridColumn
          ' Recorre cada una de las columnas de datos que trae el campo
          ' las columnas de los campos o columnas pero siempre debe traer por lo menos el
          ' nombre de la columna separada por un ampersand (&), despues de esta puede traer el alias
          ' del campo
          Dim ColumnDefinitions As String() = LinesOfFields(IntIdx).Split("&")
          ' A definition whose name is blank after trimming adds nothing to Campos or to the grid,
          ' and the column object made for it is dropped.
          If ColumnDefinitions IsNot Nothing Then
            If ColumnDefinitions.Length > 0 Then
              Dim NombreColumna As String = ""
              Dim AliasColumna As String = ""
              NombreColumna = ColumnDefinitions(0).Trim
              If ColumnDefinitions.Length > 1 Then
                AliasColumna = ColumnDefinitions(1).Trim
              End If
              If Not String.IsNullOrEmpty(NombreColumna) Then
                ' Crea la definición de la columna
                If ColumnDefinitions.Length > 1 Then
                  ' The comma prefix depends on whether Campos already holds text, so definitions
                  ' appended across calls stay comma-separated.
                  Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), NombreColumna, AliasColumna)
                  CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), AliasColumna)
                Else
                  Campos &= String.Format("{0}{1}", IIf(Campos = "", "", ","), NombreColumna)
                  CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), NombreColumna)
                End If
                ' The grid column binds to the alias, which is the name the field carries in the
                ' query result.
                oGridColumn.FieldName = AliasColumna
                oGridColumn.Caption = AliasColumna
                ' Every added column is formatted as currency with two decimals, for both its
                ' cells and its summary.
                oGridColumn.SummaryItem.DisplayFormat = "{0:c2}"
                oGridColumn.DisplayFormat.FormatString = "{0:c2}"
                oGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom

                ' Agrega la columna al grid de contpaq
                InvoicesGridView.Columns.Add(oGridColumn)
              End If
            End If
          End If
        Next
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' The Cxc poliza folio columns are hidden only when the book "eConfigGral" cannot be found.
  ''' Otherwise their visibility is left as it is.
  ''' </summary>
  Private Sub SetCxcColumns()
    Try
      Dim CtxCheck = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

      Dim BookInfoConfig As CLS_BookInfo = CtxCheck.GetBook("eConfigGral")

      If BookInfoConfig Is Nothing Then

        Me.GridColumnCxcFolioPoliza.Visible = False
        Me.GridColumnCxcFolioPolizaCanc.Visible = False

      End If
    Catch ex As Exception
      MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
    End Try
  End Sub


#End Region
#Region "Public Methods"

  ''' <summary>
  ''' Brings one receipt's state into the Zalrevik database. The outcome is reported through
  ''' CanceladoEnZalrevik and seActualizoEnZalrevik, which are reset first so that values from an
  ''' earlier call do not remain.
  ''' </summary>
  Public Function ActualizaEnZalrevik(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
    Dim Result As Integer
    CanceladoEnZalrevik = False
    seActualizoEnZalrevik = False
    Dim oBusinessL As New CLS_GeneralConfigBAL
    ' Whether to send is decided from a freshly loaded configuration, but the project lookup
    ' further down reads gGeneralConfig.IdZalrevikProject.
    Dim config As CLS_GeneralConfigInfo = oBusinessL.LoadGeneralConfiguracion
    If config IsNot Nothing Then
      If config.IdZalrevikProject > 0 AndAlso config.IsAutomaticSending2Zalrevik Then
        'Obtengo la informacion del proyecto
        Dim projectZalrevik As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Dim zalrevikConnectionString As String = Nothing

        ' Resolving the connection string happens outside the inner Try, so a failure in these
        ' lookups reaches the caller instead of the message box below.
        zalrevikConnectionString = FindProjectSinfZalrevik("Zalrevik")

        If String.IsNullOrWhiteSpace(zalrevikConnectionString) Then
          Dim oBusinessZalrevikLayer As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
          oBusinessZalrevikLayer.LicenseServiceActive()

          Dim projectZalrevikBAL = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
          ' The project is looked up in the system first, and the license service is asked only
          ' when that lookup returns Nothing.
          projectZalrevik = projectZalrevikBAL.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

          If projectZalrevik Is Nothing Then
            projectZalrevik = oBusinessZalrevikLayer.GetProject(gGeneralConfig.IdZalrevikProject)
          End If
          'Se obtiene la conexion del proyecto de zalrevik
          zalrevikConnectionString = SqlHelper.BuildSQLConnectionString(projectZalrevik.EbookServer, projectZalrevik.EbookUser, projectZalrevik.EbookPassword, projectZalrevik.EbookDatabase)
        End If
        'Creando el proveedor
        Dim Interface2Zalrevik As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
        Dim OInterface2Zalrevik = New CLS_Interface2Zalrevik
        Dim newCustomersQty As Integer = 0
        Dim msg As String = ""
        Try
          Dim gmaestraBAL As New Business.CLS_gMaestraBAL
          Dim mae = New Entity.CLS_gMaestraInfo
          mae = gmaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID, zalrevikConnectionString)
          ' If the UUID already has a record, only its cancellation flag and its information text
          ' are updated and saved, and a bitácora entry names the file as Serie plus Folio plus
          ' ".xml". Otherwise the receipt is handed to the import or cancellation routine.
          If mae IsNot Nothing AndAlso mae.ID > 0 Then
            If ComprobanteInfo.isCancelledSAT Then
              mae.Cancelado = True
              mae.Informacion = "Cancelado"
              gmaestraBAL.Save(mae, , , zalrevikConnectionString)
              Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", mae.Serie, mae.Folio), "", 0, "Válido", mae.Origen, "")
              CanceladoEnZalrevik = True
            Else
              mae.Cancelado = False
              mae.Informacion = "Documento Valido."
              gmaestraBAL.Save(mae, , , zalrevikConnectionString)
              Business.CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", mae.Serie, mae.Folio), "", 0, "Válido", mae.Origen, "")
              CanceladoEnZalrevik = False
            End If
          Else
            If ComprobanteInfo.isCancelledSAT Then
              ' The cancelled state comes from the SAT flag on the receipt, and both routines are
              ' sent the "Proveedores" catalog.
              Dim resultado As Hashtable = OInterface2Zalrevik.StartCancelacion(ComprobanteInfo.UUID, zalrevikConnectionString, SplashScreenManager1, "Proveedores", newCustomersQty)
              CanceladoEnZalrevik = True
            Else
              Dim resultado As Hashtable = OInterface2Zalrevik.StartImportation(ComprobanteInfo.UUID, zalrevikConnectionString, SplashScreenManager1, "Proveedores", newCustomersQty)
              CanceladoEnZalrevik = False
            End If
          End If
          ' This flag becomes True only when every step in this Try finished without an exception.
          seActualizoEnZalrevik = True
        Catch ex As Exception
          MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
      End If
    End If
    Return Result
  End Function

  ''' <summary>
  ''' Returns False when the SAT answer has the state "CANCELADO", when no answer comes back, or
  ''' when the query throws. Any other state counts as valid.
  ''' </summary>
  Public Function EsVigenteAnteSAT(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
    Dim isCheck As Boolean = False
    ''Agrego la conexion al servicio de sat
    Try
      Using oSAT As New ConsultaCFDI.ConsultaCFDIServiceClient
        Dim urlQr As String
        ' The query carries issuer RFC, receiver RFC, total and UUID. The total always has six
        ' decimals, so 1160.5 becomes "1160.500000". An ampersand in the issuer RFC is escaped as
        ' "&amp;" so it does not break the expression.
        urlQr = String.Format("?re={0}&rr={1}&tt={2}&id={3}", ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), ComprobanteInfo.ReceptorRfc, Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"), ComprobanteInfo.UUID.ToString.Trim)
        Dim IsValido As ConsultaCFDI.Acuse
        IsValido = oSAT.Consulta(urlQr)
        If IsValido IsNot Nothing Then
          ' The state is trimmed and upper-cased before the comparison, so " cancelado " also
          ' counts as cancelled.
          If IsValido.Estado.Trim.ToUpper = "CANCELADO" Then
            isCheck = False
          Else
            isCheck = True
          End If
        End If
      End Using
    Catch ex As Exception
    End Try
    Return isCheck
  End Function

  ''' <summary>
  ''' The Finally block runs even on the early Exit Sub, so the grid search is clicked again every
  ''' time this handler runs.
  ''' </summary>
  Private Sub ZalrevikBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ZalrevikBarButtonItem.ItemClick
    Try
      If IsZalrevikActivate = True Then Exit Sub
      ' Requires at least one checked row and a project Id set by the column setup.
      If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 AndAlso IdZalrevikProject > 0 Then
        Dim projectZalrevik As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Dim zalrevikConnectionString As String = Nothing

        zalrevikConnectionString = FindProjectSinfZalrevik("Zalrevik")

        If String.IsNullOrWhiteSpace(zalrevikConnectionString) Then
          Dim oBusinessZalrevikLayer As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
          oBusinessZalrevikLayer.LicenseServiceActive()

          Dim projectZalrevikBAL = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
          projectZalrevik = projectZalrevikBAL.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

          If projectZalrevik Is Nothing Then
            projectZalrevik = oBusinessZalrevikLayer.GetProject(gGeneralConfig.IdZalrevikProject)
          End If
          'Se obtiene la conexion del proyecto de zalrevik
          zalrevikConnectionString = SqlHelper.BuildSQLConnectionString(projectZalrevik.EbookServer, projectZalrevik.EbookUser, projectZalrevik.EbookPassword, projectZalrevik.EbookDatabase)
        End If
        'Creando el proveedor
        Dim Interface2Zalrevik As New CLS_Interface2Zalrevik
        If String.IsNullOrWhiteSpace(zalrevikConnectionString) = False Then
          If MessageBox.Show(String.Format("¿Desea enviar al proyecto de zalrevik la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            SplashScreenManager1.ShowWaitForm()
            Dim newCustomersQty As Integer = 0
            Dim WithoutUUIDQty As Object = 0
            Dim MessageWithoutUUIDQty As String = ""
            Dim msg As Hashtable

            ' Rows with an empty UUID are counted and skipped. A failure on one row shows its
            ' message, and the loop goes on with the next row.
            For NumIdx As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
              'Verifico si tiene UUID porque si no lo tienen se ignoran
              If String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(NumIdx), DataRowView)("UUID").ToString.Trim) = False Then
                Try
                  'Se envia el UUID para que traiga la información del XML
                  Me.SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")
                  Me.SplashScreenManager1.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", NumIdx + 1, TempGridCheckMarksSelection.SelectedCount))
                  ' Each row is sent with the "Clientes" catalog, and newCustomersQty is passed
                  ' along to the import.
                  msg = Interface2Zalrevik.StartImportation(TryCast(TempGridCheckMarksSelection.GetSelectedRow(NumIdx), DataRowView)("UUID"), zalrevikConnectionString, SplashScreenManager1, "Clientes", newCustomersQty)
                  'Se actualiza el estado del flag de cancelación
                  If TryCast(TempGridCheckMarksSelection.GetSelectedRow(NumIdx), DataRowView)("IsCancelledSAT") Then
                    Dim uuid As String
                    uuid = TryCast(TempGridCheckMarksSelection.GetSelectedRow(NumIdx), DataRowView)("UUID").ToString
                    Dim bll = New BusinessLayer.CLS_ComprobanteBAL
                    Dim ComprobanteInfo = New CLS_ComprobanteInfo
                    ComprobanteInfo = bll.GetComprobante(uuid)
                    If ComprobanteInfo IsNot Nothing Then
                      ComprobanteInfo.IsCancelledInZalrevik = True
                      bll.SetEstatusDeComprobanteRespectoAZalrevik(ComprobanteInfo)
                    End If
                  End If
                  ' Any entry in the returned table counts as a failure, and only the first value
                  ' becomes the message. The row is marked IsInZalrevik = 1 only when the table is
                  ' empty or Nothing.
                  If msg IsNot Nothing AndAlso msg.Keys.Count > 0 Then
                    For Each Key As String In msg.Keys
                      Throw New Exception(msg(Key))
                    Next
                  Else
                    TryCast(TempGridCheckMarksSelection.GetSelectedRow(NumIdx), DataRowView)("IsInZalrevik") = 1
                    ' DoEvents lets the grid and the wait form repaint between rows.
                    Application.DoEvents()
                  End If
                Catch ex As Exception
                  MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
              Else
                WithoutUUIDQty += 1
              End If
            Next

            Dim ExtraMessage As String = ""
            If WithoutUUIDQty > 0 Then
              MessageWithoutUUIDQty = String.Format("Se encontraron {0} comprobantes sin UUID los cuales no se enviaron.", WithoutUUIDQty)
            End If

            ' The number reported as sent is newCustomersQty, not a tally kept by this loop.
            MessageBox.Show(String.Format("{0} facturas enviadas correctamente. {1}{2} {3}", newCustomersQty, MessageWithoutUUIDQty, vbNewLine, ExtraMessage), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
          End If
        Else
          ' Reached only when both the Sinf lookup and the project-based connection string leave
          ' the string blank.
          Throw New Exception("No encontré la configuracion del proyecto de zalrevik.")
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
    Finally
      SearchSimpleButton.PerformClick()
      If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' Opens the emitted-folios subset by its fixed configuration name, and does nothing if that
  ''' subset is not configured.
  ''' </summary>
  Private Sub BuscarXFolioBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarXFolioBarButtonItem.ItemClick
    Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
    Dim bookinfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
    'Solo funciona para el subset de folios emitidos
    bookinfo = oBookBAL.GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")
    If Not IsNothing(bookinfo) Then
      'abre el subset
      Dim Clse As New LORVAVEX.MINETRA.WinForms.eBOOK.CLS_eBookElement
      Clse.ExecuteSubSet(bookinfo.Id, 0, False)
    End If
  End Sub

  'Boton de cobro de servicio
  Private Function ProcesoPagosAldevia() As Boolean
    Try
      Dim licenseCode As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseCode
      Dim licSerial As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial
      ' Returns True when either the license serial or the project code matches its fixed value.
      ' If an exception occurs, the message is shown and the function returns the Boolean default,
      ' False.
      If licSerial = "XXXX-XXXX-0000-0001" Or LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode = 94646 Then
        Return True
      Else
        Return False
      End If

    Catch ex As Exception
      MessageBox.Show("ProcesoPagosAldevia: " + ex.Message)
    End Try
  End Function

  Private Sub ProcesoPagosAldevia_ItemClick()
    ' bEnableEvents blocks a second run while one is in progress. The Finally block always sets it
    ' back to True.
    If bEnableEvents = True Then
      bEnableEvents = False
      Try
        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
        SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
        ' The configuration is loaded here only when the form has none yet, and it must exist
        ' before the accounting connection string is requested.
        If gGeneralConfig Is Nothing Then
          Dim oBLL As New CLS_GeneralConfigBAL
          gGeneralConfig = oBLL.LoadGeneralConfiguracion
        End If

        If gGeneralConfig IsNot Nothing Then
          If String.IsNullOrEmpty(gSinfConnectionString) Then
            Call GetSinfConnectionString()
          End If
        Else
          Throw New Exception("No fue posible cargar la configuración general de facturak.")
        End If

        SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
        Dim oPagos As New CLS_RecepcionPagos
        oPagos.SplashScreenManager1 = SplashScreenManager1
        oPagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
        Dim Operations As List(Of CLS_OperacionInfo) = GetOperations()
        Dim PagoRelacionado As CLS_OperacionInfo = Nothing
        'Validacion de importes
        Dim CustomerAcctng As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
        ' Every selected operation is checked before any payment is made, and the first failure
        ' aborts the whole run. Its client needs an accounting account, the invoice must have a
        ' Cxc poliza folio other than empty or "0", and its balance must be above zero.
        For i As Integer = 0 To Operations.Count - 1
          Dim ClienteParaValidacion As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = CustomerAcctng.GetClient(Operations(i).Receptor.Rfc)
          If ClienteParaValidacion Is Nothing OrElse String.IsNullOrEmpty(ClienteParaValidacion.CveCtaContable) Then
            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operations(i).Receptor.Rfc))
          Else
            Dim OPoliza As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL
            OPoliza.ConnectionString = gSinfConnectionString
            ' The balance is looked up by the client's account and the invoice folio number in the
            ' accounting database. For example, a balance of 0 stops the run as an invoice that is
            ' already fully paid.
            Dim sSaldo As Double = Convert.ToDouble(OPoliza.GetSaldoFactura(ClienteParaValidacion.CveCtaContable, Operations(i).FolioNumber))
            If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then
              Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Operations(i).FolioNumber))
            Else
              If sSaldo <= 0.0 Then
                Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
              End If
            End If
          End If
        Next
        If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
          ' PagoRelacionado starts as Nothing. If it is still Nothing afterward, the message shows
          ' an empty poliza and leaves out the related-receipt text.
          If oPagos.GenerarPago_Aldevia(Operations, PagoRelacionado, False, 0) Then
            ' bEnableEvents is set back to True before the search click that refreshes the grid,
            ' not only in Finally.
            bEnableEvents = True
            SearchSimpleButton.PerformClick()
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Dim PagoRelacionadoText As String = If(PagoRelacionado IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", PagoRelacionado.FolioSerie, PagoRelacionado.FolioNumber), "")
            System.Windows.Forms.MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", PagoRelacionado?.cxcFolioPoliza, PagoRelacionadoText), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

          End If
        End If
      Catch ex As Exception
        System.Windows.Forms.MessageBox.Show("ProcesoPagosAldevia_ItemClick: " + ex.Message)
      Finally
        MyBase.SetProgramMessage("")
        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        Me.Cursor = Cursors.Default
        bEnableEvents = True
      End Try
    End If
  End Sub

End Class
