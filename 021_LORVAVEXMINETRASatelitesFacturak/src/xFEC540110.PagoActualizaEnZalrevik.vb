' Handles paying the invoices checked in the form's grid, and keeps the grid's columns and ribbon
' groups in step with the user's permissions and the general configuration. The pay click first
' loads the shared gGeneralConfig and gSinfConnectionString once. It then builds one operation per
' checked row through GetOperations and validates each invoice's client account, posting and
' balance. Only then does it hand the batch to CLS_RecepcionPagos and refresh the grid. The
' bEnableEvents flag guards the handler against re-entry while that runs. Separate helpers resolve
' project connection strings, push a voucher's SAT status into the Zalrevik archive database, and
' ask the SAT query service whether a voucher is still valid.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Facturak
Imports System.Xml
Imports System.Math
Imports System.io
Imports LORVAVEX.MINETRA.Satelites.Facturak.ValidaCFDI.SAT
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.ServiceModel

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Runs only while bEnableEvents is true. The flag is cleared for the whole payment and
    ''' restored in the Finally block, together with the cursor, the status message and the wait
    ''' form, so even the early Exit Sub paths inside the Try leave the form usable.
    ''' </summary>
    Private Sub PagoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If (Me.bEnableEvents) Then

            'Si es pago de facturación existen procesos especificos para este punto.
            If ProcesoPagosAldevia() Then
                ' When ProcesoPagosAldevia reports the alternative flow, that handler does the
                ' whole job and this method returns before touching the flag or the wait form.
                ProcesoPagosAldevia_ItemClick()
                Exit Sub
            End If


            Me.bEnableEvents = False

            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")


                'Para que no intente configura la conexion string, la cargamos previamente.
                If gGeneralConfig Is Nothing Then
                    ' The configuration is loaded only the first time; later clicks reuse the
                    ' global, and the connection string below is resolved only while it is still
                    ' empty.
                    gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                End If

                If gGeneralConfig IsNot Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    ' A missing configuration is thrown here so the Catch shows it as a plain
                    ' message and the Finally still cleans up.
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")


                ' The payment helper receives the form's own wait form and status bar item so it
                ' can report progress on them.
                Dim RecepcionPagos As New CLS_RecepcionPagos() With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                Dim InvoiceOperations As List(Of CLS_OperacionInfo) = GetOperations()
                ' Starts as Nothing and is passed to GenerarPagoOASIS; the success message only
                ' reads series, folio and policy from it when it comes back filled.
                Dim PagoOperacionInfo As CLS_OperacionInfo = Nothing

                'Validación que obtiene el saldo de la factura, para ver si esta pagada debe mandar un error.
                Dim clientClientBAL As New LORVAVEX.MINETRA.CoreFoundation.EBOOK.BusinessLayer.DefaultBooks.Client
                Dim pClientInfo As LORVAVEX.MINETRA.CoreFoundation.EBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                Dim LC_SaldoFactura As Double

                ' Every selected invoice must pass all checks before GenerarPagoOASIS runs, and
                ' the first failure throws, so one bad invoice stops the whole batch. The checks
                ' are: the receiver RFC maps to a client with a ledger account, the invoice has a
                ' posting policy, and its balance is above zero.
                For index = 0 To (InvoiceOperations.Count - 1)
                    'Debe recorrerlos y buscar las cxc para que se verifique si ya esta pagada o no.

                    pClientInfo = clientClientBAL.GetClient(InvoiceOperations.Item(index).Receptor.Rfc)
                    If pClientInfo Is Nothing OrElse String.IsNullOrEmpty(pClientInfo.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", InvoiceOperations.Item(index).Receptor.Rfc))
                    End If

                    Dim NP_BL_Factura As New LORVAVEX.MINETRA.CoreFoundation.EBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    ' The balance is read from the client's ledger account for the invoice's folio
                    ' number, using the Sinf connection string resolved above.
                    LC_SaldoFactura = NP_BL_Factura.GetSaldoFactura(pClientInfo.CveCtaContable, InvoiceOperations.Item(index).FolioNumber)

                    'Validacion de que si ya esta contabilizada la factura
                    If String.IsNullOrEmpty(InvoiceOperations.Item(index).cxcFolioPoliza) OrElse InvoiceOperations.Item(index).cxcFolioPoliza = "0" Then
                        ' An empty policy folio or the literal "0" both count as not yet posted.
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", InvoiceOperations.Item(index).FolioNumber))
                    End If

                    'Deben ser distintos para que se pueda pagar la factura.
                    If LC_SaldoFactura <= 0 Then
                        ' A balance of 0, or a negative one, is treated as fully paid; for
                        ' example, an invoice with 0 left raises this error even if the others
                        ' still owe money.
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                Next

                ' With no checked rows the loop above does nothing and the method leaves here
                ' without a payment, still passing through Finally.
                If InvoiceOperations Is Nothing OrElse InvoiceOperations.Count = 0 Then
                    Exit Sub
                End If

                ' Only a true result refreshes the grid and shows the success message; a false
                ' result ends quietly.
                If RecepcionPagos.GenerarPagoOASIS(InvoiceOperations, PagoOperacionInfo, False, 0) Then
                    ' Events are switched back on before the simulated search click, which reloads
                    ' the grid and drops the invoices just paid.
                    Me.bEnableEvents = True

                    'Eliminando facturas pagadas por el actualizar.
                    SearchSimpleButton.PerformClick()

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    ' For example, series "A" and folio 15 add " y el comprobante [A-15]" to the
                    ' message; with no returned operation both parts are empty.
                    Dim cNumPoliza As String = If(PagoOperacionInfo IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", PagoOperacionInfo.FolioSerie, PagoOperacionInfo.FolioNumber), "")
                    MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(PagoOperacionInfo Is Nothing, "", PagoOperacionInfo.cxcFolioPoliza), cNumPoliza), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Validation failures from the loop above reach the user here, showing only their
                ' message text.
                MessageBox.Show(ex.Message)
            Finally
                MyBase.SetProgramMessage("")

                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds one operation per checked grid row, in selection order, by reading num_doc, BookId
    ''' and FolioSeries, resolving the series, loading the voucher, and then the operation the
    ''' voucher points to. It shows the wait form but leaves closing it to the caller.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)

        Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim OperacionBAL As New CLS_OperacionBAL
        Dim SerieInfo As CLS_SerieInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim OperacionColl As New List(Of CLS_OperacionInfo)

        If Not SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.ShowWaitForm()
        End If

        Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For Index As Integer = 0 To (Me.TempGridCheckMarksSelection.SelectedCount - 1)
            ' The TryCast result is indexed directly, so each selected row must be a DataRowView
            ' that has these three columns.
            Dim FolioNumber As Integer = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Index), DataRowView)("num_doc")
            Dim BookId As Integer = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Index), DataRowView)("BookId")
            Dim FolioSeries As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Index), DataRowView)("FolioSeries").ToString
            SerieInfo = New CLS_SerieInfo
            ComprobanteInfo = New CLS_ComprobanteInfo

            SerieInfo = SerieBAL.GetSeriesBySerie(FolioSeries)
            ' The voucher id and book must be set before GetComprobante, because this object is
            ' the lookup key and is replaced by the loaded voucher.
            ComprobanteInfo.Id = FolioNumber
            ComprobanteInfo.ComprobanteBookId = BookId
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
            ' The operation is found through the loaded voucher's OperationBookId and OperationId,
            ' together with the series of the row.
            OperacionColl.Add(OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next

        Return OperacionColl

    End Function

    ''' <summary>
    ''' Looks in the deserialized project list for the project configured for "Sinf" or "Zalrevik",
    ''' and uses CONFIG.ProjectCode when the configured id is 0. "Sinf" returns only the project's
    ''' EbookDatabase value, while "Zalrevik" returns a full SQL connection string. The loop does
    ''' not stop at a match, so the last matching project wins. Any other Proyecto value, no match
    ''' or any exception, which is swallowed, returns Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        Dim SinfConnectionString As String = Nothing
        Try

            Dim ProjectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim col_projects As List(Of CLS_ProjectInfo) = ProjectBAL.DeserializeProjects()
            If col_projects IsNot Nothing AndAlso col_projects.Count > 0 Then

                Select Case Proyecto
                    Case "Sinf"
                        For Each projects As CLS_ProjectInfo In col_projects
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If projects.Id = CONFIG.ProjectCode Then
                                    SinfConnectionString = projects.EbookDatabase
                                End If
                            Else
                                If projects.Id = gGeneralConfig.IdSINFProject Then
                                    SinfConnectionString = projects.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each projects As CLS_ProjectInfo In col_projects
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If projects.Id = CONFIG.ProjectCode Then
                                    SinfConnectionString = SqlHelper.BuildSQLConnectionString(projects.EbookServer, projects.EbookUser, projects.EbookPassword, projects.EbookDatabase)
                                End If
                            Else
                                If projects.Id = gGeneralConfig.IdZalrevikProject Then
                                    SinfConnectionString = SqlHelper.BuildSQLConnectionString(projects.EbookServer, projects.EbookUser, projects.EbookPassword, projects.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If
        Catch EX As Exception

        End Try
        Return SinfConnectionString
    End Function

    ''' <summary>
    ''' Compares the lower-cased name, so "Marzo" and "MARZO" both give 3; any name not listed
    ''' yields 0.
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
            Case Else
                Return 0
        End Select
    End Function


    ''' <summary>
    ''' Fixed positions of the permission list drive the buttons, for example position 10 enables
    ''' View and 16 enables Cancel. A Nothing list leaves every button as it was, and any exception,
    ''' such as a short list, is shown prefixed with the method name.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBAL As New CLS_PermissionBAL

            Me.FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak()
            If Me.FacturakPermissions IsNot Nothing Then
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
    ''' Runs only when a configuration with a positive Id is loaded. CFD v2 hides the UUID and stamp
    ''' date columns and the archive group, but a positive IdZalrevikProject shows the group again,
    ''' so the second check wins.
    ''' </summary>
    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                'Validamos si la empresa recibe xml 3.2.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                    Me.UUIDGridColumn.Visible = False
                    Me.FechaTimbradoGridColumn.Visible = False
                    ZalrevikRibbonPageGroup.Visible = False
                End If

                If gGeneralConfig.IdZalrevikProject > 0 Then
                    ' The project id is kept on the form. Without a project, the column that shows
                    ' whether a row is already in Zalrevik is hidden.
                    Me.IdZalrevikProject = gGeneralConfig.IdZalrevikProject
                    ZalrevikRibbonPageGroup.Visible = True
                Else
                    IsInZalrevikGridColumn.Visible = False
                End If

                ' The digitiser group and its button follow IsDigitalizadorFacturak both ways, so
                ' they are shown or hidden on every call.
                If gGeneralConfig.IsDigitalizadorFacturak Then
                    DigitalizadorRibbonPageGroup.Visible = True
                    Me.DigitalizacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                Else
                    DigitalizadorRibbonPageGroup.Visible = False
                    Me.DigitalizacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Adds one grid column per extra operation field named in the configuration and accumulates
    ''' the SQL select fragments in Campos and CamposSimples. Any exception, including a missing
    ''' configuration, is swallowed and stops at the field where it happened.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try

            FieldOperation = gGeneralConfig.FieldsOperation

            If FieldOperation = "" Then
                ' An empty setting adds nothing.
                Exit Sub
            End If

            ' Entries are separated by "|" and each is "name&alias". For example, "Importe &
            ' Monto|Descuento" gives Campos "Importe as Monto,Descuento": the first entry finds
            ' Campos empty and gets no comma, and the second does.
            Dim arrFields As String() = FieldOperation.Split("|")


            For i = 0 To (arrFields.Count - 1)
                Dim gcFieldnames As New DevExpress.XtraGrid.Columns.GridColumn
                Dim arrField As String() = arrFields(i).Split("&")
                If arrField IsNot Nothing AndAlso arrField.Length > 0 Then
                    Dim FieldName As String = ""
                    Dim FieldDispayName As String = ""

                    FieldName = arrField(0).Trim
                    If arrField.Length > 1 Then
                        FieldDispayName = arrField(1).Trim
                    End If

                    ' Entries whose name is blank after trimming, such as "|&x", are skipped
                    ' entirely.
                    If Not String.IsNullOrEmpty(FieldName) Then
                        If arrField.Length > 1 Then
                            Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), FieldName, FieldDispayName)
                            CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), FieldDispayName)
                        Else
                            Campos &= String.Format("{0}{1}", IIf(Campos = "", "", ","), FieldName)
                            CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), FieldName)
                        End If

                        ' The column is bound and captioned by the alias, and both cell and
                        ' summary use two-decimal currency format.
                        gcFieldnames.FieldName = FieldDispayName
                        gcFieldnames.Caption = FieldDispayName
                        gcFieldnames.SummaryItem.DisplayFormat = "{0:c2}"
                        gcFieldnames.DisplayFormat.FormatString = "{0:c2}"
                        gcFieldnames.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                        Me.InvoicesGridView.Columns.Add(gcFieldnames)
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hides the two receivables policy columns when the "eConfigGral" book cannot be found; when
    ''' it exists their visibility is left untouched.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim MyBookInfo = BookBAL.GetBook("eConfigGral")

            If MyBookInfo Is Nothing Then
                Me.GridColumnCxcFolioPoliza.Visible = False
                Me.GridColumnCxcFolioPolizaCanc.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the freshly loaded configuration has an archive project and automatic
    ''' sending turned on. The result is reported through seActualizoEnZalrevik and
    ''' CanceladoEnZalrevik, which are reset first. The Integer return value is never assigned, so
    ''' the function returns 0.
    ''' </summary>
    Public Function ActualizaEnZalrevik(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Me.CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False
        Dim GeneralConfigInfo As CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
        If GeneralConfigInfo IsNot Nothing AndAlso GeneralConfigInfo.IdZalrevikProject > 0 AndAlso GeneralConfigInfo.IsAutomaticSending2Zalrevik Then
            Dim pProjectInfo As New CLS_ProjectInfo
            Dim ZalrevikSinfConnectionString As String = Nothing
            ' The project list is tried first. When it gives nothing, the license service is
            ' activated and the project is looked up in the system by the global gGeneralConfig
            ' id, then through the license proxy if that returns Nothing.
            ZalrevikSinfConnectionString = Me.FindProjectSinfZalrevik("Zalrevik")

            If String.IsNullOrWhiteSpace(ZalrevikSinfConnectionString) Then
                Dim LicencePrxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                LicencePrxy.LicenseServiceActive()
                pProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                If pProjectInfo Is Nothing Then
                    pProjectInfo = LicencePrxy.GetProject(gGeneralConfig.IdZalrevikProject)
                End If
                ZalrevikSinfConnectionString = SqlHelper.BuildSQLConnectionString(pProjectInfo.EbookServer, pProjectInfo.EbookUser, pProjectInfo.EbookPassword, pProjectInfo.EbookDatabase)
            End If
            Dim Interface2Zalrevik As New CLS_Interface2Zalrevik
            ' Passed by the import and cancellation helpers below; its value is not read
            ' afterwards in this method.
            Dim e As Integer = 0
            Try
                Dim gMaestraBAL As New Satelites.Facturak.Business.CLS_gMaestraBAL
                Dim oEntity_gMaestra As New Satelites.Facturak.Entity.CLS_gMaestraInfo
                ' The archive record is searched by the voucher UUID in the Zalrevik database
                ' resolved above.
                oEntity_gMaestra = gMaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID, ZalrevikSinfConnectionString)

                If oEntity_gMaestra IsNot Nothing AndAlso oEntity_gMaestra.ID > 0 Then

                    ' An existing record is updated in place, marked cancelled or valid from the
                    ' SAT flag, saved and logged. The log entry names the file as series plus
                    ' folio, for example "A15.xml".
                    If ComprobanteInfo.isCancelledSAT = True Then
                        oEntity_gMaestra.Cancelado = True
                        oEntity_gMaestra.Informacion = "Cancelado"
                        gMaestraBAL.Save(oEntity_gMaestra, Nothing, Nothing, ZalrevikSinfConnectionString)
                        Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", oEntity_gMaestra.Serie, oEntity_gMaestra.Folio), "", 0, "Válido", oEntity_gMaestra.Origen, "")
                        Me.CanceladoEnZalrevik = True
                    Else

                        oEntity_gMaestra.Cancelado = False
                        oEntity_gMaestra.Informacion = "Documento Valido."
                        gMaestraBAL.Save(oEntity_gMaestra, Nothing, Nothing, ZalrevikSinfConnectionString)
                        Business.CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", oEntity_gMaestra.Serie, oEntity_gMaestra.Folio), "", 0, "Válido", oEntity_gMaestra.Origen, "")
                        Me.CanceladoEnZalrevik = False
                    End If
                Else

                    If ComprobanteInfo.isCancelledSAT = True Then
                        ' With no existing record, a SAT-cancelled voucher goes through the
                        ' cancellation process and any other through importation, both under the
                        ' "Proveedores" origin.
                        Interface2Zalrevik.StartCancelacion(ComprobanteInfo.UUID, ZalrevikSinfConnectionString, Me.SplashScreenManager1, "Proveedores", e)
                        Me.CanceladoEnZalrevik = True
                    Else
                        Interface2Zalrevik.StartImportation(ComprobanteInfo.UUID, ZalrevikSinfConnectionString, Me.SplashScreenManager1, "Proveedores", e)
                        Me.CanceladoEnZalrevik = False
                    End If
                End If
                ' Reached only when no step threw, so a shown error leaves this flag false for the
                ' caller.
                seActualizoEnZalrevik = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If


    End Function

    ''' <summary>
    ''' Returns true only when the SAT service answers with a state other than "CANCELADO", compared
    ''' trimmed and case-insensitively. No answer or any exception also gives false, so false means
    ''' either cancelled or not verified.
    ''' </summary>
    Public Function EsVigenteAnteSAT(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim EsVigente As Boolean = False
        Try
            Using MyConsultas As New ConsultaCFDI.ConsultaCFDIServiceClient

                ' Query parameters: issuer RFC with "&" written as "&amp;", receiver RFC, total
                ' with six decimals, and the trimmed UUID. For example, a total of 1160.5 is sent
                ' as "1160.500000".
                Dim sURL As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), ComprobanteInfo.ReceptorRfc, Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"), ComprobanteInfo.UUID.ToString.Trim)
                ' The service client is closed by the Using block once the answer has been read.
                Dim acuseci As ConsultaCFDI.Acuse = MyConsultas.Consulta(sURL)
                If acuseci IsNot Nothing Then
                    If acuseci.Estado.Trim.ToUpper = "CANCELADO" Then
                        EsVigente = False
                    Else
                        EsVigente = True
                    End If
                End If

            End Using
        Catch ex As Exception
        End Try
        Return EsVigente
    End Function

End Class
