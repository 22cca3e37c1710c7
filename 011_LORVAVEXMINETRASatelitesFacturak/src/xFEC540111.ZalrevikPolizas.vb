' Handles a ribbon form over an invoice grid. It enables buttons from user permissions and adjusts
' grid columns from the general configuration, adding currency columns listed in FieldsOperation.
' It mirrors an invoice's SAT cancellation state into the Zalrevik master table and checks a
' CFDI's status with SAT's consultation service. Its ribbon actions generate Aldevia payments,
' filter the grid to invoices with a balance, and build journal entries that are exported to Excel
' and optionally saved. They share bEnableEvents as a re-entry guard, CargaPxP as a flag telling
' whether the grid already holds only pending invoices, gGeneralConfig, and SplashScreenManager1,
' whose wait form every action closes in its Finally block.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Procesos.Aldevia
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_PermissionBAL

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Permisos"
    ''' <summary>
    ''' Reads the permission array once and maps three fixed positions (13, 17, 21) onto the viewer,
    ''' export and payment buttons. When the array is Nothing, the buttons keep their designer
    ''' state.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim oPermissionBAL As New CLS_PermissionBAL()
            FacturakPermissions = oPermissionBAL.GetUserPermissionsOverFacturak()

            If Not FacturakPermissions Is Nothing Then
                ' Indexes are read in order, so an out-of-range index jumps to the Catch and
                ' leaves the buttons after it unchanged. Errors are only shown, never rethrown.
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
                PagarFacturaBarButtonItem.Enabled = FacturakPermissions(21)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub
