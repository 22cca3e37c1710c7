' Manages the invoice grid of a ribbon form and the accounting work started from it. Columns are
' hidden or added according to the general configuration, and the operation-field settings are
' appended to the Campos and CamposSimples select lists. Other routines push a voucher's
' cancellation status to the Zalrevik project database and query its current status with the SAT
' service. Ribbon handlers load invoices by year, narrow the grid to invoices with a balance,
' build Aldevia payments and generate pólizas that are exported to Excel and optionally saved. The
' handlers share the bEnableEvents guard, the CargaPxP flag, SplashScreenManager1 and the grid's
' DataTable, and they restore the guard, cursor and wait form in Finally blocks.
Imports System.Xml
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess.Functions
Imports eFacturasCore.CFDv40.BusinessLayer
Imports eFacturasCore.CFDv40.BusinessLayer.Funciones
Imports eFacturasCore.CFDv40.BusinessLayer.PDF
Imports eFacturasCore.CFDv40.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports CHK_NETWinForms.Reportes
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports BlobStorage

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

' FieldOperation is declared in xFEC540111.LoadAndViewers.vb; built once there.
#If False Then
    Public Property FieldOperation As String
#End If

#Region " Private Methods "

    ''' <summary>
    ''' Hides grid columns that the loaded configuration makes irrelevant. When gGeneralConfig is
    ''' Nothing or its Id is zero or less, nothing is hidden. Errors are reported in a message box
    ''' instead of being propagated to the caller.
    ''' </summary>
    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                ' For CFDI 3.2 vouchers the UUID and stamp-date columns are hidden.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If

                ' An IdZalrevikProject of zero or less means no archive project is set, so the
                ' archive status column is hidden.
                If gGeneralConfig.IdZalrevikProject <= 0 Then
                    IsInZalrevikGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the operation-fields setting and adds one currency-formatted grid column per entry,
    ''' while appending the matching SQL expressions to Campos and CamposSimples. Entries are
    ''' separated by "|", and each entry is "field&amp;alias". For example, "Importe&amp;Monto|Iva"
    ''' adds "Importe as Monto,Iva" to Campos and two columns bound to Monto and Iva. Campos is
    ''' appended to and never reset, so a second call repeats the fields and adds duplicate columns.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            FieldOperation = gGeneralConfig.FieldsOperation
            ' A Nothing string compares equal to "" in VB, so a missing setting adds no columns.
            If FieldOperation <> "" Then
                Dim ArrayCF() As String = FieldOperation.Split(CChar("|"))
                For icf As Integer = 0 To ArrayCF.Count - 1
                    Dim NewColumn As New GridColumn
                    ' Split always returns at least one element. Blank entries, such as the one
                    ' after a trailing "|", are skipped by the empty-field check below.
                    Dim ArrayCC() As String = ArrayCF(icf).Split(CChar("&"))
                    If ArrayCC IsNot Nothing AndAlso ArrayCC.Length > 0 Then
                        Dim Field As String = ""
                        Dim ColumnName As String = ""
                        Field = ArrayCC(0).Trim
                        If ArrayCC.Length > 1 Then ColumnName = ArrayCC(1).Trim
                        If Not String.IsNullOrEmpty(Field) Then
                            If ArrayCC.Length > 1 Then
                                ' With an alias, the select expression is "field as alias". The
                                ' leading comma is added only when Campos already holds something.
                                Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), Field, ColumnName)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), ColumnName)
                            Else
                                Campos &= String.Format("{0}{1}", IIf(Campos = "", "", ","), Field)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), Field)
                            End If

                            ' The extra column binds to the alias, or to the field when there is none,
                            ' and shows currency with two decimals in both cells and summary.
                            NewColumn.FieldName = If(String.IsNullOrEmpty(ColumnName), Field, ColumnName)
                            NewColumn.Caption = ColumnName
                            NewColumn.SummaryItem.DisplayFormat = "{0:c2}"
                            NewColumn.DisplayFormat.FormatString = "{0:c2}"
                            NewColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                            InvoicesGridView.Columns.Add(NewColumn)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the two receivables póliza-folio columns when no book named "eConfigGral" exists.
    ''' Otherwise the columns keep their current visibility.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim LocBook As New CLS_Book
            Dim BookEntity As CLS_BookInfo = LocBook.GetBook("eConfigGral")
            If BookEntity Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a voucher's cancellation status into the Zalrevik project database. The configuration
    ''' is reloaded here rather than taken from gGeneralConfig, and work is done only when a project
    ''' id above zero is set and automatic sending is enabled. The connection string comes first
    ''' from FindProjectSinfZalrevik. When that is blank, it is built from the project's stored
    ''' server credentials. Callers read CanceladoEnZalrevik and seActualizoEnZalrevik afterwards to
    ''' learn the outcome.
    ''' </summary>
    Public Function ActualizaEnZalrevik(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Both flags are cleared first, so an early exit or an error leaves them False.
        ' seActualizoEnZalrevik becomes True only after the whole sync block completes.
        CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False
        Dim GeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
        If GeneralConfig IsNot Nothing AndAlso GeneralConfig.IdZalrevikProject > 0 Then
            If GeneralConfig.IsAutomaticSending2Zalrevik Then
                Dim PryInfo As New CLS_ProjectInfo
                Dim ConnectionString As String = Nothing

                ConnectionString = FindProjectSinfZalrevik("Zalrevik")

                ' Fallback path: the license service is activated, and the project is looked up
                ' locally and then through the license service. If both lookups return Nothing,
                ' the user is told and the function exits.
                If String.IsNullOrWhiteSpace(ConnectionString) Then
                    Dim ProxyLicense As New CLS_LicenseServiceProxy
                    ProxyLicense.LicenseServiceActive()
                    PryInfo = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                    If PryInfo Is Nothing Then PryInfo = ProxyLicense.GetProject(gGeneralConfig.IdZalrevikProject)
                    If PryInfo Is Nothing Then
                        MessageBox.Show("No fue posible obtener el proyecto de Zalrevik.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If

                    ConnectionString = SqlHelper.BuildSQLConnectionString(PryInfo.EbookServer, PryInfo.EbookUser, PryInfo.EbookPassword, PryInfo.EbookDatabase)
                End If

                Dim Interfaz As New CLS_Interface2Zalrevik
                Dim NewId As Integer = 0
                Try
                    Dim BAl As New CLS_gMaestraBAL
                    Dim TempDoc As New CLS_gMaestraInfo
                    TempDoc = BAl.GetEntityObjectsByUUID(ComprobanteInfo.UUID, ConnectionString)
                    ' When the UUID already exists in the target database, only its Cancelado flag
                    ' and Informacion text are rewritten and saved. A log entry then records
                    ' either a cancellation or a sending, keyed by serie and folio as the XML
                    ' name.
                    If TempDoc IsNot Nothing AndAlso TempDoc.ID > 0 Then
                        If ComprobanteInfo.isCancelledSAT Then
                            TempDoc.Cancelado = True
                            TempDoc.Informacion = "Cancelado"
                            BAl.Save(TempDoc, Nothing, Nothing, ConnectionString)
                            CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", TempDoc.Serie, TempDoc.Folio), "", 0, "Válido", TempDoc.Origen, "")
                            CanceladoEnZalrevik = True
                        Else
                            TempDoc.Cancelado = False
                            TempDoc.Informacion = "Documento Valido."
                            BAl.Save(TempDoc, Nothing, Nothing, ConnectionString)
                            CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", TempDoc.Serie, TempDoc.Folio), "", 0, "Válido", TempDoc.Origen, "")
                            CanceladoEnZalrevik = False
                        End If
                    Else
                        ' When the UUID is not there yet, the interface either registers the
                        ' cancellation or imports the voucher under the "Proveedores" origin. The
                        ' choice depends on the voucher's SAT cancellation state.
                        If ComprobanteInfo.isCancelledSAT Then 'Cuando es cancelado por el SAT
                            Interfaz.StartCancelacion(ComprobanteInfo.UUID, ConnectionString, SplashScreenManager1, "Proveedores", NewId)
                            CanceladoEnZalrevik = True
                        Else
                            Interfaz.StartImportation(ComprobanteInfo.UUID, ConnectionString, SplashScreenManager1, "Proveedores", NewId)
                            CanceladoEnZalrevik = False
                        End If
                    End If
                    seActualizoEnZalrevik = True
                Catch ex2 As Exception
                    MessageBox.Show(ex2.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the SAT CFDI query service whether a voucher is still current. The query carries the
    ''' emitter RFC, receiver RFC, total and UUID. The total is written with six decimals, so 1160.5
    ''' becomes "1160.500000". The result is True only when an acuse comes back and its Estado,
    ''' trimmed and upper-cased, is not "CANCELADO". A missing acuse or any exception leaves the
    ''' default False.
    ''' </summary>
    Public Function EsVigenteAnteSAT(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim IsVigente As Boolean = False
        Try
            Using ClienteSat As New ConsultaCFDI.ConsultaCFDIServiceClient
                ' An ampersand in the emitter RFC is written as "&amp;" so that it does not split
                ' the query into an extra parameter.
                Dim Param As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), ComprobanteInfo.ReceptorRfc, Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"), ComprobanteInfo.UUID.ToString().Trim)

                Dim AcuseCFDI_SAT As ConsultaCFDI.Acuse = ClienteSat.Consulta(Param)
                If AcuseCFDI_SAT IsNot Nothing Then
                    If AcuseCFDI_SAT.Estado.Trim.ToUpper = "CANCELADO" Then
                        IsVigente = False
                    Else
                        IsVigente = True
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try
        Return IsVigente
    End Function

    ''' <summary>
    ''' Reports whether the license serial or the project code equals one of two fixed values. Both
    ''' comparisons are evaluated because Or does not short-circuit.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim CodigoLicencia As String = [GLOBAL].CONFIG.LicenseCode
            Dim SerialLicencia As String = [GLOBAL].CONFIG.LicenseSerial
            Dim ClaveProyecto As Double = [GLOBAL].CONFIG.ProjectCode

            If SerialLicencia = "XXXX-XXXX-0000-0001" Or ClaveProyecto = 94646 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds one payment for the operations returned by GetOperations. The bEnableEvents guard
    ''' blocks re-entry while the process runs and is always restored in Finally. Before anything is
    ''' generated, the general configuration and the SINF connection string are loaded if they are
    ''' missing. A failed configuration load throws and ends the process with a message.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                If gGeneralConfig Is Nothing Then
                    Dim ConfBAL As New BusinessLayer.CLS_GeneralConfigBAL
                    gGeneralConfig = ConfBAL.LoadGeneralConfiguracion
                End If
                If gGeneralConfig IsNot Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                Dim Pago As New CLS_RecepcionPagos
                Pago.SplashScreenManager1 = Me.SplashScreenManager1
                Pago.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
                Dim ListOperHeaderInfo As List(Of CLS_OperacionInfo) = Me.GetOperations
                Dim PolzaPagoInfo As CLS_OperacionInfo = Nothing
                Dim ClientBAl As New Client
                ' Every operation is validated before any payment is created. One invoice whose
                ' client has no account, that is not posted, or that has no balance aborts the
                ' whole batch with its own message.
                For Cont As Integer = 0 To ListOperHeaderInfo.Count - 1
                    Dim Cliente As New CLS_ClientInfo
                    ' An IDCliente of zero means the client is looked up by RFC alone. Otherwise
                    ' the RFC and the id are used together.
                    If ListOperHeaderInfo(Cont).IDCliente = 0 Then
                        Cliente = ClientBAl.GetClient(ListOperHeaderInfo(Cont).Receptor.Rfc)
                    Else
                        Cliente = ClientBAl.GetClient(ListOperHeaderInfo(Cont).Receptor.Rfc, ListOperHeaderInfo(Cont).IDCliente)
                    End If
                    If Cliente Is Nothing OrElse String.IsNullOrEmpty(Cliente.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", ListOperHeaderInfo(Cont).Receptor.Rfc))
                    Dim CxcBAL As New CLS_PolizaBAL
                    CxcBAL.ConnectionString = gSinfConnectionString
                    ' The balance is read through the client's accounting account and the invoice
                    ' folio, using the SINF connection set on the póliza BAL.
                    Dim Saldo As Double = Convert.ToDouble(CxcBAL.GetSaldoFactura(Cliente.CveCtaContable, ListOperHeaderInfo(Cont).FolioNumber))
                    'Se comprueba si está contabilzada en SINF
                    If String.IsNullOrEmpty(ListOperHeaderInfo(Cont).cxcFolioPoliza) OrElse ListOperHeaderInfo(Cont).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", ListOperHeaderInfo(Cont).FolioNumber))
                    End If

                    If Saldo <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                Next
                If ListOperHeaderInfo IsNot Nothing AndAlso ListOperHeaderInfo.Count > 0 Then
                    ' PolzaPagoInfo is passed in and read again afterwards. If it is still
                    ' Nothing, the success message leaves out both the póliza folio and the
                    ' voucher part.
                    If Pago.GenerarPago_Aldevia(ListOperHeaderInfo, PolzaPagoInfo, False, 0) Then
                        ' The guard is re-enabled before the search button is clicked, so the grid
                        ' reload runs with events on.
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        Dim StrCfd As String = If(PolzaPagoInfo IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", PolzaPagoInfo.FolioSerie, PolzaPagoInfo.FolioNumber), "")
                        MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", If(PolzaPagoInfo Is Nothing, "", PolzaPagoInfo.cxcFolioPoliza), StrCfd), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
            Finally
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region " Event's Handlers "

    ''' <summary>
    ''' Loads the full list of invoices for the year shown in the spin edit (mode 0). CargaPxP is
    ''' cleared so the pending filter knows the grid holds unfiltered data.
    ''' </summary>
    Private Sub VerFacturasANIOBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerFacturasANIOBarButtonItem.ItemClick
        Dim CurrentYear As Integer = Convert.ToInt32(YearSpinEdit.Value)
        CargaFacturasPorAnio(CurrentYear, 0)
        CargaPxP = False
    End Sub

    ''' <summary>
    ''' Narrows the grid to invoices that still have a balance. If the grid already holds the full
    ''' list, rows are removed in place. Otherwise the year is reloaded in mode 1. Either way
    ''' CargaPxP ends True, and a second press takes the reload path.
    ''' </summary>
    Private Sub FactPendxPagarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FactPendxPagarBarButtonItem.ItemClick
        Try
            If InvoicesGridView.RowCount > 0 Then
                If Not CargaPxP Then
                    bEnableEvents = False
                    Cursor = Cursors.WaitCursor
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormDescription("Cargando facturas con saldo positivo...")
                    Dim DataTable As DataTable = CType(InvoicesGridControl.DataSource, DataTable)
                    ' A row is removed when its balance is under 1 or it is cancelled, so a Saldo
                    ' of 0.50 is dropped just like 0. Select returns a separate array, which
                    ' allows rows to be removed while it is looped over.
                    Dim Filtered() As DataRow = DataTable.Select("Saldo < 1 OR isCancelled = 1")
                    For Each Row As DataRow In Filtered
                        DataTable.Rows.Remove(Row)
                    Next
                    InvoicesGridControl.DataSource = DataTable

                    InvoicesGridView.RefreshData()
                    CargaPxP = True
                Else
                    Dim CurrentYear As Integer = Convert.ToInt32(YearSpinEdit.Value)
                    CargaFacturasPorAnio(CurrentYear, 1)
                    CargaPxP = True
                End If

            Else
                Dim CurrentYear As Integer = Convert.ToInt32(YearSpinEdit.Value)
                CargaFacturasPorAnio(CurrentYear, 1)
                CargaPxP = True
            End If
        Catch ex As Exception
            MessageBox.Show("FactPendxPagarBarButtonItem_ItemClick: " & ex.Message)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Generates receivables pólizas for every row left in the grid after confirmation. The filter
    ''' is applied first when the grid still holds the full list. Each invoice adds its entries to a
    ''' fresh ePoliza dataset and to ListPolizas. The header rows are exported to Excel and shown,
    ''' and the pólizas are saved only after a second confirmation.
    ''' </summary>
    Private Sub GeneraPolizasBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraPolizasBarButtonItem.ItemClick
        Try
            If bEnableEvents Then
                bEnableEvents = False
                Dim RowsCount As Integer = 1

                If InvoicesGridView.RowCount > 0 AndAlso MessageBox.Show("¿Desea iniciar el proceso de generación de pólizas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                    Dim CierreHijo As String = "F"

                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormDescription("Generando Pólizas...")
                    SetProgramMessage("Inicializando proceso...")

                    Dim ConnectionString As String = [GLOBAL].CONFIG.SystemConnectionString
                    ' The dataset is recreated on each run with a condition that is never true.
                    ' Entries therefore accumulate only from this run's invoices.
                    Me.ePoliza_Dataset = New CLS_BookDataset("ePoliza", "1 > 2", "", ConnectionString)

                    Dim FacturasPendientesPago As DataTable = CType(InvoicesGridControl.DataSource, DataTable)

                    SetProgramMessage("Generando Pólizas...")

                    'se borran los registros que no se requieren
                    If Not Me.CargaPxP Then
                        ' The same rule as the pending-invoices button applies here, and it
                        ' changes the grid's own DataTable. It is skipped when CargaPxP shows the
                        ' rows were already narrowed.
                        Dim SelectedRows() As DataRow = FacturasPendientesPago.Select("Saldo < 1 OR isCancelled = 1")
                        For Each Row As DataRow In SelectedRows
                            FacturasPendientesPago.Rows.Remove(Row)
                        Next
                    End If

                    Dim NumeroPolizaContabilizada As Integer
                    Dim mContabilizadorBAL As New CLS_AccountingSystemBAL With {.ConnectionString = ConnectionString}
                    mContabilizadorBAL.GetEntityObjects("SINF") 'Se obtienen los valores del bals 
                    Dim BalAldevia As New BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL
                    BalAldevia.ConnectionString = ConnectionString
                    ' The same starting number is passed to each contabiliza call and is the folio
                    ' reported in the final save message.
                    NumeroPolizaContabilizada = 190000000
                    Dim ListPolizas As New List(Of CLS_PolizaInfo)
                    For Each RowFactura As DataRow In FacturasPendientesPago.Rows
                        SplashScreenManager1.SetWaitFormDescription(String.Format("Generando Pólizas [{0}] de [{1}]...", RowsCount, FacturasPendientesPago.Rows.Count))
                        ' Each invoice row writes its entries into ePoliza_Dataset and returns the
                        ' pólizas that are saved later. The wait form shows progress as a
                        ' one-based count against the total row count.
                        ListPolizas.AddRange(BalAldevia.ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(Me.ePoliza_Dataset, Now, NumeroPolizaContabilizada, RowFactura, CierreHijo, False, True))
                        RowsCount += 1
                    Next

                    SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")
                    SetProgramMessage("Terminando proceso...")

                    ' Ticks in the file name give each run its own file. The file is written to
                    ' the current directory only when the header table has rows. It is opened with
                    ' its associated program only if it actually exists.
                    Dim ExcelName As String = Path.Combine(Environment.CurrentDirectory, String.Format("Poliza{0}.xls", Now.Ticks))
                    If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 Then
                        CLS_Excel.Save2ExcelFile(ePoliza_Dataset.HeaderTable, ExcelName)
                    End If
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    If File.Exists(ExcelName) Then Process.Start(ExcelName)
                    ' Saving needs header rows plus a second OK. The accumulated ListPolizas are
                    ' stored through a BAL bound to the "ePoliza" book.
                    If ePoliza_Dataset IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable IsNot Nothing AndAlso ePoliza_Dataset.HeaderTable.Rows.Count > 0 AndAlso MessageBox.Show("¿Guardar pólizas generadas?", "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                        'Guarda póliza tipo ingreso
                        Dim MesActual As Integer = If(MonthComboBoxEdit.SelectedIndex > 0, MonthComboBoxEdit.SelectedIndex, 0)
                        Dim BAL As New CLS_PolizaBAL("ePoliza")
                        BAL.Save(ListPolizas, Nothing)
                        MessageBox.Show(String.Format("Poliza guardada correctamente con el folio: {0}", NumeroPolizaContabilizada), "Información", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("GeneraPolizasBarButtonItem_ItemClick: " & ex.Message)
        Finally
            ' Whatever the outcome, the grid's check-mark selection is cleared and the guard,
            ' message, wait form and cursor are reset.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
