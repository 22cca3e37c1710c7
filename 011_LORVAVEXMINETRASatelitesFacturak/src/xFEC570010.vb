Imports System.Text.RegularExpressions
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Exceptions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.CFD
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.GLOBAL.CLS_Funciones

Public Class xFEC570010

    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    Private CallBack As CLS_BackgroundCallBack
    Private CallBack2 As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash

    Public WriteOnly Property RFCClient As String
        Set(value As String)
            RFCClientTextEdit.Text = value.Trim()
        End Set
    End Property

    Private Sub xFEC570010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)
    End Sub

    Private Sub xFEC570010_Load(sender As Object, e As EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    Me.Show()
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    LoadUserPermissions()
                    SetCFDVersionColumns()
                    TempGridCheckMarksSelection = New GridCheckMarksSelection(InvoicesGridView)
                    InvoiceFunctions = New CLS_Invoices()
                    InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)
                    CallBack = New CLS_BackgroundCallBack()
                    AddHandler CallBack.GralCallBack, AddressOf EventCallBackGral
                    CallBack2 = New CLS_BackgroundCallBack()
                    AddHandler CallBack2.GralCallBack, AddressOf EventCallBackGral
                    LoadingSplash = New CTRL_LoadingSplash(Me)
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC570010_Load: {0}", ex.Message))
                Finally
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub EventCallBackGral(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "SHOWMSSG"
                    MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "SHOWSPLASH"
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "HIDESPLASH"
                    LoadingSplash.Hide()
                Case "ENABLEEVENTS"
                    bEnableEvents = e.Response.BoolValue
                Case "LOADGRID"
                    InvoicesGridControl.DataSource = e.Response.TableValue
                Case "PROGRAMMESSAGE"
                    SetProgramMessage(e.Response.MssgGral)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub EventCallBack2Gral(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "SHOWMSSG"
                    MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "SHOWSPLASH"
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "HIDESPLASH"
                    LoadingSplash.Hide()
                Case "ENABLEEVENTS"
                    bEnableEvents = e.Response.BoolValue
                Case "LOADGRID"
                    InvoicesGridControl.DataSource = e.Response.TableValue
                Case "PROGRAMMESSAGE"
                    SetProgramMessage(e.Response.MssgGral)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If String.IsNullOrEmpty(RFCClientTextEdit.Text.Trim()) Then
                    MessageBox.Show("Debe especificar el cliente del cual desea obtener las facturas.")
                    bEnableEvents = True
                    Return
                End If
                Dim GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = MOD_General.gGeneralConfig
                Dim RFCValue As String = RFCClientTextEdit.Text.Trim()
                CallBack.RunMethod(New Thread(Sub() LoadCFDIs(GeneralConfig, RFCValue)))
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            End Try
        End If
    End Sub

    Private Sub ViewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando mostrar la vista previa...")
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
                TempGridCheckMarksSelection.ClearSelection()
            Catch ex As Exception
                MessageBox.Show(String.Format("ViewBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ResendBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ResendBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando reenviar facturas...")
                Me.ProcessTabKey(True)
                InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
            Catch ex As Exception
                MessageBox.Show(String.Format("ResendBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CopyOperationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentado copiar prefacturas...")
                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)
                TempGridCheckMarksSelection.ClearSelection()
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim GeneralConfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
            Dim GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()
            Dim OperationNumber As String = Nothing
            Dim Cancelled As Boolean = False
            Dim SerieInfo As New CLS_SerieInfo()
            Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
            Dim CancelPayment As Boolean = False
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return
                End If
                Dim ComprobanteId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim ComprobanteBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId"))
                Dim ComprobanteInfo As New CLS_ComprobanteInfo()
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
                ComprobanteInfo.Id = ComprobanteId
                ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
                If MOD_General.gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And ComprobanteInfo.Version = "3.3" Then
                    If CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString()) <> CDec(IIf(Not IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")), TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString(), 0)) Then
                        Dim PaymentsTable As DataTable = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                        For Each PaymentRow As DataRow In PaymentsTable.Rows
                            If PaymentsTable IsNot Nothing AndAlso PaymentsTable.Rows.Count > 0 AndAlso PaymentRow("IsCancelled").ToString().Trim() <> "True" Then
                                If String.IsNullOrEmpty(PaymentRow("PUUID").ToString()) Then
                                    If MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                        Dim InvoicesPagos As New CLS_InvoicesPagos()
                                        CancelPayment = True
                                        InvoicesPagos.CancelarPago(PaymentRow("idPago").ToString(), False)
                                    Else
                                        Return
                                    End If
                                Else
                                    MessageBox.Show(String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return
                                End If
                            End If
                        Next
                    End If
                End If
                SetProgramMessage("Intentando cancelar una factura...")
                Cancelled = InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, CancelPayment, False)
                If Cancelled Then
                    Dim FolioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                    Dim OperacionBAL As New CLS_OperacionBAL()
                    SerieInfo = SerieBAL.GetSeriesBySerie(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString())
                    OperationNumber = OperacionBAL.GetOperacionByFolioNumber(SerieInfo, TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString())
                    Dim FolioNumber As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()
                    If MOD_General.gGeneralConfig.CxCContabilizaAutomatica Then
                        If Not String.IsNullOrWhiteSpace(OperationNumber) And OperationNumber <> "0" Then
                            Dim ContabilizaResult As String = ""
                            Dim ContabilizaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL()
                            Dim BookId As Integer = SerieInfo.BookId
                            Dim Folio As Integer = CInt(FolioNumber)
                            Dim BookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ContabilizaBAL.ObtenInfoFACTURA(SerieInfo.Serie, CStr(Folio))
                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Ingreso Then
                                ContabilizaResult = ContabilizaBAL.ContabilizaFactura("C", BookDocument)
                                MessageBox.Show("CxC Contabilización Cancelación Factura: " & ContabilizaResult, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Egreso Then
                                ContabilizaResult = ContabilizaBAL.ContabilizaNotaDeCredito("C", BookDocument)
                                MessageBox.Show("CxC Contabilización Cancelación Nota: " & ContabilizaResult, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("CancelBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                SearchSimpleButton.PerformClick()
            End Try
        End If
    End Sub

    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                    Return
                End If
                SetProgramMessage("Intentado mostrar el XML de la factura...")
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AddAddendaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentado agregar la addenda a la factura...")
                InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("AddAddendaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentado exportar la vista a excel...")
                CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                    Return
                End If
                SetProgramMessage("Intentado exportar el xml de las facturas seleccionadas...")
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportXMLBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportPDFBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportPDFBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As GridView = CType(sender, GridView)
        If Not e.RowHandle < 0 Then
            Dim IsCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If IsCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            ElseIf Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) Then
                Dim EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion = CType(CInt(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))), CLS_ComprobanteInfo.eEstatusCancelacion)
                If EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                    e.Appearance.BackColor2 = Color.LightYellow
                End If
            End If
        End If
    End Sub

    Private Sub PagosGridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As GridView = CType(sender, GridView)
        If Not e.RowHandle < 0 Then
            Dim IsCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled")))
            If IsCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub PagoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PagoBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                Dim Message As String
                Dim RecepcionPagos As CLS_RecepcionPagos
                Dim Operations As List(Of CLS_OperacionInfo)
                Dim PagoOperacion As CLS_OperacionInfo
                Dim ClientBAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                Dim GeneralConfigBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                If MOD_General.gGeneralConfig Is Nothing Then
                    GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
                    MOD_General.gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
                End If
                Message = ""
                If MOD_General.gGeneralConfig IsNot Nothing Then
                    If Not MOD_General.gGeneralConfig.IdSINFProject > 0 Then Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                    If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then MOD_Funciones.GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If
                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                RecepcionPagos = New CLS_RecepcionPagos() With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                Operations = GetOperations()
                PagoOperacion = Nothing
                ClientBAL = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                For i As Integer = 0 To Operations.Count - 1
                    Dim ClientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    If Operations(i).IDCliente = 0 Then
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc)
                    Else
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc, Operations(i).IDCliente)
                    End If
                    If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operations(i).Receptor.Rfc))
                    Dim PolizaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = MOD_General.gSinfConnectionString}
                    Dim Saldo As Double = Convert.ToDouble(PolizaBAL.GetSaldoFactura(ClientInfo.CveCtaContable, Operations(i).FolioNumber))
                    If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Operations(i).FolioNumber))
                    If Saldo <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                Next
                If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
                    Dim Generated As Boolean = False
                    Select Case MOD_General.gGeneralConfig.TipoPagoClientes
                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Generico
                            Generated = RecepcionPagos.GenerarPago(Operations, PagoOperacion, False, 0, MOD_General.gGeneralConfig.SeEnviaAlGenerar, "")
                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Oasis
                            Generated = RecepcionPagos.GenerarPagoOASIS(Operations, PagoOperacion, False, 0)
                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.HotelGenerico
                            Generated = RecepcionPagos.GenerarPagoHotelGenerico(Operations, PagoOperacion, False, 0, False)
                        Case Else
                            Generated = RecepcionPagos.GenerarPago(Operations, PagoOperacion, False, 0, MOD_General.gGeneralConfig.SeEnviaAlGenerar, "")
                    End Select
                    If Generated Then
                        bEnableEvents = True
                        SearchSimpleButton.PerformClick()
                        If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                        Dim ComprobanteText As String = ""
                        If PagoOperacion IsNot Nothing Then
                            ComprobanteText = String.Format(" y el comprobante [{0}-{1}]", PagoOperacion.FolioSerie, PagoOperacion.FolioNumber)
                            MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", PagoOperacion.cxcFolioPoliza, ComprobanteText), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Public Function FindProjectSinfZalrevik(Proyecto As String) As String
        Dim Result As String = Nothing
        Try
            Dim Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            Dim Projects As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = Project.DeserializeProjects()
            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each ProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            If MOD_General.gGeneralConfig.IdSINFProject = 0 Then
                                If ProjectInfo.Id = CDbl(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode) Then Result = ProjectInfo.EbookDatabase
                            Else
                                If ProjectInfo.Id = MOD_General.gGeneralConfig.IdSINFProject Then Result = ProjectInfo.EbookDatabase
                            End If
                        Next
                    Case "Zalrevik"
                        For Each ProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            If MOD_General.gGeneralConfig.IdZalrevikProject = 0 Then
                                If ProjectInfo.Id = CDbl(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode) Then Result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                            Else
                                If ProjectInfo.Id = MOD_General.gGeneralConfig.IdZalrevikProject Then Result = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Sub PagoMultiBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PagoMultiBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                Dim Message As String
                Dim RecepcionPagos As CLS_RecepcionPagos
                Dim Operations As List(Of CLS_OperacionInfo)
                Dim PagoOperacion As CLS_OperacionInfo
                Dim ClientBAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                Dim GeneralConfigBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                If MOD_General.gGeneralConfig Is Nothing Then
                    GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
                    MOD_General.gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
                End If
                Message = ""
                If MOD_General.gGeneralConfig IsNot Nothing Then
                    If Not MOD_General.gGeneralConfig.IdSINFProject > 0 Then Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                    If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then MOD_Funciones.GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If
                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                RecepcionPagos = New CLS_RecepcionPagos() With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                Operations = GetOperations()
                PagoOperacion = Nothing
                ClientBAL = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                For i As Integer = 0 To Operations.Count - 1
                    Dim ClientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    If Operations(i).IDCliente = 0 Then
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc)
                    Else
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc, Operations(i).IDCliente)
                    End If
                    If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operations(i).Receptor.Rfc))
                    Dim PolizaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = MOD_General.gSinfConnectionString}
                    Dim Saldo As Double = Convert.ToDouble(PolizaBAL.GetSaldoFactura(ClientInfo.CveCtaContable, Operations(i).FolioNumber))
                    If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Operations(i).FolioNumber))
                    If Saldo <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    If Saldo > 0 Then Operations(i).TotalImporte = CDec(Saldo)
                Next
                If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
                    bEnableEvents = True
                    Dim PagoInfo As String = String.Empty
                    Dim SucursalInfo As CLS_SurcursalInfo = Nothing
                    Dim PagoInfoExtra As New List(Of String)()
                    Dim Pago As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()
                    Dim ValidBalances As Boolean = True
                    For Each Operation As CLS_OperacionInfo In Operations
                        If Convert.ToDouble(Operation.TotalImporte) <= 0 Then
                            MessageBox.Show("El comprobante [" & Operation.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ValidBalances = False
                            Exit For
                        End If
                    Next
                    If ValidBalances Then
                        Pago = RecepcionPagos.GenerarPagoMulti(Operations, Nothing, Nothing, PagoInfo, "", True, SucursalInfo)
                        PagoInfoExtra.Add(PagoInfo)
                        If Pago IsNot Nothing Then
                            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                            Dim PagoForm As New xFEC1130011()
                            PagoForm.PagoInfoExtra = PagoInfoExtra
                            PagoForm.PF_SucursalInfo = SucursalInfo
                            PagoForm.InitialPag = Pago
                            PagoForm.OperacionList = Operations
                            PagoForm.Auto_OperacionList = Operations
                            PagoForm.ShowDialog()
                        End If
                        SearchSimpleButton.PerformClick()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub LoadUserPermissions()
        Try
            SplashScreenManager1.SetWaitFormDescription("Cargando los permisivos del usuarios...")
            Dim PermissionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_PermissionBAL()
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak()
            If FacturakPermissions IsNot Nothing Then
                ViewBarButtonItem.Enabled = FacturakPermissions(10)
                ResendBarButtonItem.Enabled = FacturakPermissions(11)
                CopyOperationBarButtonItem.Enabled = FacturakPermissions(15)
                CancelBarButtonItem.Enabled = FacturakPermissions(16)
                XMLViewerBarButtonItem.Enabled = FacturakPermissions(13)
                AddAddendaBarButtonItem.Enabled = FacturakPermissions(14)
                ExportXMLBarButtonItem.Enabled = FacturakPermissions(17)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SetCFDVersionColumns()
        Try
            SplashScreenManager1.SetWaitFormDescription("Cargando la configuración general...")
            Dim GeneralConfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
            Dim GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()
            If GeneralConfig IsNot Nothing AndAlso GeneralConfig.Id > 0 AndAlso GeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD Then
                UUIDGridColumn.Visible = False
                FechaTimbradoGridColumn.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
        Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
        Dim OperacionBAL As New CLS_OperacionBAL()
        Dim Operations As New List(Of CLS_OperacionInfo)()
        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")
        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            Dim ComprobanteId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"))
            Dim ComprobanteBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))
            Dim FolioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString()
            Dim SerieInfo As New CLS_SerieInfo()
            Dim ComprobanteInfo As New CLS_ComprobanteInfo()
            SerieInfo = SerieBAL.GetSeriesBySerie(FolioSeries)
            ComprobanteInfo.Id = ComprobanteId
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
            Operations.Add(OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next
        Return Operations
    End Function

    Private Sub BarButtonItemPagosXFactoraje_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemPagosXFactoraje.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para generar Pago.")
                    Return
                End If
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                Dim Message As String
                Dim RecepcionPagos As CLS_RecepcionPagos
                Dim Operations As List(Of CLS_OperacionInfo)
                Dim PagoOperacion As CLS_OperacionInfo
                Dim ClientBAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                Dim GeneralConfigBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                If MOD_General.gGeneralConfig Is Nothing Then
                    GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
                    MOD_General.gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
                End If
                Message = ""
                If MOD_General.gGeneralConfig IsNot Nothing Then
                    If Not MOD_General.gGeneralConfig.IdSINFProject > 0 Then Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak.")
                    If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then MOD_Funciones.GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If
                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                RecepcionPagos = New CLS_RecepcionPagos() With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}
                Operations = GetOperations()
                PagoOperacion = Nothing
                ClientBAL = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                For i As Integer = 0 To Operations.Count - 1
                    Dim ClientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    If Operations(i).IDCliente = 0 Then
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc)
                    Else
                        ClientInfo = ClientBAL.GetClient(Operations(i).Receptor.Rfc, Operations(i).IDCliente)
                    End If
                    If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operations(i).Receptor.Rfc))
                    Dim PolizaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = MOD_General.gSinfConnectionString}
                    Dim Saldo As Double = Convert.ToDouble(PolizaBAL.GetSaldoFactura(ClientInfo.CveCtaContable, Operations(i).FolioNumber))
                    If String.IsNullOrEmpty(Operations(i).cxcFolioPoliza) OrElse Operations(i).cxcFolioPoliza = "0" Then Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", Operations(i).FolioNumber))
                    If Saldo <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    If Saldo > 0 Then Operations(i).TotalImporte = CDec(Saldo)
                Next
                If Operations IsNot Nothing AndAlso Operations.Count > 0 Then
                    bEnableEvents = True
                    Dim PagoInfo As String = String.Empty
                    Dim SucursalInfo As CLS_SurcursalInfo = Nothing
                    Dim PagoInfoExtra As New List(Of String)()
                    Dim Pago As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago()
                    Dim ValidBalances As Boolean = True
                    For Each Operation As CLS_OperacionInfo In Operations
                        If Convert.ToDouble(Operation.TotalImporte) <= 0 Then
                            MessageBox.Show("El comprobante [" & Operation.UUID & "] tiene saldo invalido, favor de verificar su comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ValidBalances = False
                            Exit For
                        End If
                    Next
                    If ValidBalances Then
                        Pago = RecepcionPagos.GenerarPagoMulti(Operations, Nothing, Nothing, PagoInfo, "", True, SucursalInfo)
                        PagoInfoExtra.Add(PagoInfo)
                        If Pago IsNot Nothing Then
                            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                            Dim PagoForm As New xFEC1130012()
                            PagoForm.PagoInfoExtra = PagoInfoExtra
                            PagoForm.PF_SucursalInfo = SucursalInfo
                            PagoForm.InitialPag = Pago
                            PagoForm.OperacionList = Operations
                            PagoForm.Auto_OperacionList = Operations
                            PagoForm.ShowDialog()
                        End If
                        SearchSimpleButton.PerformClick()
                    End If
                End If
                TempGridCheckMarksSelection.ClearSelection()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub LoadCFDIs(_gGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo, _RFC As String)
        Dim Watch As New Stopwatch()
        Watch.Start()
        Try
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOADGRID", .TableValue = Nothing})
            Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
            Dim Comprobantes As New DataTable()
            If _gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo proyecto de contabilidad"})
                Dim SinfDatabase As String = GetNameDBSinf(_gGeneralConfig)
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosCliente(_RFC, SinfDatabase)
            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Obteniendo comprobantes"})
                Comprobantes = ComprobanteBAL.GetComprobantesEmitidosTable(_RFC)
            End If
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor espere...", .MssgDet = "Cargando la información de los pagos..."})
            Dim IsPayment As Boolean = False
            If Comprobantes IsNot Nothing Then
                Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
                Dim PaymentSeries As DataTable = SerieBAL.GetSeriesPAG()
                Dim CreditNotesQuery As String = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
                Dim CreditNotesSeries As New List(Of String)()
                Dim SeriesMatches As MatchCollection = Regex.Matches(CreditNotesQuery, "'(\w+)'")
                For i As Integer = 0 To SeriesMatches.Count - 1
                    CreditNotesSeries.Add(SeriesMatches(i).Value.Replace("'", ""))
                Next
                Dim PaymentRows As New List(Of DataRow)()
                Dim UUIDs As String = String.Empty
                For Each ComprobanteRow As DataRow In Comprobantes.Rows
                    If Not IsDBNull(ComprobanteRow("FolioSeries")) AndAlso Not String.IsNullOrEmpty(CStr(ComprobanteRow("FolioSeries"))) Then
                        If CreditNotesSeries.Count > 0 AndAlso CreditNotesSeries.Contains(ComprobanteRow("FolioSeries").ToString()) Then
                            ComprobanteRow("Total") = Convert.ToDouble(ComprobanteRow("Total").ToString()) * -1
                            ComprobanteRow("Subtotal") = Convert.ToDouble(ComprobanteRow("Subtotal").ToString()) * -1
                            ComprobanteRow("IVA") = Convert.ToDouble(ComprobanteRow("IVA").ToString()) * -1
                        End If
                    End If
                    For Each SerieRow As DataRow In PaymentSeries.Rows
                        If ComprobanteRow("FolioSeries").ToString() = SerieRow("Series").ToString() Then
                            PaymentRows.Add(ComprobanteRow)
                            IsPayment = True
                            Exit For
                        Else
                            IsPayment = False
                        End If
                    Next
                    If Not IsPayment Then
                        If String.IsNullOrEmpty(UUIDs) Then
                            UUIDs = String.Format("'{0}'", ComprobanteRow("UUID").ToString())
                        Else
                            UUIDs &= String.Format(",'{0}'", ComprobanteRow("UUID").ToString())
                        End If
                    End If
                Next
                Dim Payments As DataTable = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(UUIDs, CLS_ComprobanteInfo.eCFDDirection.Emitido)
                For Each PaymentRow As DataRow In PaymentRows
                    Comprobantes.Rows.Remove(PaymentRow)
                Next
                If Payments.Columns.Count = 0 Then Payments.Columns.Add("UUID", Type.GetType("System.String"))
                If Comprobantes.Columns.Contains("EstatusCancelacion") Then
                    If Not Comprobantes.Columns.Contains("eCancelacion") Then Comprobantes.Columns.Add("eCancelacion", GetType(String))
                    For Each ComprobanteRow As DataRow In Comprobantes.Rows
                        If Not IsDBNull(ComprobanteRow("EstatusCancelacion")) Then ComprobanteRow("eCancelacion") = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(CType(CInt(ComprobanteRow("EstatusCancelacion")), CLS_ComprobanteInfo.eEstatusCancelacion))
                    Next
                End If
                Comprobantes.TableName = "Compr"
                Payments.TableName = "Pag"
                Dim ComprobantesDataSet As New DataSet("Comp")
                ComprobantesDataSet.Tables.Add(Comprobantes)
                ComprobantesDataSet.Tables.Add(Payments)
                Dim PaymentsRelation As New DataRelation("Pagos", Comprobantes.Columns("UUID"), Payments.Columns("UUID"), False)
                ComprobantesDataSet.Relations.Add(PaymentsRelation)
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOADGRID", .TableValue = ComprobantesDataSet.Tables("Compr")})
            End If
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWMSSG", .MssgGral = ex.Message})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOADGRID", .TableValue = Nothing})
        Finally
            Watch.Stop()
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRAMMESSAGE", .MssgGral = Watch.Elapsed.ToString()})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "HIDESPLASH"})
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ENABLEEVENTS", .BoolValue = True})
        End Try
    End Sub

    Private Function GetNameDBSinf(_gGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo) As String
        Dim ProjectInfo As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
        Dim SinfDatabase As String = FindProjectSinfZalrevik("Sinf")
        Dim Result As String
        If String.IsNullOrWhiteSpace(SinfDatabase) Then
            If _gGeneralConfig.IdSINFProject = 0 Then _gGeneralConfig.IdSINFProject = CInt(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
            Dim LicenseService As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
            LicenseService.LicenseServiceActive()
            Dim Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            ProjectInfo = Project.GetProjectFromSys(_gGeneralConfig.IdSINFProject)
            If ProjectInfo Is Nothing Then ProjectInfo = LicenseService.GetProject(_gGeneralConfig.IdSINFProject)
        End If
        If Not (ProjectInfo Is Nothing OrElse ProjectInfo.Id <= 0) Then
            Result = ProjectInfo.EbookDatabase
        ElseIf Not String.IsNullOrWhiteSpace(SinfDatabase) Then
            Result = SinfDatabase
        Else
            Result = String.Empty
        End If
        Return Result
    End Function

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar una factura.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura, {0} solo se puede Consultar de una por una. {0}", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            End If
            Dim GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = MOD_General.gGeneralConfig
            Dim RFCValue As String = RFCClientTextEdit.Text.Trim()
            LoadDocumentRelation(GeneralConfig, RFCValue)
            TempGridCheckMarksSelection.ClearSelection()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadDocumentRelation(_gGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo, _RFC As String)
        Try
            Dim RelationForm As New xFER150010()
            RelationForm.UUID = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID"))
            RelationForm.RFC = _RFC
            Dim Result As DialogResult = RelationForm.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo Cargar la ventan - {0}", ex.Message))
        End Try
    End Sub

End Class