#End Region
#Region "ExtraColumns"

    ''' <summary>
    ''' Acts only when a configuration with Id &gt; 0 is loaded. Otherwise every column keeps its
    ''' designer visibility.
    ''' </summary>
    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                ' Under CFDI 3.3, the UUID and stamping-date columns are hidden. Other versions
                ' leave them as they are.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If
                ' Without a Zalrevik project the archive-status column means nothing, so it is
                ' hidden.
                If gGeneralConfig.IdZalrevikProject > 0 Then
                Else
                    IsInZalrevikGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Parses FieldsOperation as "field&amp;alias|field&amp;alias". Each entry adds text to the
    ''' Campos and CamposSimples fields and adds one grid column. With Campos empty,
    ''' "Importe&amp;Imp|Iva" gives Campos "Importe as Imp,Iva", a column with field name "Imp" and
    ''' caption "Imp", and a column with field name "Iva" and an empty caption. Campos and
    ''' CamposSimples are appended to, not reset, so a second call adds the same fields again.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            ' Needs gGeneralConfig to be set. If it is Nothing, the resulting exception lands in
            ' the Catch and no columns are added.
            FieldOperation = gGeneralConfig.FieldsOperation

            ' In VB, comparing Nothing with "" is True, so an unset FieldsOperation also skips the
            ' parsing.
            If FieldOperation <> "" Then
                Dim ararrFieldOperation As String() = FieldOperation.Split(New Char() {"|"c})
                For j As Integer = 0 To ararrFieldOperation.Count - 1 Step 1
                    Dim newColumn As New DevExpress.XtraGrid.Columns.GridColumn
                    Dim ararrFieldOperationColumn As String() = ararrFieldOperation(j).Split(New Char() {"&"c})
                    If Not ararrFieldOperationColumn Is Nothing AndAlso ararrFieldOperationColumn.Length > 0 Then
                        Dim ArrFieldOperationColumn As String = ""
                        Dim ArrFieldOperationColumnAlias As String = ""
                        ArrFieldOperationColumn = ararrFieldOperationColumn(0).Trim
                        If ararrFieldOperationColumn.Length > 1 Then
                            ArrFieldOperationColumnAlias = ararrFieldOperationColumn(1).Trim
                        End If
                        ' Blank segments, such as the one after a trailing "|", give an empty
                        ' field name and are skipped without adding a column.
                        If Not String.IsNullOrEmpty(ArrFieldOperationColumn) Then
                            If ararrFieldOperationColumn.Length > 1 Then
                                ' When an alias is given, the query returns the field under that
                                ' alias, which is why the alias becomes the grid column's
                                ' FieldName below.
                                Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), ArrFieldOperationColumn, ArrFieldOperationColumnAlias)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), ArrFieldOperationColumnAlias)
                            Else
                                Campos &= String.Format("{0}{1}", IIf(Campos = "", "", ","), ArrFieldOperationColumn)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), ArrFieldOperationColumn)
                            End If
                            newColumn.FieldName = If(String.IsNullOrEmpty(ArrFieldOperationColumnAlias), ArrFieldOperationColumn, ArrFieldOperationColumnAlias)
                            newColumn.Caption = ArrFieldOperationColumnAlias
                            ' Every added column is shown as currency with two decimals, whatever
                            ' the field's data type.
                            newColumn.SummaryItem.DisplayFormat = "{0:c2}"
                            newColumn.DisplayFormat.FormatString = "{0:c2}"
                            newColumn.DisplayFormat.FormatType = FormatType.Custom
                            InvoicesGridView.Columns.Add(newColumn)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Hides both cxc journal-folio columns when the "eConfigGral" book cannot be loaded. A found
    ''' book leaves them visible.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim GeneralConfiguracionCxc As CLS_BookInfo = (New CLS_Book).GetBook("eConfigGral")
            If GeneralConfiguracionCxc Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Updates Zalrevik for one invoice and reports the outcome only through CanceladoEnZalrevik
    ''' and seActualizoEnZalrevik. Both are reset at entry, so callers read them right after the
    ''' call. The connection string comes first from FindProjectSinfZalrevik. Failing that, it comes
    ''' from the project stored in the system, then from the license service. An existing master
    ''' record found by UUID is updated in place and logged. Otherwise, a cancellation or an
    ''' importation is started through CLS_Interface2Zalrevik.
    ''' </summary>
    Public Function ActualizaEnZalrevik(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False
        Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL
        Dim oGeneralConfigInfo As CLS_GeneralConfigInfo = oGeneralConfigBAL.LoadGeneralConfiguracion
        ' The sync only runs when a Zalrevik project is configured and automatic sending is on.
        If Not oGeneralConfigInfo Is Nothing AndAlso oGeneralConfigInfo.IdZalrevikProject > 0 AndAlso oGeneralConfigInfo.IsAutomaticSending2Zalrevik Then
            Dim MasterProjectInfo As New CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim EbookSinfConnectionString As String = Nothing
            EbookSinfConnectionString = FindProjectSinfZalrevik("Zalrevik")
            If String.IsNullOrWhiteSpace(EbookSinfConnectionString) Then
                Dim ChkNETServicio As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                ChkNETServicio.LicenseServiceActive()
                Dim BookProject As New CHK_NET.BusinessLayer.CLS_Project
                MasterProjectInfo = BookProject.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

                ' The license service is asked only when the local system has no project with that
                ' id.
                If MasterProjectInfo Is Nothing Then
                    MasterProjectInfo = ChkNETServicio.GetProject(gGeneralConfig.IdZalrevikProject)
                End If
                If MasterProjectInfo Is Nothing Then
                    MessageBox.Show("No fue posible obtener el proyecto de Zalrevik.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Leaving here keeps both flags False, since nothing was sent.
                    Exit Function
                End If
                EbookSinfConnectionString = SqlHelper.BuildSQLConnectionString(MasterProjectInfo.EbookServer, MasterProjectInfo.EbookUser, MasterProjectInfo.EbookPassword, MasterProjectInfo.EbookDatabase)
            End If
            Dim Interface2Zalrevik As New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
            Dim InterfdaceGT2GD As New CLS_Interface2Zalrevik
            Dim NewIDMaestra As Integer = 0
            Dim IdBitacora As String = ""
            Try
                Dim GMaestraBal As New CLS_gMaestraBAL
                Dim GMaestra As New CLS_gMaestraInfo
                GMaestra = GMaestraBal.GetEntityObjectsByUUID(ComprobanteInfo.UUID, EbookSinfConnectionString)
                ' An ID above zero means the invoice already exists in Zalrevik, so only its
                ' cancelled flag and info text change and nothing is re-imported.
                If Not GMaestra Is Nothing AndAlso GMaestra.ID > 0 Then
                    If ComprobanteInfo.isCancelledSAT Then
                        GMaestra.Cancelado = True
                        GMaestra.Informacion = "Cancelado"
                        GMaestraBal.Save(GMaestra, Nothing, Nothing, EbookSinfConnectionString)
                        CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", GMaestra.Serie, GMaestra.Folio), "", 0, "Válido", GMaestra.Origen, "")
                        CanceladoEnZalrevik = True
                    Else
                        GMaestra.Cancelado = False
                        GMaestra.Informacion = "Documento Valido."
                        GMaestraBal.Save(GMaestra, Nothing, Nothing, EbookSinfConnectionString)
                        CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", GMaestra.Serie, GMaestra.Folio), "", 0, "Válido", GMaestra.Origen, "")
                        CanceladoEnZalrevik = False
                    End If
                Else
                    If ComprobanteInfo.isCancelledSAT Then
                        Dim Respuesta As Hashtable = InterfdaceGT2GD.StartCancelacion(ComprobanteInfo.UUID, EbookSinfConnectionString, SplashScreenManager1, "Proveedores", NewIDMaestra)
                        CanceladoEnZalrevik = True
                    Else
                        Dim Respuesta As Hashtable = InterfdaceGT2GD.StartImportation(ComprobanteInfo.UUID, EbookSinfConnectionString, SplashScreenManager1, "Proveedores", NewIDMaestra)
                        CanceladoEnZalrevik = False
                    End If
                End If
                ' Reached only when no step threw. Any exception shows its message and leaves this
                ' flag False.
                seActualizoEnZalrevik = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If
    End Function
    ''' <summary>
    ''' Returns True when SAT reports any state other than "CANCELADO" (trimmed, case-insensitive),
    ''' so "Vigente" gives True and " cancelado" gives False. A Nothing acuse or any exception
    ''' returns the initial False, so an unreachable service reads as not valid.
    ''' </summary>
    Public Function EsVigenteAnteSAT(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        EsVigenteAnteSAT = False
        Try
            Using ConsultaCFDIService As ConsultaCFDI.ConsultaCFDIServiceClient = New ConsultaCFDI.ConsultaCFDIServiceClient
                ' The issuer RFC can contain "&", which is escaped as "&amp;" in the query. The
                ' total is sent with six decimals, so 1160.5 becomes "1160.500000".
                Dim Expresion As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                                           ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"),
                                                           ComprobanteInfo.ReceptorRfc,
                                                           Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"),
                                                           ComprobanteInfo.UUID.ToString.Trim)
                Dim acuse As ConsultaCFDI.Acuse = ConsultaCFDIService.Consulta(Expresion)
                If Not acuse Is Nothing Then
                    If acuse.Estado.Trim.ToUpper = "CANCELADO" Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the license serial equals one fixed value or the project code
    ''' converts to one fixed number. Because Or evaluates both sides, CDbl runs even when the
    ''' serial matches, and a non-numeric project code throws. That path shows a message and returns
    ''' the default False.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim Code As String = [GLOBAL].CONFIG.LicenseCode
            Dim Serial As String = [GLOBAL].CONFIG.LicenseSerial

            If Serial = "XXXX-XXXX-0000-0001" Or CDbl([GLOBAL].CONFIG.ProjectCode) = 94646 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Generates one Aldevia payment for the operations from GetOperations. bEnableEvents blocks
    ''' re-entry while it runs. It first makes sure the general configuration and the accounting
    ''' connection string exist, loading them if needed. It then validates every operation before
    ''' any payment is created, so one bad invoice aborts the whole batch with a message.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            Dim oRecepcion_Pago As CLS_RecepcionPagos

            If gGeneralConfig Is Nothing Then
                Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL
                gGeneralConfig = oGeneralConfigBAL.LoadGeneralConfiguracion
            End If
            If Not gGeneralConfig Is Nothing Then
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
            oRecepcion_Pago = New CLS_RecepcionPagos
            oRecepcion_Pago.SplashScreenManager1 = SplashScreenManager1
            oRecepcion_Pago.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
            Dim _CLS_OperacionInfoList As List(Of CLS_OperacionInfo) = GetOperations()
            Dim cxcFolioPoliza As CLS_OperacionInfo = Nothing

            Dim ClientBook As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            For i As Integer = 0 To _CLS_OperacionInfoList.Count - 1 Step 1
                Dim ClientInfo As New MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' An IDCliente of 0 means the client is looked up by RFC alone. Otherwise, the RFC
                ' and the id are used together.
                If _CLS_OperacionInfoList(i).IDCliente = 0 Then
                    ClientInfo = ClientBook.GetClient(_CLS_OperacionInfoList(i).Receptor.Rfc)
                Else
                    ClientInfo = ClientBook.GetClient(_CLS_OperacionInfoList(i).Receptor.Rfc, _CLS_OperacionInfoList(i).IDCliente)
                End If
                ' A client with no ledger account cannot take a payment entry, so the batch stops
                ' here.
                If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then
                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", _CLS_OperacionInfoList(i).Receptor.Rfc))
                End If
                Dim oPolizaBAL As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL
                oPolizaBAL.ConnectionString = gSinfConnectionString
                ' The outstanding balance comes from the journal entries posted to the client's
                ' ledger account for that invoice folio.
                Dim Saldo As Double = Convert.ToDouble(oPolizaBAL.GetSaldoFactura(ClientInfo.CveCtaContable, _CLS_OperacionInfoList(i).FolioNumber))
                ' An invoice counts as unaccounted when its cxc journal folio is empty or "0".
                ' That check runs before the balance test, so an unaccounted invoice reports that
                ' error even if its balance is zero.
                If String.IsNullOrEmpty(_CLS_OperacionInfoList(i).cxcFolioPoliza) OrElse _CLS_OperacionInfoList(i).cxcFolioPoliza = "0" Then
                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", _CLS_OperacionInfoList(i).FolioNumber))
                ElseIf Saldo <= 0 Then
                    Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                End If
            Next
            If _CLS_OperacionInfoList IsNot Nothing AndAlso _CLS_OperacionInfoList.Count > 0 AndAlso oRecepcion_Pago.GenerarPago_Aldevia(_CLS_OperacionInfoList, cxcFolioPoliza, False, 0) Then
                ' Events are re-enabled before the simulated Search click so that the grid reload
                ' runs with events on. The Finally block sets the flag again in every case.
                bEnableEvents = True
                SearchSimpleButton.PerformClick()
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                ' When cxcFolioPoliza is Nothing, the message shows empty brackets and no voucher
                ' text.
                Dim TxtmComprobante As String = If(Not cxcFolioPoliza Is Nothing, String.Format(" y el comprobante [{0}-{1}]", cxcFolioPoliza.FolioSerie, cxcFolioPoliza.FolioNumber), "")
                MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(cxcFolioPoliza Is Nothing, "", cxcFolioPoliza.cxcFolioPoliza), TxtmComprobante), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
        Finally
            MyBase.SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
