' This partial ribbon form class checks the checked invoice rows against their SAT status and
' brings each stored record up to date. The updates cover the stored invoice, its Zalrevik copy
' and its operation, and accounting and notices follow for cancellations that have completed. The
' class also sets up the form from the loaded configuration: it enables buttons by user
' permission, shows or hides column groups, builds extra operation columns from a delimited
' settings string, and fills the SAT reason lookup. The validation loop and
' ContablilizarCancelacion both read the same TempGridCheckMarksSelection, and gGeneralConfig
' gates most optional steps. ActualizaEnZalrevik passes its outcome back through the form-level
' CanceladoEnZalrevik and seActualizoEnZalrevik flags.
Imports System.Windows.Forms
Imports System.Xml
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports LORVAVEX.PROCNASA.Classes
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.Core.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraEditors


Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Private methods"

#Region "Validacion de estatus actuales contra las requeridas"

    ''' <summary>
    ''' For each checked row, this loads the stored invoice and reads its total from the stored XML.
    ''' It queries the status with emitter, receptor, total and UUID, copies the answer onto the
    ''' invoice, saves it, syncs it and counts the outcome. Only CancelacionesSat, CancelacionesCFDI
    ''' and noencontrados reach the final message.
    ''' </summary>
    Private Sub ValidateEstatusOnSAT()
        Dim CancelacionesSat As Integer = 0
        Dim CancelacionesCFDI As Integer = 0
        Dim VerificadasOkay As Integer = 0
        Dim ComprobantesAceptados As Integer = 0
        Dim noencontrados As Integer = 0
        Dim cadena As String

        Try
            ' Rows are taken from the check-mark selection, not from the focused grid row. Each
            ' selected row must be a DataRowView with a UUID column, or indexing it raises and the
            ' outer Catch ends the whole run.
            For dr As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Dim UUID As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(dr), DataRowView)("UUID").ToString()
                Dim BAL As New BusinessLayer.CLS_ComprobanteBAL
                Dim Comp As New CLS_ComprobanteInfo
                Comp = BAL.GetComprobante(UUID)
                ' A missing invoice, or one whose Id is 0 or less, is skipped without being
                ' counted in any total.
                If Comp IsNot Nothing Then
                    If Comp.Id > 0 Then
                        ' This counts invoices that were already cancelled locally before the
                        ' query, so an invoice cancelled by this run is not included here.
                        If Comp.IsCancelled Then
                            CancelacionesCFDI += 1
                        End If

                        Dim Vigente As Boolean = True
                        Dim TieneIdPago As Boolean = False
                        Dim XmlDoc As New XmlDocument()
                        Dim DatSet As New DataSet
                        ' The stored XML is turned into a DataSet, and Tables(0) with its first
                        ' row supplies the total column. An XML that yields no table or no row
                        ' raises here and stops the loop.
                        XmlDoc.LoadXml(Comp.CFDXML)
                        Dim XmlReader As New XmlNodeReader(XmlDoc)
                        DatSet.ReadXml(XmlReader)
                        Dim dt As New DataTable
                        dt = DatSet.Tables(0)
                        Dim Total As Decimal = CDec(dt.Rows(0)("total").ToString())

                        ' The total is converted from Decimal to Double for the query, so 1160.50
                        ' is passed as 1160.5. A Nothing answer is counted as not found at SAT.
                        Dim Acuse As EntityObjects.CLS_CfdiStatusInfo = BusinessLayer.CLS_ComprobanteBAL.GetCfdiStatus(CStr(Comp.EmisorRFC), Comp.ReceptorRfc, CDbl(Total), Comp.UUID)

                        If Acuse IsNot Nothing Then
                            Dim actualizado As Boolean = False

                            ' Estado is compared with the enum name text "Cancelado". This counter
                            ' rises for every invoice SAT reports as cancelled, including ones
                            ' already flagged on earlier runs.
                            If Acuse.Estado = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then
                                CancelacionesSat += 1
                            End If

                            ' The SAT check date is stamped on every answered query, whether or
                            ' not anything else changes.
                            Comp.FechaActualizacionSAT = Date.Now

                            ' The cancellation dates are set only on the first run that sees the
                            ' cancellation, so later runs keep the original CancelledOnSAT and
                            ' CancelledOn.
                            If Comp.isCancelledSAT = False AndAlso Acuse.Estado = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then
                                Comp.isCancelledSAT = True
                                Comp.CancelledOnSAT = Date.Now
                            End If

                            If Comp.IsCancelled = False AndAlso Acuse.Estado = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then
                                Comp.IsCancelled = True
                                Comp.CancelledOn = Date.Now
                            End If

                            Dim EsCancelable As String = Acuse.EsCancelable
                            ' The Boolean Select maps an empty EsCancelable to None and sends any
                            ' other text through GetEnumEsCancelable.
                            Select Case Acuse.EsCancelable = ""
                                Case True
                                    Comp.EsCancelable = CLS_ComprobanteInfo.eEsCancelable.None
                                Case Else
                                    Dim EsCancelableEnum As CLS_ComprobanteInfo.eEsCancelable = BusinessLayer.CLS_CancelacionCFDI.GetEnumEsCancelable(EsCancelable)
                                    Comp.EsCancelable = EsCancelableEnum
                            End Select

                            ' The stored status is tested here, before the Select below overwrites
                            ' it with the SAT value. Only a change from EnProceso to a Cancelado
                            ' answer marks the invoice for the accounting step.
                            If Comp.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                If Acuse.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then
                                    actualizado = True
                                End If
                            End If

                            ' Same pattern as EsCancelable: an empty status becomes None, and
                            ' other text goes through GetEnumEstatusCancelacion.
                            Select Case Acuse.EstatusCancelacion = ""
                                Case True
                                    Comp.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.None
                                Case Else
                                    Dim EstatusCancelacionEnum As CLS_ComprobanteInfo.eEstatusCancelacion = BusinessLayer.CLS_CancelacionCFDI.GetEnumEstatusCancelacion(Acuse.EstatusCancelacion)
                                    Comp.EstatusCancelacion = EstatusCancelacionEnum
                            End Select

                            Dim ComprobanteFiscal As Integer = 0
                            ' Only a positive result from the save triggers the reload, the
                            ' Zalrevik sync and the operation update. A result of 0 or less leaves
                            ' those three steps out for this invoice.
                            ComprobanteFiscal = BAL.SetComprobanteEmitidoVigente(Comp)
                            If ComprobanteFiscal > 0 Then
                                ' Reload after the save so that the Zalrevik sync and the
                                ' operation update below use the stored values, not the ones built
                                ' in memory.
                                Comp = BAL.GetComprobante(Comp.UUID)

                                ' ActualizaEnZalrevik reports its result through the
                                ' CanceladoEnZalrevik field, not its return value. That field must
                                ' be read right after this call. When Zalrevik is not configured,
                                ' the field stays False because the call resets it.
                                ActualizaEnZalrevik(Comp)
                                Comp.IsCancelledInZalrevik = CanceladoEnZalrevik

                                'Actualizar estatus final de cancelacion del Comprobante en Zalrevik
                                Dim ActualizoZalrevik As Integer = BAL.SetEstatusDeComprobanteRespectoAZalrevik(Comp)

                                ' The operation is found through the series looked up from
                                ' FolioSeries plus OperationId. Its two cancellation dates are
                                ' stored as text through CStr before SetStatusCancelled runs.
                                If Comp.IsCancelled Then
                                    Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                                    Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(Comp.FolioSeries)
                                    Dim OperacionlBal As New CLS_OperacionBAL
                                    Dim Operacion As CLS_OperacionInfo = OperacionlBal.GetOperacion(SerieInfo, Comp.OperationId)
                                    Operacion.IsCancelled = Comp.IsCancelled
                                    Operacion.CancelledOn = CStr(Comp.CancelledOn)
                                    Operacion.CancelledOnSAT = CStr(Comp.CancelledOnSAT)
                                    Operacion.Serie = SerieInfo
                                    OperacionlBal.SetStatusCancelled(Operacion)
                                End If
                            End If

                            ' This sits outside the save check, so it also runs when the save
                            ' returned 0 or less. In that case it receives the invoice as built in
                            ' memory rather than reloaded.
                            If actualizado Then
                                ContablilizarCancelacion(Comp)
                            End If

                        Else
                            ' A not-found invoice is neither saved nor synced, even though its
                            ' dates and flags were never changed.
                            noencontrados += 1
                        End If

                    End If
                End If

            Next

            ' The summary is shown once, after the loop ends. An exception in any row skips it,
            ' while rows saved before that point stay saved.
            cadena = "El proceso de valicación ha finalizado, se encontraron: " & vbCrLf
            cadena = cadena & CancelacionesSat.ToString & " comprobantes cancelados en SAT." & vbCrLf
            cadena = cadena & CancelacionesCFDI.ToString & " comprobantes cancelados en el Sistema." & vbCrLf
            cadena = cadena & noencontrados.ToString & " comprobantes NO encontrados en el SAT." & vbCrLf
            MessageBox.Show(cadena, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' The caller gets a plain Exception whose message carries the method name as a prefix.
            Throw New Exception(String.Format("ValidateEstatusOnSAT: {0}", ex.Message))
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' This runs up to three independent steps: automatic accounting, automatic sending of the
    ''' cancellation receipt, and a notice for cancellations still in process. The first two require
    ''' gGeneralConfig; the third runs even when it is Nothing. Each step closes the wait form
    ''' before showing its own message.
    ''' </summary>
    Private Sub ContablilizarCancelacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        ' This is a local wait form, separate from the form-level SplashScreenManager1 that the
        ' Zalrevik sync uses.
        Dim SplashScreenManager1 As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WinForms.WaitForm1), False, False)
        ' The same CLS_CancelacionCFDI instance serves both the accounting call and the receipt
        ' send.
        Dim BAL As New BusinessLayer.CLS_CancelacionCFDI

        Try
            If gGeneralConfig IsNot Nothing Then
                If gGeneralConfig.CxCContabilizaAutomatica Then
                    SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                    SplashScreenManager1.SetWaitFormDescription("Contabilizando cancelación.")
                    Dim Resp As String = String.Empty
                    Try
                        ' An exception from the accounting call becomes the text in Resp. It is
                        ' shown like a normal reply, and the receipt step still runs afterwards.
                        Resp = BAL.ContabilizarCancelacion(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                    Catch ex As Exception
                        Resp = ex.Message
                    End Try

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    ' A blank reply shows nothing, so a successful call that returns an empty
                    ' string stays silent.
                    If Not String.IsNullOrWhiteSpace(Resp) Then
                        MessageBox.Show(Resp, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                'Nuevo proceso de envio automatico de Acuse de cancelacion.
                If gGeneralConfig.IsAutoSendAcuse Then
                    SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                    SplashScreenManager1.SetWaitFormDescription("Enviando acuse de cancelación.")
                    Dim Resp As String = String.Empty
                    Try
                        ' InvoiceFunctions is handed to the business object before EnviarAcuse
                        ' uses it.
                        BAL.InvoiceFunctions = InvoiceFunctions
                        ' The email comes from the first selected row whose trimmed UUID matches
                        ' regardless of case. If no row matches, the invoice keeps the Email it
                        ' was loaded with.
                        For r As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            Dim Fila As DataRowView = TryCast(TempGridCheckMarksSelection.GetSelectedRow(r), DataRowView)
                            If Fila IsNot Nothing AndAlso String.Equals(Fila("UUID").ToString().Trim(), ComprobanteInfo.UUID.ToString().Trim(), StringComparison.OrdinalIgnoreCase) Then
                                ComprobanteInfo.Email = Fila("Email").ToString()
                                Exit For
                            End If
                        Next
                        ' Whatever EnviarAcuse returns, or the message of any exception it raises,
                        ' is shown when not blank.
                        Resp = BAL.EnviarAcuse(ComprobanteInfo)
                    Catch ex As Exception
                        Resp = ex.Message
                    End Try
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    If Not String.IsNullOrWhiteSpace(Resp) Then
                        MessageBox.Show(Resp, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

            'Enviar notificación de documento en solicitud de cancelación
            If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                ' This is checked against the status the invoice holds when passed in. From the
                ' validation loop, that is the status already overwritten by the SAT answer.
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Espere un momento...")
                SplashScreenManager1.SetWaitFormDescription("Notificando solicitud cancelación.")
                Dim InvoicesClass1 As New CLS_Invoices
                InvoicesClass1.SendByMailSelectorRequestForCancellation(ComprobanteInfo)
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                ' This message follows the mail send and is shown on every pass through this step,
                ' whatever the mail call did without raising.
                MessageBox.Show(String.Format("La cancelación de la factura Serie: {0} Folio: {1} requiere la aceptación del receptor.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber), "Cancelación en Proceso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' The local wait form is closed before rethrowing so it is not left open over the
            ' form.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Throw New Exception(String.Format("ContablilizarCancelacion: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' This returns 1 to 12 for Spanish month names compared in lower case, so "Marzo" gives 3.
    ''' "february" is also accepted as 2. Any other text gives 0, and a Nothing argument raises on
    ''' ToLower.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Permissions are read by fixed position, and each index enables one ribbon button. Index 18,
    ''' for example, drives ValidarVsSATBarButtonItem. When the list is Nothing, every button keeps
    ''' its designer state. Errors are shown in a message box and not rethrown.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionsBAL As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = PermissionsBAL.GetUserPermissionsOverFacturak
            If FacturakPermissions IsNot Nothing Then
                ViewBarButtonItem.Enabled = FacturakPermissions(10)
                ReSendBarButtonItem.Enabled = FacturakPermissions(11)
                CopyOperationBarButtonItem.Enabled = FacturakPermissions(15)
                CancelBarButtonItem.Enabled = FacturakPermissions(16)
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                AddAddendaBarButtonItem.Enabled = FacturakPermissions(14)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
                ValidarVsSATBarButtonItem.Enabled = FacturakPermissions(18)
                PagarFacturaBarButtonItem.Enabled = FacturakPermissions(21)
                BarButtonItemFactoraje.Enabled = FacturakPermissions(22)
                CancelacionesPendientesBarButtonItem.Enabled = FacturakPermissions(23)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' The Zalrevik setting is applied after the version check. A configured Zalrevik project shows
    ''' the Zalrevik group again even for version 3.2.
    ''' </summary>
    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        ' Nothing changes unless a configuration is loaded with Id greater than 0.
        Try
            If gGeneralConfig IsNot Nothing Then
                If gGeneralConfig.Id > 0 Then
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                        UUIDGridColumn.Visible = False
                        FechaTimbradoGridColumn.Visible = False
                        ZalrevikRibbonPageGroup.Visible = False
                    End If

                    ' With no Zalrevik project, the "in Zalrevik" column is hidden and
                    ' IdZalrevikProject keeps its previous value.
                    If gGeneralConfig.IdZalrevikProject > 0 Then
                        IdZalrevikProject = gGeneralConfig.IdZalrevikProject
                        ZalrevikRibbonPageGroup.Visible = True
                    Else
                        IsInZalrevikGridColumn.Visible = False
                    End If

                    ' The digitizer group and its button are switched together, so the button
                    ' never stays visible when the group is hidden.
                    If gGeneralConfig.IsDigitalizadorFacturak Then
                        DigitalizadorRibbonPageGroup.Visible = True
                        DigitalizacionBarButtonItem.Visibility = BarItemVisibility.Always
                    Else
                        DigitalizadorRibbonPageGroup.Visible = False
                        DigitalizacionBarButtonItem.Visibility = BarItemVisibility.Never
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub

#Region "Método para agrega las columnas extra relacionados a la configuración Facturak"

    ''' <summary>
    ''' FieldsOperation holds entries separated by "|", and each entry is an expression with an
    ''' optional caption after "&amp;". For "Importe&amp;ImporteTotal|Moneda" with Campos empty,
    ''' Campos becomes "Importe as ImporteTotal,Moneda" and two grid columns are added, ImporteTotal
    ''' and Moneda. Each call appends again, so the strings and columns accumulate across calls.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            FieldOperation = gGeneralConfig.FieldsOperation
            If FieldOperation <> "" Then
                Dim ArrFieldOperation() As String = FieldOperation.Split("|"c)
                For i As Integer = 0 To ArrFieldOperation.Count - 1
                    Dim GridColumnInvoice As New GridColumn
                    Dim OneFieldOperation() As String = ArrFieldOperation(i).Split("&"c)
                    If OneFieldOperation IsNot Nothing AndAlso OneFieldOperation.Length > 0 Then
                        Dim TheOpeAlias As String = ""
                        Dim TheOpeCapt As String = ""

                        TheOpeAlias = OneFieldOperation(0).Trim
                        If OneFieldOperation.Length > 1 Then
                            TheOpeCapt = OneFieldOperation(1).Trim
                        End If

                        ' Entries with an empty expression are skipped, such as the middle of
                        ' "a||b" or a trailing "|".
                        If String.IsNullOrEmpty(TheOpeAlias) = False Then
                            If OneFieldOperation.Length > 1 Then
                                Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), TheOpeAlias, TheOpeCapt)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), TheOpeCapt)
                            Else
                                Campos &= String.Format("{0}{1}", IIf(Campos = "", "", ","), TheOpeAlias)
                                CamposSimples &= String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), TheOpeAlias)
                            End If
                            ' With a caption, the column binds to the caption because the query
                            ' aliases the expression under that name. Without one, it binds to the
                            ' expression itself.
                            GridColumnInvoice.FieldName = If(TheOpeCapt = "", TheOpeAlias, TheOpeCapt)
                            GridColumnInvoice.Caption = If(TheOpeCapt = "", TheOpeAlias, TheOpeCapt)
                            ' Every extra column, text or number, gets the same two-decimal
                            ' currency format for both cells and summary.
                            GridColumnInvoice.SummaryItem.DisplayFormat = "{0:c2}"
                            GridColumnInvoice.DisplayFormat.FormatString = "{0:c2}"
                            GridColumnInvoice.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                            InvoicesGridView.Columns.Add(GridColumnInvoice)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "Métodos para verificación de columnas de CxC"

    ''' <summary>
    ''' When the "eConfigGral" book is not found, the two CxC policy columns are hidden. Otherwise
    ''' their visibility is left as designed.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            Dim BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim BookEntity As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook("eConfigGral")
            If BookEntity Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Función para actualizar el estatus del comprobante fiscal en Zalrevik
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    Public Function ActualizaEnZalrevik(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Both flags are reset on every call, so the values from a previous invoice never carry
        ' over into this one.
        CanceladoEnZalrevik = False
        seActualizoEnZalrevik = False

        Dim ReturnValue As Integer

        ' Actualizar estatus del comprobante fiscal en Zalrevik
        Dim conGralBusiness As New BusinessLayer.CLS_GeneralConfigBAL
        ' The gate uses this freshly loaded configuration. The project id used for the lookup
        ' below comes from the form-level gGeneralConfig instead.
        Dim conConfigGral As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = conGralBusiness.LoadGeneralConfiguracion()

        ' Zalrevik is updated only when a project is configured and automatic sending is on.
        ' Otherwise the flags stay False.
        If conConfigGral IsNot Nothing AndAlso conConfigGral.IdZalrevikProject > 0 AndAlso conConfigGral.IsAutomaticSending2Zalrevik Then
            Dim CHKProjectInfo As New CLS_ProjectInfo
            Dim strConnection As String = Nothing

            'Obtenemos la cadena de conexió a Zalrevik
            strConnection = FindProjectSinfZalrevik("Zalrevik")

            ' When no stored Zalrevik connection is found, build one from the project data. The
            ' project is read locally first and then requested from the dispatcher.
            If String.IsNullOrWhiteSpace(strConnection) Then
                Dim chk_DispatcherClient As New CLS_LicenseServiceProxy()
                chk_DispatcherClient.LicenseServiceActive()

                Dim chkProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()

                CHKProjectInfo = chkProject.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

                If CHKProjectInfo Is Nothing Then
                    ' Se agrega a la llamada el obtener el proyecto y si no existe localmente se solidita al Dispachador
                    CHKProjectInfo = chk_DispatcherClient.GetProject(gGeneralConfig.IdZalrevikProject)
                End If

                ' This runs before the Try below, so a failure while building the connection
                ' reaches the caller instead of a message box.
                strConnection = SqlHelper.BuildSQLConnectionString(CHKProjectInfo.EbookServer, CHKProjectInfo.EbookUser, CHKProjectInfo.EbookPassword, CHKProjectInfo.EbookDatabase)
            End If

            'Actualiza el proyecto zalrevik
            Dim bizalrevik As New Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
            Dim cpfc As New CLS_Interface2Zalrevik
            Dim linfo As Integer = 0
            Dim strDoctoFile As String = ""

            Try
                Dim gmaestrabal As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL
                Dim gmaestrainfo As New CLS_gMaestraInfo
                ' The invoice is looked up by UUID in the Zalrevik database reached through
                ' strConnection.
                gmaestrainfo = gmaestrabal.GetEntityObjectsByUUID(ComprobanteInfo.UUID, strConnection)

                ' An invoice already in Zalrevik only has its cancelled flag updated. Otherwise it
                ' is either sent to start a cancellation or imported, depending on its SAT state.
                If gmaestrainfo IsNot Nothing AndAlso gmaestrainfo.ID > 0 Then

                    ' The log entry uses Serie and Folio as the file name, so Serie "A" with Folio
                    ' 125 is logged as "A125.xml".
                    If ComprobanteInfo.isCancelledSAT Then
                        gmaestrainfo.Cancelado = True
                        gmaestrainfo.Informacion = "Cancelado"
                        gmaestrabal.Save(gmaestrainfo, Nothing, Nothing, strConnection)

                        Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", gmaestrainfo.Serie, gmaestrainfo.Folio), "", 0, "Válido", gmaestrainfo.Origen, "")
                        CanceladoEnZalrevik = True

                    Else
                        gmaestrainfo.Cancelado = False
                        gmaestrainfo.Informacion = "Documento Valido."
                        gmaestrabal.Save(gmaestrainfo, Nothing, Nothing, strConnection)

                        Business.CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", gmaestrainfo.Serie, gmaestrainfo.Folio), "", 0, "Válido", gmaestrainfo.Origen, "")
                        CanceladoEnZalrevik = False
                    End If

                Else

                    If ComprobanteInfo.isCancelledSAT Then
                        ' The form-level wait form and the "Proveedores" origin are passed to the
                        ' cancellation. The returned Hashtable is not read here.
                        Dim htcanceladas As Hashtable = cpfc.StartCancelacion(ComprobanteInfo.UUID, strConnection, SplashScreenManager1, "Proveedores", linfo)
                        CanceladoEnZalrevik = True
                    Else
                        Dim htnuevas As Hashtable = cpfc.StartImportation(ComprobanteInfo.UUID, strConnection, SplashScreenManager1, "Proveedores", linfo)
                        CanceladoEnZalrevik = False
                    End If

                End If

                ' Set only when the Zalrevik update finished without an exception.
                seActualizoEnZalrevik = True

            Catch ex As Exception
                ' Each flag is set as the last step of its branch, so after an exception both stay
                ' False from the reset above.
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Método para validar si el Comprobante está Vigente o cancelado ante SAT
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <returns></returns>
    Public Function EsVigenteAnteSAT(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        ' The result starts False and becomes True only when an answer arrives whose trimmed,
        ' upper-cased Estado is not "CANCELADO". A failed query, whose exception is swallowed,
        ' also returns False, as does an empty answer.
        Dim Resultado As Boolean = False
        Try
            Using Service As New Facturak.ConsultaCFDI.ConsultaCFDIServiceClient
                ' The emitter RFC has "&" escaped as "&amp;", while the receptor is passed as is.
                ' The total is written with six decimals in the current culture, so 1160.5 becomes
                ' "1160.500000" under a culture that uses a period.
                Dim ConsultaString As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                                             ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), ComprobanteInfo.ReceptorRfc,
                                                             CDec(ComprobanteInfo.Total).ToString("F6"),
                                                             ComprobanteInfo.UUID.ToString.Trim)

                Dim Acuse As Facturak.ConsultaCFDI.Acuse = Service.Consulta(ConsultaString)
                If Acuse IsNot Nothing Then
                    If Acuse.Estado.Trim.ToUpper = "CANCELADO" Then
                        Resultado = False
                    Else
                        Resultado = True
                    End If
                End If
            End Using
        Catch ex As Exception
        End Try

        Return Resultado
    End Function

#End Region

    ''' <summary>
    ''' Método para configurar el LookUpEdit de Motivos del SAT
    ''' </summary>
    Private Sub ConfigurationLookUpEdit()
        ' The lookup stores Clave and displays Descripcion. Unlike the other setup methods, which
        ' show a message box, this one rethrows errors with its name as a prefix.
        Try
            Me.MotivoSATRepositoryItemLookUpEdit.ValueMember = "Clave"
            Me.MotivoSATRepositoryItemLookUpEdit.DisplayMember = "Descripcion"

            Dim BALMotivo As New Business.CLS_CFDIMotivoCancelacionBAL
            Me.MotivoSATRepositoryItemLookUpEdit.DataSource = BALMotivo.GetSimpleHelpTable
        Catch ex As Exception
            Throw New Exception(String.Format("ConfigurationLookUpEdit: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
