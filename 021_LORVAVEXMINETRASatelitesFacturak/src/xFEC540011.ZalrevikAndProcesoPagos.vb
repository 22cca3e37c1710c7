' Code-behind for an invoice form that pushes stamped invoices (CFDI) into a separate accounting
' database referred to as the Zalrevik project. It also checks an invoice's status with the SAT
' consultation service, fills the cancellation-reason lookup, opens a folio search and posts
' customer payments into the accounting system. Several methods get the Zalrevik connection string
' the same way: they try FindProjectSinfZalrevik("Zalrevik") first, and only if that is blank they
' ask the license service for the project and build a SQL connection string from its server, user,
' password and database. The batch handlers read the checked rows from TempGridCheckMarksSelection
' and report progress through SplashScreenManager1. They always end by clicking SearchSimpleButton
' so the grid is reloaded. The payment process uses bEnableEvents as a re-entry guard and shares
' gGeneralConfig and gSinfConnectionString with the rest of the form.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.CFDLib.CFD.v3_3.V3_3
Imports System.IO
Imports System.Xml
Imports System.Linq.Expressions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Gurdata"


    ''' <summary>
    ''' Syncs one invoice with the vault project. The outcome is reported through
    ''' CanceladoEnZalrevik and seActualizoEnZalrevik, and the return value is always 0.
    ''' </summary>
    Public Function ActualizaEnZalrevik(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        ' Both flags are reset on entry, so a caller never sees a result left over from the
        ' previous invoice when this call does nothing or fails.
        Me.CanceladoEnZalrevik = False

        Me.seActualizoEnZalrevik = False

        ' The general configuration is reloaded on every call, so changes to the automatic-sending
        ' switch apply to the next invoice.
        Dim oGC As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If Not oGC Is Nothing Then
            ' Nothing happens unless a project id is configured and automatic sending is switched
            ' on. In that case both flags stay False.
            If oGC.IdZalrevikProject > 0 AndAlso oGC.IsAutomaticSending2Zalrevik = True Then

                Dim oProject As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()

                Dim vConnectionString As String = Nothing

                ' A connection string from FindProjectSinfZalrevik is preferred. The
                ' license-service lookup below is only the fallback when that returns blank or
                ' whitespace.
                vConnectionString = FindProjectSinfZalrevik("Zalrevik")

                If String.IsNullOrWhiteSpace(vConnectionString) Then
                    Dim LicenseFacade As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    LicenseFacade.LicenseServiceActive()
                    ' The project id here comes from MOD_General.gGeneralConfig and not from oGC
                    ' loaded above. The project is looked up locally first, and the license
                    ' service is asked only when that returns Nothing.
                    oProject = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(MOD_General.gGeneralConfig.IdZalrevikProject)
                    If oProject Is Nothing Then oProject = LicenseFacade.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                    vConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(oProject.EbookServer, oProject.EbookUser, oProject.EbookPassword, oProject.EbookDatabase)
                End If

                Dim oInt2Zalrevik = New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                Dim oInt2ZalrevikProv = New CLS_Interface2Zalrevik()

                ' Passed as the last argument to StartCancelacion and StartImportation; it starts
                ' at 0 for each call of this method.
                Dim utime As Integer = 0

                Try

                    Dim vZalrevikBAL As New Business.CLS_gMaestraBAL()
                    Dim vZalrevikInfo As New Entity.CLS_gMaestraInfo()

                    ' The UUID decides whether the invoice already exists in the accounting
                    ' database. A record counts as existing only if it is returned and has a
                    ' positive ID.
                    vZalrevikInfo = vZalrevikBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID, vConnectionString)

                    If vZalrevikInfo IsNot Nothing AndAlso vZalrevikInfo.ID > 0 Then

                        ' For an existing record, the SAT cancellation flag is copied onto it, the
                        ' record is saved and a log entry named after serie plus folio is written.
                        ' For example, serie "A" with folio "15" is logged as "A15.xml".
                        If ComprobanteInfo.isCancelledSAT Then
                            vZalrevikInfo.Cancelado = True
                            vZalrevikInfo.Informacion = "Cancelado"
                            vZalrevikBAL.Save(vZalrevikInfo, Nothing, Nothing, vConnectionString)
                            Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", vZalrevikInfo.Serie, vZalrevikInfo.Folio), "", 0, "Válido", vZalrevikInfo.Origen, "")
                            Me.CanceladoEnZalrevik = True
                        Else
                            vZalrevikInfo.Cancelado = False
                            vZalrevikInfo.Informacion = "Documento Valido."
                            vZalrevikBAL.Save(vZalrevikInfo, Nothing, Nothing, vConnectionString)
                            Business.CLS_BitacoraBAL.PushBitacora("Envío a Zalrevik", String.Format("{0}{1}.xml", vZalrevikInfo.Serie, vZalrevikInfo.Folio), "", 0, "Válido", vZalrevikInfo.Origen, "")
                            Me.CanceladoEnZalrevik = False
                        End If

                    Else

                        ' A record that is not there yet is created by importation, or registered
                        ' directly as cancelled, through CLS_Interface2Zalrevik under the
                        ' "Proveedores" category.
                        If ComprobanteInfo.isCancelledSAT Then

                            oInt2ZalrevikProv.StartCancelacion(ComprobanteInfo.UUID, vConnectionString, SplashScreenManager1, "Proveedores", utime)

                            Me.CanceladoEnZalrevik = True

                        Else

                            oInt2ZalrevikProv.StartImportation(ComprobanteInfo.UUID, vConnectionString, SplashScreenManager1, "Proveedores", utime)

                            Me.CanceladoEnZalrevik = False

                        End If

                    End If

                    ' Reached only when no exception was thrown, so this flag means the sync
                    ' finished, whichever branch ran.
                    Me.seActualizoEnZalrevik = True

                Catch ex As Exception
                    ' The error is shown and not rethrown, so seActualizoEnZalrevik stays False.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If

        End If

    End Function

    ''' <summary>
    ''' Validar ante el SAT el documento seleccionado para su cancelación
    ''' </summary>
    Public Function EsVigenteAnteSAT(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        ' Any exception, including a service or network failure, is swallowed and leaves the
        ' result False. A False return therefore means "cancelled or not confirmed", not just
        ' "cancelled".
        Try

            ' False is the default so that a Nothing response also yields False.
            EsVigenteAnteSAT = False

            Using Proxy As New LORVAVEX.MINETRA.Satelites.Facturak.ConsultaCFDI.ConsultaCFDIServiceClient()

                ' Both RFCs, the total and the UUID go into the query string that the tax
                ' authority's consultation service expects. An ampersand in the issuer RFC is
                ' escaped as &amp;. The total always carries six decimals, so 1160.5 is sent as
                ' 1160.500000.
                Dim vExpresionImpresa As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", _
                    ComprobanteInfo.EmisorRFC.Replace("&", "&amp;"), _
                    ComprobanteInfo.ReceptorRfc, _
                    Convert.ToDecimal(ComprobanteInfo.Total).ToString("F6"), _
                    ComprobanteInfo.UUID.ToString.Trim()
                )

                ' The proxy is disposed by the Using block once the answer has been read.
                Dim vRespuesta As ConsultaCFDI.Acuse = Proxy.Consulta(vExpresionImpresa)

                If vRespuesta IsNot Nothing Then

                    ' The state is trimmed and upper-cased before the comparison. Only "CANCELADO"
                    ' counts as not valid; every other state, including an empty one, returns
                    ' True.
                    If vRespuesta.Estado.Trim.ToUpper = "CANCELADO" Then
                        EsVigenteAnteSAT = False
                    Else
                        EsVigenteAnteSAT = True
                    End If

                End If

            End Using

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Binds the cancellation-reason lookup editor: the stored value is the Clave column and the
    ''' text shown is Descripcion.
    ''' </summary>
    Private Sub ConfigurationLookUpEdit()

        Try

            With Me.MotivoSATRepositoryItemLookUpEdit
                .ValueMember = "Clave"
                .DisplayMember = "Descripcion"
            End With

            Dim oMotivoCancelacionSATBAL As New BusinessLayer.CLS_CFDIMotivoCancelacionBAL()
            ' The rows come from the cancellation-reason business layer's help table. It is
            ' assigned after the members are set, so the editor already knows which columns to use
            ' when the data arrives.
            Me.MotivoSATRepositoryItemLookUpEdit.DataSource = oMotivoCancelacionSATBAL.GetSimpleHelpTable()

        Catch ex As Exception
            ' The failure is re-thrown with the method name prefixed. Only the original message
            ' text is carried into the new exception.
            Throw New Exception(String.Format("ConfigurationLookUpEdit: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' This variant writes each invoice's XML to a local file and imports it straight into the
    ''' accounting database through its connection string. The handler below instead goes through
    ''' SendXMLtoZalrevik.
    ''' </summary>
    Private Sub ZalrevikBarButtonItem_ItemClick_back(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Try

            ' While IsZalrevikActivate is True, the send is not performed.
            If Me.IsZalrevikActivate = True Then Return

            ' The handler does nothing unless at least one row is checked and the form's
            ' IdZalrevikProject is positive. The connection lookup below uses the id from
            ' MOD_General.gGeneralConfig instead.
            If TempGridCheckMarksSelection IsNot Nothing _
                AndAlso TempGridCheckMarksSelection.SelectedCount > 0 _
                AndAlso Me.IdZalrevikProject > 0 Then

                Dim oProject As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()

                Dim vConnectionString As String = Nothing

                vConnectionString = FindProjectSinfZalrevik("Zalrevik")

                If String.IsNullOrWhiteSpace(vConnectionString) Then
                    Dim LicenseFacade As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    LicenseFacade.LicenseServiceActive()
                    oProject = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(MOD_General.gGeneralConfig.IdZalrevikProject)
                    If oProject Is Nothing Then oProject = LicenseFacade.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                    vConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(oProject.EbookServer, oProject.EbookUser, oProject.EbookPassword, oProject.EbookDatabase)
                End If

                Dim oInt2ZalrevikProv = New CLS_Interface2Zalrevik()
                ' When no connection string could be produced, the exception at the end of this If
                ' is caught by the outer handler and shown. No rows are processed in that case.
                If Not String.IsNullOrWhiteSpace(vConnectionString) Then

                    If MessageBox.Show(String.Format("¿Desea enviar al proyecto de zalrevik la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        SplashScreenManager1.ShowWaitForm()

                        Dim vFilesSend As Integer = 0

                        Dim vSinUUID As Object = 0

                        Dim vMsj0 As String = ""

                        ' The rows are walked in selection order. Each row either counts as sent,
                        ' counts as missing a UUID, or shows its own error and moves on without
                        ' stopping the batch.
                        For iRow As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            Dim vImportationTemp As String = ""

                            ' A UUID that is blank after trimming skips the whole send block and
                            ' falls through to the missing-UUID counter below.
                            If Not String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("UUID").ToString().Trim()) Then

                                Try

                                    SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")

                                    SplashScreenManager1.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", iRow + 1, TempGridCheckMarksSelection.SelectedCount))

                                    Dim vUUID As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("UUID").ToString()

                                    Dim vComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()

                                    Dim vComprobanteInfo As New CLS_ComprobanteInfo

                                    ' The stored invoice, including its CFDI XML, is loaded by
                                    ' UUID. If it is not found, nothing is sent for the row, and
                                    ' the row is not counted as sent or as missing a UUID.
                                    vComprobanteInfo = vComprobanteBAL.GetComprobante(vUUID)

                                    If vComprobanteInfo IsNot Nothing Then

                                        ' The temporary folder sits under the process's current
                                        ' directory, not the executable's folder. It is created on
                                        ' first use.
                                        vImportationTemp = Path.Combine(Environment.CurrentDirectory, "ImportationTemp")

                                        If Not Directory.Exists(vImportationTemp) Then
                                            Directory.CreateDirectory(vImportationTemp)
                                        End If

                                        Dim xDoc As New XmlDocument()

                                        ' Parsing the XML first means malformed XML raises an
                                        ' error here for this row, before any file is written.
                                        xDoc.LoadXml(vComprobanteInfo.CFDXML.Trim())

                                        ' The file name is the UUID. For example, UUID "ABC"
                                        ' becomes "<current dir>\ImportationTemp\ABC.xml".
                                        Dim vFileXML As String = String.Format("{0}\{1}.xml", vImportationTemp, vComprobanteInfo.UUID)

                                        ' An existing file with the same UUID is not overwritten,
                                        ' so the importer reads whatever file is already there.
                                        If Not File.Exists(vFileXML) Then

                                            xDoc.Save(vFileXML)

                                        End If

                                        Dim vExportMasterBAL As New Business.Zalrevik.CLS_ImportationBAL(vConnectionString)

                                        Dim vMsj As String = vExportMasterBAL.Start(vFileXML)

                                        ' The importer reports failure as a non-blank message.
                                        ' Turning that message into an exception keeps the row out
                                        ' of the sent count and shows the text to the user.
                                        If Not String.IsNullOrWhiteSpace(vMsj) Then
                                            Throw New Exception(vMsj)
                                        End If

                                        vFilesSend += 1

                                        ' Marks the invoice as sent in the invoice table under the
                                        ' "Clientes" category.
                                        oInt2ZalrevikProv.UpdateComprobanteTable(vComprobanteInfo, "Clientes")

                                        ' The grid row is updated in memory as well, so it reads
                                        ' as sent before the search runs again.
                                        TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView).Item("IsInZalrevik") = 1

                                        Application.DoEvents()

                                        ' Invoices already cancelled with the SAT are also stored
                                        ' as cancelled in the accounting database.
                                        If CBool(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView).Item("IsCancelledSAT")) Then
                                            vComprobanteInfo.IsCancelledInZalrevik = True
                                            vComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(vComprobanteInfo)
                                        End If

                                    End If

                                    ' Both the success and the error path jump to the next row
                                    ' here, so the counter below only counts rows whose UUID was
                                    ' blank.
                                    Continue For

                                Catch ex As Exception
                                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Continue For
                                End Try

                            End If

                            vSinUUID += 1

                        Next

                        Dim vMsj1 As String = ""

                        If vSinUUID > 0 Then
                            vMsj0 = String.Format("Se encontraron {0} comprobantes sin UUID los cuales no se enviaron.", vSinUUID)
                        End If

                        ' vMsj1 stays empty, so the text always ends with a line break and a
                        ' space. With 3 rows sent and 1 blank UUID, it reads "3 facturas enviadas
                        ' correctamente. Se encontraron 1 comprobantes sin UUID los cuales no se
                        ' enviaron.".
                        MessageBox.Show(String.Format("{0} facturas enviadas correctamente. {1}{2} {3}", vFilesSend, vMsj0, vbNewLine, vMsj1), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Else
                    Throw New Exception("No encontré la configuracion del proyecto de zalrevik.")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The search is repeated even after No, an error or an empty selection, so the grid
            ' always reflects the stored IsInZalrevik flags.
            Me.SearchSimpleButton.PerformClick()
            ' The wait form is closed only if it was opened, because the handler can return before
            ' showing it.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sends the selected invoices' XML through SendXMLtoZalrevik using the general configuration.
    ''' There is no local file and no direct connection.
    ''' </summary>
    Private Sub ZalrevikBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ZalrevikBarButtonItem.ItemClick

        Try

            ' While IsZalrevikActivate is True, the send is not performed.
            If Me.IsZalrevikActivate = True Then Return

            If TempGridCheckMarksSelection IsNot Nothing _
                AndAlso TempGridCheckMarksSelection.SelectedCount > 0 _
                AndAlso Me.IdZalrevikProject > 0 Then

                ' The sender takes the shared general configuration rather than a connection
                ' string, so this handler never resolves the project or builds a connection
                ' itself.
                Dim oIntZalrevik As New BusinessLayer.SendXMLtoZalrevik With {.gGeneralConfig = MOD_General.gGeneralConfig}

                Dim oInt2 = New CLS_Interface2Zalrevik()

                ' Answering No skips the loop, but the Finally block still refreshes the grid.
                If MessageBox.Show(String.Format("¿Desea enviar al proyecto de zalrevik la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    SplashScreenManager1.ShowWaitForm()

                    Dim vFilesSend As Integer = 0

                    Dim vSinUUID As Object = 0

                    Dim vMsj0 As String = ""

                    For iRow As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' Rows with a blank UUID skip the send and are counted by the missing-UUID
                        ' counter after this If.
                        If Not String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("UUID").ToString().Trim()) Then

                            Try

                                SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")

                                SplashScreenManager1.SetWaitFormDescription(String.Format("Enviando xml {0} de {1}", iRow + 1, TempGridCheckMarksSelection.SelectedCount))

                                Dim vUUID As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("UUID").ToString()

                                Dim vComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()

                                Dim vComprobanteInfo As New CLS_ComprobanteInfo()

                                vComprobanteInfo = vComprobanteBAL.GetComprobante(vUUID)

                                ' SendXML returns whether the send succeeded. Only when it does is
                                ' the row counted, marked in the invoice table under "Clientes"
                                ' and flagged in the grid.
                                If oIntZalrevik.SendXML(vComprobanteInfo.CFDXML) Then

                                    vFilesSend += 1

                                    oInt2.UpdateComprobanteTable(vComprobanteInfo, "Clientes")

                                    TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView).Item("IsInZalrevik") = 1

                                    Application.DoEvents()

                                End If

                                ' The cancellation update runs whether or not SendXML succeeded,
                                ' for every row flagged IsCancelledSAT.
                                If CBool(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView).Item("IsCancelledSAT")) Then
                                    vComprobanteInfo.IsCancelledInZalrevik = True
                                    vComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(vComprobanteInfo)
                                End If

                                ' The invoice's cancellation acknowledgement and its cancelled
                                ' flag are sent for every row with a UUID, even when the XML send
                                ' failed.
                                oIntZalrevik.SendIsEstatusCancelacion(vComprobanteInfo.UUID, vComprobanteInfo.AcuseCancelado, vComprobanteInfo.IsCancelled)

                                ' Both paths skip the missing-UUID counter below, so it only
                                ' counts blank UUIDs.
                                Continue For

                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Continue For
                            End Try

                        End If

                        vSinUUID += 1

                    Next

                    Dim vMsj1 As String = ""

                    If vSinUUID > 0 Then
                        vMsj0 = String.Format("Se encontraron {0} comprobantes sin UUID los cuales no se enviaron.", vSinUUID)
                    End If

                    ' The summary has the same format as in the direct-import variant, and vMsj1
                    ' is always empty here too.
                    MessageBox.Show(String.Format("{0} facturas enviadas correctamente. {1}{2} {3}", vFilesSend, vMsj0, vbNewLine, vMsj1), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The grid is reloaded in every case, even after an early return or an error.
            Me.SearchSimpleButton.PerformClick()
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Opens the subset configuration stored under the given name. If no configuration with that
    ''' name exists, the button does nothing.
    ''' </summary>
    Private Sub BuscarXFolioBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarXFolioBarButtonItem.ItemClick

        Dim oSubset As CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_SubsetInfo
        oSubset = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet().GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")

        If Not IsNothing(oSubset) Then
            Dim oElement As New WinForms.eBook.CLS_eBookElement
            ' The subset is run by its configured Id; the other two arguments are passed as fixed
            ' values.
            oElement.ExecuteSubSet(oSubset.Id, 0, False)
        End If

    End Sub

#Region "Proceso de pagos"

    ''' <summary>
    ''' Decides from the license settings whether the Aldevia payment process applies. It returns
    ''' True when the serial equals one fixed value or the project code equals one fixed number.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim vLicenseCode As String = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim vLicenseSerial As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial
            Dim vProjectCode As String = PROCNASA.GLOBAL.CONFIG.ProjectCode
            If vLicenseSerial = "<LICENSE-SERIAL-A>" Or vProjectCode = 94646 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After the message is shown the function ends without a Return, so it yields the
            ' Boolean default, False.
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Posts one payment for the operations that GetOperations returns. Every operation is checked
    ''' before any payment is generated.
    ''' </summary>
    Private Sub ProcesoPagosAldevia_ItemClick()
        ' bEnableEvents blocks re-entry while a payment is running. It is set to True again in
        ' Finally whatever the outcome.
        If bEnableEvents = True Then
            bEnableEvents = False
            Try
                If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.ShowWaitForm()
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' The general configuration and the accounting connection string are loaded lazily
                ' and kept for later calls. Without a configuration, the whole process stops here.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If

                If Not gGeneralConfig Is Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                Dim ocRecepcionPagos As New CLS_RecepcionPagos() With {.SplashScreenManager1 = Me.SplashScreenManager1, .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
                Dim oOperaciones As List(Of CLS_OperacionInfo) = GetOperations()
                ' It starts as Nothing and is read after GenerarPago_Aldevia to build the
                ' confirmation text.
                Dim FolioPoliza As CLS_OperacionInfo = Nothing

                Dim oClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                For i As Integer = 0 To oOperaciones.Count - 1
                    Dim oClienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    ' A client id of 0 means the customer is looked up by RFC alone. Otherwise the
                    ' RFC and the id together pick the client.
                    If oOperaciones(i).IDCliente = 0 Then
                        oClienteInfo = oClienteBAL.GetClient(oOperaciones(i).Receptor.Rfc)
                    Else
                        oClienteInfo = oClienteBAL.GetClient(oOperaciones(i).Receptor.Rfc, oOperaciones(i).IDCliente)
                    End If
                    ' The customer needs an accounting account, because the invoice balance is
                    ' read from that account.
                    If oClienteInfo Is Nothing OrElse String.IsNullOrEmpty(oClienteInfo.CveCtaContable) Then
                        Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", oOperaciones(i).Receptor.Rfc))
                    End If

                    Dim ocPolizaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}

                    ' The balance is read from the accounting database for this customer's account
                    ' and the invoice folio.
                    Dim dSaldoFactura As Double = ocPolizaBAL.GetSaldoFactura(oClienteInfo.CveCtaContable, oOperaciones(i).FolioNumber)

                    ' The invoice must already be posted. A blank folio or the text "0" counts as
                    ' not posted.
                    If String.IsNullOrEmpty(oOperaciones(i).cxcFolioPoliza) OrElse oOperaciones(i).cxcFolioPoliza = "0" Then
                        Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", oOperaciones(i).FolioNumber))
                    End If

                    ' A zero or negative balance means the invoice is fully paid. Any such invoice
                    ' stops the whole batch, not just that row.
                    If dSaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If
                Next
                If oOperaciones IsNot Nothing AndAlso oOperaciones.Count > 0 Then
                    ' The refresh and the success message run only when GenerarPago_Aldevia
                    ' returns True.
                    If ocRecepcionPagos.GenerarPago_Aldevia(oOperaciones, FolioPoliza, False, 0) Then
                        bEnableEvents = True
                        ' The events guard is lifted before the refresh so that the search click
                        ' runs normally.
                        Me.SearchSimpleButton.PerformClick()

                        If Me.SplashScreenManager1.IsSplashFormVisible Then
                            Me.SplashScreenManager1.CloseWaitForm()
                        End If

                        ' The confirmation names the CFDI only if FolioPoliza is no longer
                        ' Nothing. For example, serie "P" and number 12 give " y el comprobante
                        ' [P-12]".
                        Dim vFolioCFDI As String = If(FolioPoliza IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", FolioPoliza.FolioSerie, FolioPoliza.FolioNumber), "")

                        ' The null-conditional read leaves the journal-entry folio empty instead
                        ' of failing when FolioPoliza is Nothing.
                        MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", FolioPoliza?.cxcFolioPoliza, vFolioCFDI), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("ProcesoPagosAldevia_ItemClick: " & ex.Message)
            Finally
                ' Clears the program message bar, hides the wait form and restores the cursor,
                ' even after a validation error.
                MyBase.SetProgramMessage("")
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the license serial equals one of two fixed values. On an exception it
    ''' shows the message and falls back to the Boolean default, False.
    ''' </summary>
    Private Function ProcesoPagosGSMfrm() As Boolean
        Try
            Dim vLicenseCode As String = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim vLicenseSerial As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial
            If vLicenseSerial = "<LICENSE-SERIAL-B1>" Or vLicenseSerial = "<LICENSE-SERIAL-B0>" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosGSMfrm: " & ex.Message)
        End Try
    End Function

#End Region

End Class