#End Region
#Region "Atributos"

#End Region
#Region "Poliza Pendientes x Pagar"
    ''' <summary>
    ''' Loads every invoice of the chosen year in mode 0 and clears CargaPxP. That way the pending
    ''' filter next works on the loaded table instead of reloading.
    ''' </summary>
    Private Sub VerFacturasANIOBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerFacturasANIOBarButtonItem.ItemClick
        Dim ANOSeleccionado As Integer = Convert.ToInt32(YearSpinEdit.Value)
        CargaFacturasPorAnio(ANOSeleccionado, 0)
        CargaPxP = False
    End Sub
    ''' <summary>
    ''' With rows loaded and not yet filtered, it removes paid or cancelled rows straight from the
    ''' bound DataTable without querying again. In every other case, it reloads the year in mode 1.
    ''' Either way CargaPxP ends True.
    ''' </summary>
    Private Sub FactPendxPagarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FactPendxPagarBarButtonItem.ItemClick
        Try
            If InvoicesGridView.RowCount > 0 Then
                If Not CargaPxP Then
                    bEnableEvents = False
                    Cursor = Cursors.WaitCursor
                    If Not SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.ShowWaitForm()
                    End If
                    SplashScreenManager1.SetWaitFormDescription("Cargando facturas con saldo positivo...")
                    Dim dt As DataTable = InvoicesGridControl.DataSource
                    ' Select copies the matching rows into an array first, so removing them inside
                    ' the loop does not disturb the enumeration. A balance under one unit, such as
                    ' 0.50, counts as paid.
                    Dim dr() As DataRow = dt.Select("Saldo < 1 OR isCancelled = 1")
                    For Each drow As DataRow In dr
                        dt.Rows.Remove(drow)
                    Next
                    InvoicesGridControl.DataSource = dt
                    InvoicesGridView.RefreshData()
                    CargaPxP = True
                Else
                    Dim ANOSeleccionado As Integer = Convert.ToInt32(YearSpinEdit.Value)
                    CargaFacturasPorAnio(ANOSeleccionado, 1)
                    CargaPxP = True
                End If
            Else
                Dim ANOSeleccionado As Integer = Convert.ToInt32(YearSpinEdit.Value)
                CargaFacturasPorAnio(ANOSeleccionado, 1)
                CargaPxP = True
            End If
        Catch ex As Exception
            MessageBox.Show("FactPendxPagarBarButtonItem_ItemClick: " & ex.Message)
        Finally
            MyBase.SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds journal entries for the grid's invoices after the user confirms. It drops paid or
    ''' cancelled rows unless the grid is already filtered. It then accounts each row into
    ''' ePoliza_Dataset while collecting the returned CLS_PolizaInfo objects. The header table is
    ''' written to an Excel file and opened, and the collected list is saved only if the user
    ''' confirms a second time.
    ''' </summary>
    Private Sub GeneraPolizasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraPolizasBarButtonItem.ItemClick
        Try
            If bEnableEvents Then
                bEnableEvents = False
                Dim I As Integer = 1
                If InvoicesGridView.RowCount > 0 Then
                    If DialogResult.OK = MessageBox.Show("¿Desea iniciar el proceso de generación de pólizas?",
                                                         "Información",
                                                         MessageBoxButtons.OKCancel,
                                                         MessageBoxIcon.Information) Then
                        Dim TipoTransaction = "F"
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        SplashScreenManager1.SetWaitFormDescription("Generando Pólizas...")
                        MyBase.SetProgramMessage("Inicializando proceso...")
                        Dim ConnectionArray As String = [GLOBAL].CONFIG.SystemConnectionString
                        ' The filter "1 > 2" is never true, so the dataset starts with its
                        ' structure and no rows. It then holds only the entries generated below.
                        ePoliza_Dataset = New CLS_BookDataset("ePoliza", "1 > 2", "", ConnectionArray)
                        Dim dt As DataTable = InvoicesGridControl.DataSource
                        MyBase.SetProgramMessage("Generando Pólizas...")
                        If Not CargaPxP Then
                            ' dt is the table bound to the grid, so these removals also drop the
                            ' rows from the grid itself.
                            Dim dr() As DataRow = dt.Select("Saldo < 1 OR isCancelled = 1")
                            For Each drow As DataRow In dr
                                dt.Rows.Remove(drow)
                            Next
                        End If

                        Dim Defaultbooks As New CLS_AccountingSystemBAL() With {
                                      .ConnectionString = ConnectionArray
                                  }
                        Dim AccountingSystemInfo As CLS_AccountingSystemInfo
                        AccountingSystemInfo = Defaultbooks.GetEntityObjects("SINF")
                        Dim _CLS_Contabiliza As New CLS_ContabilizaBAL() With {
                            .ConnectionString = ConnectionArray
                        }
                        ' The same folio variable is passed to every row's accounting call and
                        ' shown in the final saved message.
                        Dim PolizaFolio As Integer = 190000000
                        Dim PolizaInfoList As New List(Of CLS_PolizaInfo)
                        For Each row As DataRow In dt.Rows
                            SplashScreenManager1.SetWaitFormDescription(String.Format("Generando Pólizas [{0}] de [{1}]...", I, dt.Rows.Count))
                            PolizaInfoList.AddRange(_CLS_Contabiliza.ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ePoliza_Dataset,
                                                                                            Now, PolizaFolio, row,
                                                                                            TipoTransaction,
                                                                                            False, True))
                            I += 1
                        Next
                        SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")
                        MyBase.SetProgramMessage("Terminando proceso...")
                        ' Now.Ticks makes each run's file name different. The file lands in the
                        ' process's current directory and is written only when the header table
                        ' has rows, so the File.Exists check decides whether anything opens.
                        Dim FileExcel As String = Path.Combine(Environment.CurrentDirectory, String.Format("Poliza{0}.xls", Now.Ticks))
                        If Not ePoliza_Dataset Is Nothing AndAlso
                            Not ePoliza_Dataset.HeaderTable Is Nothing AndAlso
                            ePoliza_Dataset.HeaderTable.Rows.Count > 0 Then
                            CLS_Excel.Save2ExcelFile(ePoliza_Dataset.HeaderTable, FileExcel)
                        End If

                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If

                        If File.Exists(FileExcel) Then
                            ' Process.Start opens the workbook with whatever application is
                            ' registered for .xls files.
                            Process.Start(FileExcel)
                        End If

                        If (Not ePoliza_Dataset Is Nothing AndAlso
                            Not ePoliza_Dataset.HeaderTable Is Nothing AndAlso
                            ePoliza_Dataset.HeaderTable.Rows.Count > 0) Then
                            If MessageBox.Show("¿Guardar pólizas generadas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                                ' Uses the selected month index when it is above zero and falls
                                ' back to 6 otherwise, so index 0 gives 6 and index 3 gives 3.
                                Dim MesContabilizacion As Integer = If(MonthComboBoxEdit.SelectedIndex > 0, MonthComboBoxEdit.SelectedIndex, 6)
                                Dim PolizaBal As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                                ' Saves the collected CLS_PolizaInfo list, not the header table
                                ' that was exported to Excel.
                                PolizaBal.Save(PolizaInfoList, Nothing)
                                MessageBox.Show(String.Format("Poliza guardada correctamente con el folio: {0}", PolizaFolio), "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show("GeneraPolizasBarButtonItem_ItemClick: " & ex.Message)
        Finally
            ' The grid's check-mark selection is cleared on every exit, including cancel and
            ' error, so a rerun starts with nothing selected.
            TempGridCheckMarksSelection.ClearSelection()
            MyBase.SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

End Class
