' Drives a form that lists the invoices issued in a chosen month and acts on the rows the user
' checks: it can export them to XML, PDF or Word, print them, or generate a payment. The search
' handler picks a query by CFD version and by which project database it can resolve. It drops
' invoices whose series is a payment series, fetches payment records for the rest by UUID, and
' binds both tables to the grid as a master-detail pair. The payment handler turns each checked
' row into an operation through GetOperations and validates each one. It then passes the batch to
' the payment generator chosen by configuration and reruns the search. Every action handler shares
' the bEnableEvents flag as a reentry guard, and the search and payment paths share the lazily
' loaded global configuration and the splash wait form.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports System.ServiceModel
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Private Functions"

    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        ' This handler and each export, print and payment handler below test and clear
        ' bEnableEvents before working and set it back in Finally, so a second click during a
        ' running action is ignored; the early Exit Sub statements still pass through Finally and
        ' restore it.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")

                Dim mComprobanteBAL As New CLS_ComprobanteBAL
                Dim mYear As Integer = YearSpinEdit.Value
                Dim mMes As String = GetMesNumber(MonthComboBoxEdit.Text)
                ' The title is updated before validation, so a rejected month still renames the
                ' form.
                Text = $"{IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas")}  [{MonthComboBoxEdit.Text}]"

                ' Only years of 2009 and later pass this check.
                If mYear <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' GetMesNumber returns 0 for an unrecognized name; the Integer is held in a String
                ' and compared numerically, so 0 stops here while a name such as "marzo" goes on
                ' as "3".
                If mMes <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' The configuration is a shared global loaded on first use; IdSINFProject and
                ' CFDVersion are read from it below and inside FindProjectSinfZalrevik.
                If gGeneralConfig Is Nothing Then
                    Dim BAL As New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                    gGeneralConfig = BAL.LoadGeneralConfiguracion()
                End If

                Dim mObcProyecto As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                ' Looks up the project database name in the locally deserialized project list; an
                ' empty result, from no match or from any error, triggers the lookup through the
                ' license service below.
                Dim mZalrevikDatabase As String = FindProjectSinfZalrevik("Sinf")

                If String.IsNullOrWhiteSpace(mZalrevikDatabase) Then
                    ' A zero project id is replaced by CONFIG.ProjectCode on the shared
                    ' configuration object, so later reads of IdSINFProject in this session see
                    ' that code.
                    If gGeneralConfig.IdSINFProject = 0 Then
                        gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
                    End If

                    Dim LicenseProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    LicenseProxy.LicenseServiceActive()

                    Dim ProjProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    ' The project service is asked first and the license proxy is the fallback
                    ' when it returns Nothing; mObcProyecto may still be Nothing afterwards, which
                    ' the query selection below tolerates.
                    mObcProyecto = ProjProxy.GetProjectFromSys(gGeneralConfig.IdSINFProject)

                    If mObcProyecto Is Nothing Then
                        mObcProyecto = LicenseProxy.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                Dim mComprobantes As DataTable

                ' An empty Campos selects the plain issued-invoices query, otherwise the variant
                ' that also takes Campos (and CamposSimples for version 4). Under CFDVersion 4 the
                ' database comes first from a resolved project with a positive Id, then from the
                ' name found in the local list; with neither, or under any other version, the call
                ' without a database argument is used.
                If String.IsNullOrEmpty(Campos.Trim()) Then
                    If gGeneralConfig.CFDVersion = 4 Then
                        If mObcProyecto IsNot Nothing AndAlso mObcProyecto.Id > 0 Then
                            mComprobantes = mComprobanteBAL.GetComprobantesEmitidosTable33(mYear, CInt(mMes), mObcProyecto.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(mZalrevikDatabase) Then
                                mComprobantes = mComprobanteBAL.GetComprobantesEmitidosTable33(mYear, CInt(mMes), mZalrevikDatabase)
                            Else
                                mComprobantes = mComprobanteBAL.GetComprobantesEmitidosTable(mYear, CInt(mMes))
                            End If

                        End If
                    Else
                        mComprobantes = mComprobanteBAL.GetComprobantesEmitidosTable(mYear, CInt(mMes))
                    End If
                Else
                    If gGeneralConfig.CFDVersion = 4 Then
                        If mObcProyecto IsNot Nothing AndAlso mObcProyecto.Id > 0 Then
                            mComprobantes = mComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(mYear, CInt(mMes), Campos, CamposSimples, mObcProyecto.EbookDatabase)
                        Else
                            If Not String.IsNullOrWhiteSpace(mZalrevikDatabase) Then
                                mComprobantes = mComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(mYear, CInt(mMes), Campos, CamposSimples, mZalrevikDatabase)
                            Else
                                mComprobantes = mComprobanteBAL.GetComprobantesEmitidosWithOperationTable(mYear, CInt(mMes), Campos)
                            End If

                        End If
                    Else
                        mComprobantes = mComprobanteBAL.GetComprobantesEmitidosWithOperationTable(mYear, CInt(mMes), Campos)
                    End If
                End If

                '**** Validar para que ya no me despliegue las facturas que se contemplan como pagadas ****'

                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")

                Dim mBoolEstaEnLista As Boolean = False
                ' A Nothing result from the query leaves the grid bound to its previous data
                ' source.
                If mComprobantes IsNot Nothing Then

                    Dim LstDRWComprobantes As New List(Of DataRow)
                    Dim SerieBAL As New CLS_SerieBAL
                    ' Series used for payment documents; invoices in these series are removed from
                    ' the list instead of shown.
                    Dim mSeriesPAG As DataTable = SerieBAL.GetSeriesPAG()

                    Dim strUUIDsComprobantes As String = String.Empty

                    ' Each invoice is matched against every payment series by FolioSeries text. A
                    ' match queues the row for removal; a non-match appends its UUID, quoted, to a
                    ' comma-separated list, so UUIDs A and B give 'A','B'.
                    For Each mDRWComprobante As DataRow In mComprobantes.Rows
                        For Each mDRWSerieBO As DataRow In mSeriesPAG.Rows
                            If mDRWComprobante("FolioSeries").ToString() = mDRWSerieBO("Series").ToString() Then
                                LstDRWComprobantes.Add(mDRWComprobante)
                                mBoolEstaEnLista = True
                                Exit For
                            Else
                                mBoolEstaEnLista = False
                            End If
                        Next

                        ' The flag holds the outcome for the current invoice because the inner
                        ' loop sets it on every comparison and exits on the first match.
                        If Not mBoolEstaEnLista Then
                            If String.IsNullOrEmpty(strUUIDsComprobantes) Then
                                strUUIDsComprobantes = $"'{mDRWComprobante("UUID").ToString()}'"
                            Else
                                strUUIDsComprobantes &= $",'{mDRWComprobante("UUID").ToString()}'"
                            End If
                        End If
                    Next

                    ' Loads received payment records that reference any of the listed UUIDs; when
                    ' every invoice was a payment series the list is an empty string.
                    Dim mPAGOS As DataTable = New Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(strUUIDsComprobantes, CLS_ComprobanteInfo.eCFDDirection.Recibidos)

                    ' Rows are removed only after the scan because removing from
                    ' mComprobantes.Rows while enumerating it would throw.
                    For Each mDRW As DataRow In LstDRWComprobantes
                        mComprobantes.Rows.Remove(mDRW)
                    Next

                    ' A result without columns still gets a UUID column, since the relation below
                    ' needs one on both tables.
                    If mPAGOS.Columns.Count = 0 Then
                        mPAGOS.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' When the query returns a cancellation status, a text column eCancelacion is
                    ' added once and filled from the enum value; null statuses leave the cell
                    ' empty.
                    If mComprobantes.Columns.Contains("EstatusCancelacion") Then
                        If Not mComprobantes.Columns.Contains("eCancelacion") Then
                            mComprobantes.Columns.Add("eCancelacion", GetType(String))
                        End If

                        For Each mDRW As DataRow In mComprobantes.Rows
                            If Not IsDBNull(mDRW("EstatusCancelacion")) Then
                                mDRW("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(CType(mDRW("EstatusCancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion))
                            End If
                        Next
                    End If

                    mComprobantes.TableName = "Compr"
                    mPAGOS.TableName = "Pag"

                    ' Both tables go into one DataSet so the relation "Pagos" can link each
                    ' invoice to its payment rows by UUID, letting the grid bound to "Compr" show
                    ' them as a detail level.
                    Dim mDataSet As New DataSet("Comp")
                    mDataSet.Tables.Add(mComprobantes)
                    mDataSet.Tables.Add(mPAGOS)

                    ' The final False creates no constraints, so payment rows whose UUID matches
                    ' no shown invoice, or repeated UUIDs among invoices, raise no errors.
                    Dim mDataRelation = New System.Data.DataRelation("Pagos", mComprobantes.Columns("UUID"), mPAGOS.Columns("UUID"), False)
                    mDataSet.Relations.Add(mDataRelation)

                    Me.InvoicesGridControl.DataSource = mDataSet.Tables("Compr")
                End If

            Catch ex As Exception
                MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}")
            Finally
                ' The checked rows are cleared because they belong to the previous data, and the
                ' wait form is closed whether the search succeeded, exited early or failed.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")

                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            ' Opens the grid's search panel for filtering the listed invoices.
            InvoicesGridView.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")
                ' InvoiceFunctions receives the checkbox selection helper and works on the rows
                ' checked there.
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show($"ExportarXMLBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportPDFBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show($"BarLargeButtonItemExportarPDF_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")
                ' Unlike the export handlers, printing also clears the checked rows when it ends.
                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show($"PrintBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default

                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ExportWordBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando a Word las facturas seleccionadas...")
                InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show($"ExportWordBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PagoBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If (bEnableEvents) Then

            ' When ProcesoPagosGSMfrm returns True, the alternate payment flow runs and this
            ' handler returns before touching bEnableEvents.
            If ProcesoPagosGSMfrm() Then
                ProcesoPagosGSMfrm_ItemClick()
                Exit Sub
            End If

            bEnableEvents = False

            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                If gGeneralConfig Is Nothing Then
                    ' The configuration is loaded through the Satelites business layer here, while
                    ' the search uses the CoreFoundation one; both write the same global.
                    Dim BAL As New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                    gGeneralConfig = BAL.LoadGeneralConfiguracion()
                End If

                If gGeneralConfig IsNot Nothing Then
                    ' The accounting connection string is fetched only while it is still empty,
                    ' and is used below for the balance queries.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                Dim mRecepcionPagos As New CLS_RecepcionPagos With {.SplashScreenManager1 = Me.SplashScreenManager1, _
                                                                    .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}

                ' Holds one operation per checked row, in selection order; the loop below relies
                ' on index mIntIterator pointing at the same checked row for the email override.
                Dim mLstOperationInfo As List(Of CLS_OperacionInfo) = GetOperations()
                Dim mEstadoCuentaReturn As CLS_OperacionInfo = Nothing


                Dim clsClient As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
                ' Every operation is validated before any payment is generated. A client without
                ' an accounting account, an invoice without an accounting entry, or a balance of
                ' zero or less throws; that aborts the whole batch and the Catch reports it.
                For mIntIterator As Integer = 0 To mLstOperationInfo.Count - 1

                    Dim clsBOClient As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo

                    ' An IDCliente of 0 looks the client up by RFC alone, otherwise by RFC and id.
                    If mLstOperationInfo.Item(mIntIterator).IDCliente = 0 Then
                        clsBOClient = clsClient.GetClient(mLstOperationInfo.Item(mIntIterator).Receptor.Rfc)
                    Else
                        clsBOClient = clsClient.GetClient(mLstOperationInfo.Item(mIntIterator).Receptor.Rfc, mLstOperationInfo.Item(mIntIterator).IDCliente)
                    End If

                    If clsBOClient Is Nothing OrElse String.IsNullOrEmpty(clsBOClient.CveCtaContable) Then
                        Throw New Exception($"El cliente con rfc [{mLstOperationInfo.Item(mIntIterator).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                    End If

                    Dim clsBALPoliza As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}

                    ' The open balance is read from the accounting system by client account and
                    ' folio number; it is fetched before the accounting-entry check but only
                    ' compared after it.
                    Dim mDecTotalSaldoFactura As Double = CDbl(clsBALPoliza.GetSaldoFactura(clsBOClient.CveCtaContable, mLstOperationInfo.Item(mIntIterator).FolioNumber))

                    ' An empty cxcFolioPoliza or the text "0" means the invoice has no accounting
                    ' entry yet.
                    If String.IsNullOrEmpty(mLstOperationInfo.Item(mIntIterator).cxcFolioPoliza) OrElse
                        mLstOperationInfo.Item(mIntIterator).cxcFolioPoliza = "0" Then
                        Throw New Exception($"La factura [{mLstOperationInfo.Item(mIntIterator).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                    End If

                    If mDecTotalSaldoFactura <= 0 Then
                        Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                    ' A non-empty Email on the grid row replaces the receptor's email on the
                    ' operation; an empty cell keeps the stored one.
                    If (TryCast(TempGridCheckMarksSelection.GetSelectedRow(mIntIterator), DataRowView))("Email").ToString <> "" Then

                        mLstOperationInfo.Item(mIntIterator).Receptor.Email =
                            (TryCast(TempGridCheckMarksSelection.GetSelectedRow(mIntIterator), DataRowView))("Email").ToString
                    End If
                Next

                If mLstOperationInfo IsNot Nothing AndAlso mLstOperationInfo.Count > 0 Then

                    Dim mBoolHubo As Boolean = False

                    ' The generator depends on the configured client payment type; any type not
                    ' listed uses the default generator with the same arguments.
                    Select Case gGeneralConfig.TipoPagoClientes
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Cliente_Default
                            mBoolHubo = mRecepcionPagos.GenerarPago(mLstOperationInfo, mEstadoCuentaReturn, False, 0, gGeneralConfig.SeEnviaAlGenerar, "") 'Genera y Actualiza el pago
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Cliente_Oasis
                            mBoolHubo = mRecepcionPagos.GenerarPagoOASIS(mLstOperationInfo, mEstadoCuentaReturn, False, 0)
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Cliente_HotelGenerico
                            mBoolHubo = mRecepcionPagos.GenerarPagoHotelGenerico(mLstOperationInfo, mEstadoCuentaReturn, False, 0, False)
                        Case Else
                            mBoolHubo = mRecepcionPagos.GenerarPago(mLstOperationInfo, mEstadoCuentaReturn, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                    End Select

                    If mBoolHubo Then
                        ' bEnableEvents is set back before PerformClick so the search handler's
                        ' guard lets the refresh run; left False, the click would be ignored.
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()

                        ' The search's Finally may already have closed the wait form, so the
                        ' visibility check keeps this second close from failing.
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        Dim mStrExtraMsg As String = ""
                        ' The confirmation appears only when mEstadoCuentaReturn is not Nothing
                        ' after the call; otherwise the grid refreshes without a message.
                        If Not mEstadoCuentaReturn Is Nothing Then
                            mStrExtraMsg = $" y el comprobante [{mEstadoCuentaReturn.FolioSerie}-{mEstadoCuentaReturn.FolioNumber}]"
                            MessageBox.Show($"Pago generado correctamente con la poliza [{mEstadoCuentaReturn.cxcFolioPoliza}]{mStrExtraMsg}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")

                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                ' The cursor is reset here even though this handler never set the wait cursor.
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Builds one operation per checked row. The row's num_doc and BookId identify the invoice,
    ''' whose OperationBookId and OperationId then locate the operation, together with the series
    ''' info looked up by FolioSeries. The wait form is shown if needed, but closing it is left to
    ''' the caller. A checked row that is not a DataRowView makes TryCast return Nothing and the
    ''' indexer throw.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim mSerieBAL As New CLS_SerieBAL
        Dim mCFDIBAL As New CLS_ComprobanteBAL
        Dim mOperacionBAL As New CLS_OperacionBAL
        Dim mReturn As New List(Of CLS_OperacionInfo)

        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            ' Despite its name, this variable holds num_doc and is used as the invoice Id below.
            Dim CveCtaContable As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("num_doc")
            Dim BookId As Integer = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("BookId")
            Dim FolioSeries As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView))("FolioSeries").ToString()

            Dim mSerieNameBO As New CLS_SerieInfo
            Dim mCFDI As New CLS_ComprobanteInfo

            mSerieNameBO = mSerieBAL.GetSeriesBySerie(FolioSeries)

            mCFDI.Id = CveCtaContable
            mCFDI.ComprobanteBookId = BookId
            ' GetComprobante replaces mCFDI with the loaded record, so its operation ids come from
            ' storage and not from the grid.
            mCFDI = mCFDIBAL.GetComprobante(mCFDI)

            mReturn.Add(mOperacionBAL.GetOperacionByComprobante(mSerieNameBO, mCFDI.OperationBookId, mCFDI.OperationId))
        Next

        Return mReturn
    End Function


    ''' <summary>
    ''' "Sinf" returns the project's database name, and "Zalrevik" returns a full SQL connection
    ''' string. Any other value, an empty project list or any error returns Nothing. If several
    ''' projects share the Id, the last match wins.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String

        ' Result stays Nothing unless a project matches; each later match overwrites it.
        Dim Result As String = Nothing

        Try

            Dim ProjProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ProjProxy.DeserializeProjects()

            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each obj As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            ' A configured id of 0 means CONFIG.ProjectCode is matched instead; a
                            ' Nothing configuration throws here and ends in the empty Catch.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If obj.Id = CONFIG.ProjectCode Then
                                    Result = obj.EbookDatabase
                                End If
                            Else
                                If obj.Id = gGeneralConfig.IdSINFProject Then
                                    Result = obj.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each obj As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If obj.Id = CONFIG.ProjectCode Then
                                    ' The project's server, user, password and database are
                                    ' combined by SqlHelper into one connection string.
                                    Result = EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(obj.EbookServer, obj.EbookUser, obj.EbookPassword, obj.EbookDatabase)
                                End If
                            Else
                                If obj.Id = gGeneralConfig.IdZalrevikProject Then
                                    Result = EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(obj.EbookServer, obj.EbookUser, obj.EbookPassword, obj.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If

        Catch ex As Exception

        End Try

        Return Result
    End Function

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ' Shows the print preview of the grid view as currently displayed.
        InvoicesGridView.ShowPrintPreview()
    End Sub

    ''' <summary>
    ''' Maps a month name to 1–12 ignoring case, so "Marzo" becomes "marzo" and returns 3. Besides
    ''' the Spanish names, "february" is accepted; any other text returns 0, which the search treats
    ''' as invalid. A Nothing argument throws at ToLower.
    ''' </summary>
    Private Function GetMesNumber(MesName As String) As Integer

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
End Class
