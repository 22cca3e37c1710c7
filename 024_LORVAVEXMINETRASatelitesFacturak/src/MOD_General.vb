Imports System.IO
Imports System.IO.Pipes
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EbookBusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.Forms.Generic

''' <summary>
''' Menu entry points of the invoicing module. Most Perform methods open one screen. Those taking
''' Parent open it as a non-modal MDI child when a parent is given, and modally otherwise. Errors
''' are mostly shown in message boxes rather than thrown.
''' </summary>
Module MOD_General

    'Nombre del progreso
    Public Const SystemName As String = "eFact"
    Public Const ModuleName As String = "eFact"
    ''' <summary>
    ''' Set only by ChkAuto. SendMessage writes through it, so it is usable only after ChkAuto has
    ''' created and connected it.
    ''' </summary>
    Private namedPipeClientStream As NamedPipeClientStream
    Private Const Server As String = "ConnectionServer"

    Public Sub PerformMenuCompaniaClick(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim CompaniaInfo As CLS_CompaniaInfo
            Dim BookId As Integer
            Dim DocNumber As Integer

            Dim CompaniaBal As New CLS_CompaniaBAL()
            CompaniaInfo = CompaniaBal.GetCompaniaInfo()
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            ' A result of 0 or less is treated as a missing book, and the message below is shown
            ' instead of the editor.
            BookId = bbal.GetId("eFact_CompanyInfo")

            ' Without a company row DocNumber stays 0 and DocumentNumber is never set, so the
            ' editor opens with no record preselected.
            If CompaniaInfo IsNot Nothing AndAlso CompaniaInfo.Id > 0 Then
                DocNumber = CompaniaInfo.Id
            End If

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        If DocNumber > 0 Then
                            .DocumentNumber = DocNumber
                        End If
                        ' When e is Nothing no documentation link is looked up.
                        If e IsNot Nothing Then
                            Dim URLDoc As String
                            ' The link comes from the URLDOC command-line argument. The form keeps
                            ' its own value when the argument is absent or empty.
                            URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                            If Not String.IsNullOrEmpty(URLDoc) Then
                                .UrlDocumentation = URLDoc
                            End If
                        End If
                        .WindowState = FormWindowState.Normal
                        ' OnlyOneDocument keeps the editor to this single record.
                        .OnlyOneDocument = True
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No se encuentra el book de datos de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("ModGlobal.PerformCompanyInfo: " & ex.Message)
        End Try
    End Sub
    Public Sub PerformMenuAlmacenClick(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim AlmacenInfo As CLS_AlmacenInfo
            Dim BookId As Integer
            Dim DocNumber As Integer

            Dim AlmacenBal As New CLS_AlmacenaBAL
            AlmacenInfo = AlmacenBal.GetAlmacenInfo()
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            BookId = bbal.GetId("eFact_Almacen")

            ' Same rule as the company book: DocumentNumber is set only for an existing row with
            ' Id above 0.
            If AlmacenInfo IsNot Nothing AndAlso AlmacenInfo.Id > 0 Then
                DocNumber = AlmacenInfo.Id
            End If

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        If DocNumber > 0 Then
                            .DocumentNumber = DocNumber
                        End If
                        If e IsNot Nothing Then
                            Dim URLDoc As String
                            URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                            If Not String.IsNullOrEmpty(URLDoc) Then
                                .UrlDocumentation = URLDoc
                            End If
                        End If
                        .WindowState = FormWindowState.Normal
                        .OnlyOneDocument = True
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No se encuentra el book de datos de Almacen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("ModGlobal.PerformAlmacenInfo: " & ex.Message)
        End Try

    End Sub
    Public Sub PerformMenuSalidaInventarioClick(ByVal Parent As Form)
    End Sub
    Public Sub PerformValidaContraSATClick(ByVal e As ApplicationServices.StartupEventArgs)
        ' Needs e and at least four command-line entries, because the CIEC key is taken by
        ' position (index 3), not by name. There is no Try here, so a missing entry throws to the
        ' caller.
        Dim strCVE_CIEC As String = e.CommandLine(3)
        Dim Invoices As New Satelites.Facturak.eFacturasWinForms.CLS_Invoices
        Invoices.ValidarContraElSAT(strCVE_CIEC)
    End Sub
    Public Sub PerformProcesoDeCierreDiario(ByVal Parent As Form)


        Dim dat As Date = New CLS_CIerreDiarioBAL().ObtenFechaDelDia()
        ' Dates on or before 31 Dec 1901 count as unset, and yesterday at the current time is used
        ' instead. For example, a stored 1900-01-01 on 10 Mar at 14:00 gives 9 Mar at 14:00.
        dat = IIf(dat > New Date(1901, 12, 31), dat, Now.AddDays(-1))


        Using frmFechaReporte As New Common.Forms.SimpleDateSelection()
            frmFechaReporte.SelectedDate = dat
            frmFechaReporte.ShowDialog()
            dat = frmFechaReporte.SelectedDate
        End Using

        'Call lanzador de ventana PrefacturasAReconciliar
        Using frmPrefacturasAReconciliar As New Facturak.eFacturasWinForms.Forms.xFEP140010()
            frmPrefacturasAReconciliar.ShowDialog()
        End Using


    End Sub


#Region "eBook.OperatinControl"

    Public Sub PerformMenuTipoOperacionClick(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            BookId = bbal.GetId("eFact_OperType")

            Using EBTools As New WinForms.eBook.xEBC110014()
                With EBTools
                    .BookId = BookId
                    If e IsNot Nothing Then
                        Dim URLDoc As String
                        URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                        If Not String.IsNullOrEmpty(URLDoc) Then
                            .UrlDocumentation = URLDoc
                        End If
                    End If
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()

                    '------------------------------------------------------------------------------
                    '---------- Verificador de consistencia ----------
                    '------------------------------------------------------------------------------
                    CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

                End With
            End Using
        Catch ex As Exception
            MessageBox.Show("rbbtnNueva_ItemClick: " & ex.Message)
        End Try
    End Sub

    Public Sub PerformMenuSucursalesClick(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            BookId = bbal.GetId("eFact_Sucursales")

            Using EBTools As New WinForms.eBook.xEBC110014
                With EBTools
                    .BookId = BookId
                    If e IsNot Nothing Then
                        Dim URLDoc As String
                        URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                        If Not String.IsNullOrEmpty(URLDoc) Then
                            .UrlDocumentation = URLDoc
                        End If
                    End If
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show("rbbtnNueva_ItemClick: " & ex.Message)
        End Try
    End Sub

    Public Sub PerformMenuCertificadoClick(ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)

        Dim FrmCertificado As New eFacturasWinForms.xFEC230011
        If e IsNot Nothing Then
            Dim URLDoc As String
            URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(URLDoc) Then
                FrmCertificado.UrlDocumentation = URLDoc
            End If
        End If
        ' With an MDI parent the form opens as a non-modal child and the call returns at once.
        ' Without one it opens modally and the call blocks until the form closes.
        If Parent IsNot Nothing Then

            With FrmCertificado
                .MdiParent = Parent
                .Show()
            End With

        Else
            FrmCertificado.ShowDialog()

        End If

    End Sub
    Public Sub PerformListadoCertificado(ByVal Parent As Form)

        Dim FrmCertificadoFijo As New eFacturasWinForms.xFEC230210

        If Parent IsNot Nothing Then
            With FrmCertificadoFijo
                .MdiParent = Parent
                .Show()
            End With
        Else
            FrmCertificadoFijo.ShowDialog()
        End If
    End Sub
    Public Sub PerformProcesoWebServiceFoliosCertificados(ByVal Parent As Form)
        Dim frm As New eFacturasWinForms.xFEC230310
        If Parent IsNot Nothing Then
            With frm
                .MdiParent = Parent
                .Show()
            End With
        Else
            frm.ShowDialog()
        End If
    End Sub
    Public Sub PerformMenuDocRelacionClick(ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)
        Dim DocRelacion = New eFacturasWinForms.xFEC590110()

        If e IsNot Nothing Then
            Dim URLDoc As String
            URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(URLDoc) Then
                DocRelacion.UrlDocumentation = URLDoc
            End If
        End If
        If Parent IsNot Nothing Then
            With DocRelacion
                .MdiParent = Parent
                .Show()
            End With
        Else
            DocRelacion.ShowDialog()
        End If
    End Sub

    Public Sub SetInitialParamters()
        gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        ' The program's folders, as the screens set them: the report data and the grid layouts go to eFactTMP.
        gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
        gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"
    End Sub

    ' Carries out the option given on the command line (user pass option [parameters...]) with no
    ' main window; the program ends after it. The keys are those of ParametrosFacturak.xml.
    Public Sub CheckAndPerformAppParams(ByVal e As ApplicationServices.StartupEventArgs)
        Dim Param As String = My.Application.AppParams.Trim
        Dim Opt As Specialized.StringCollection = My.Application.OptionParameters
        Dim Exist As Boolean = False
        GetParametrosFacturak(Param, Exist)
        e.Cancel = True
        If Not Exist Then
            MessageBox.Show(String.Format("La opción especificada [{0}] no existe", Param), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            PerformParamFacturak(Param)
            Return
        End If
        My.Application.ExistParam = True
        Select Case Param
            Case "AA" : PerformMenuCompaniaClick(e)
            Case "AB" : PerformMenuTipoOperacionClick(e)
            Case "AC" : PerformMenuSucursalesClick(e)
            Case "AD" : PerformMenuCertificadoClick(Nothing, e)
            Case "AE" : PerformMenuSeriesClick(Nothing, e)
            Case "AE3" : PerformMenuFoliosClick(Nothing, e)
            Case "AF" : PerformMenuCorreoTemplateClick(Nothing, e)
            Case "AG" : PerformMenuFormatoImpresionClick(Nothing)
            Case "AH" : PerformMenuAddendasCfgClick(Nothing)
            Case "AAJ" : PerformReglasDeImpresionClick(Nothing)
            Case "AAK" : PerformMenuGeneralConfigClick(Nothing)
            Case "ALM" : PerformMenuAlmacenClick(e)
            Case "DOCREL" : PerformMenuDocRelacionClick(Nothing, e)
            Case "SAT" : PerformValidaContraSATClick(e)
            Case "BB" : PerformMenuProductosClick()
            Case "CCA" : PerformMenuPendientesPorEnviarClick(Nothing)
            Case "CCB" : PerformMenuComprobantesEmitidosClick(Nothing)
            Case "CCC" : PerformMenuComprobantesCanceladosClick(Nothing)
            Case "CCACD" : PerfomFacturacionFija()
            Case "CCD" : PerformMenuArchicoSatClick(Nothing)
            Case "DC" : ExecuteFacturakChk()
            Case "CHKAUTO" : ChkAuto()
            Case "DIJ" : perfromMailTemplateRulers()
            Case "XFER130010" : PerformMenuRestriccionesClick(Nothing)
            Case "XFEC8400" : PerformPrefacturasFijas(Nothing)
            Case "DH" : PerformDownloadCertificates()
            Case "LISTANEGRA" : UpdateListaNegra()
            Case "LISTANEGRAIND" : UpdateListaNegraIndividual()
            Case "NOTIFYCFD" : PerformNotifyPendingCFD()
            Case "PROVEEDORES" : PerformSuppliersImport(Opt)
            Case "RECIBIDOSIMP" : PerformSendReceivedReports(Opt, DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados)
            Case "RECIBIDOSERR" : PerformSendReceivedReports(Opt, DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Errores)
            Case "VERPAGO" : VisualizarPago(Opt(0), Opt(1))
            Case "VERXMLPAGO" : VisualizarXMLPagos(Opt(0), Opt(1))
            Case "EXPXMLPAGO" : ExportarXMLPagos(Opt(0), Opt(1))
            Case "EXPPDFPAGO" : ExportarPDFPagos(Opt(0), Opt(1))
            Case "ENVPAGO" : EnviarPago(Opt(0), Opt(1), If(Opt.Count > 2, Opt(2), ""))
            Case "SUPPAGO" : SuprimirPago(Opt(0), Opt(1))
            Case "CANPAGO" : CancelarPago(Opt(0), Opt(1))
            Case "GUARTADA" : Import2Guartada(Opt(0), Opt(1), If(Opt.Count > 2, Opt(2), ""))
            Case "VERPAGO2" : VisualizarPago2(Opt(0), Opt(1))
            Case "VERXMLPAGO2" : VisualizarXMLPagos2(Opt(0), Opt(1))
            Case "EXPPDFPAGO2" : ExportarPDFPagos2(Opt(0), Opt(1))
            Case "EXPXMLPAGO2" : ExportarXMLPagos2(Opt(0), Opt(1))
            Case "SUPPAGO2" : SuprimirPago2(Opt(0), Opt(1))
            Case "ENVPAGO2" : EnviarPago2(Opt(0), Opt(1))
            Case "CANPAGO2" : CancelarPago2(Opt(0), Opt(1))
            Case "SATPAGO2" : ValidarEstatusPagoSAT(Opt(0), Opt(1))
            Case "GUARTADA2" : Import2Guartada2(Opt(0), Opt(1))
            Case "PAGARFACTURA" : PerformPagarFactura(Opt(0), Opt(1))
            Case "EMITIDOFOLIO" : PerformMenu_ComprobantesEmitidosByFolioNumberClick(CInt(Opt(0)), Opt(1))
            Case "NOTACOMP" : InsertaNotaComoComprobante(CInt(Opt(0)))
            Case "RETENCION" : timbrarRetencion(Opt(0))
        End Select
    End Sub

    Public Sub PerformMenuPendientesEmitirClick(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "", Optional ByVal Pedido As Integer = 0)
        If ValidaCertificado(Now) AndAlso ValidaSeries() Then
            Dim Form As New eFacturasWinForms.xFEC500110
            If Pedido <> 0 Then Form.Pedido = Pedido
            Form.ViewOperation = ViewOperation
            Form.ViewSeries = ViewSeries
            If Parent IsNot Nothing Then
                Form.MdiParent = Parent
                Form.Show()
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuComprobantesEmitidosClick(ByVal Parent As Form, Optional ByVal ViewSeries As String = "")
        If ValidaSeries() Then
            Dim Form As New eFacturasWinForms.xFEC540011
            Form.ViewSeries = ViewSeries
            If Parent IsNot Nothing Then
                Form.MdiParent = Parent
                Form.Show()
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    ' CFDI 3.3 and 4.0 keep series in xFEC240012 and folios in xFEC260010; older versions both in xFEC240011.
    Public Sub PerformMenuSeriesClick(ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)
        PerformSeriesForm(If(IsCFDI33o40(), CType(New eFacturasWinForms.xFEC240012, Form), New eFacturasWinForms.xFEC240011), Parent, e)
    End Sub

    Public Sub PerformMenuFoliosClick(ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)
        PerformSeriesForm(If(IsCFDI33o40(), CType(New eFacturasWinForms.xFEC260010, Form), New eFacturasWinForms.xFEC240011), Parent, e)
    End Sub

    Private Function IsCFDI33o40() As Boolean
        SetInitialParamters()
        Return gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40
    End Function

    Private Sub PerformSeriesForm(ByVal Form As Object, ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)
        If e IsNot Nothing Then
            Dim URLDoc As String = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(URLDoc) Then Form.UrlDocumentation = URLDoc
        End If
        If Parent IsNot Nothing Then
            Form.MdiParent = Parent
            Form.Show()
        Else
            Form.ShowDialog()
        End If
    End Sub

    ' The screens' grid layouts, kept as the screens dll keeps them (one file a form name).
    Public Function SaveDevexpressLayout(ByVal ParentForm As Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Return eFacturasWinForms.ModGlobal.SaveDevexpressLayout(ParentForm, gv)
    End Function

    Public Function RestoreDevexpressLayout(ByVal ParentForm As Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Return eFacturasWinForms.ModGlobal.RestoreDevexpressLayout(ParentForm, gv)
    End Function

    Public Sub PerformListadoSeries(ByVal Parent As Form)

        Dim FrmListadoSeries As New eFacturasWinForms.xFEC240310

        If Parent IsNot Nothing Then
            With FrmListadoSeries
                .MdiParent = Parent
                .Show()
            End With
        Else
            FrmListadoSeries.ShowDialog()
        End If
    End Sub

    Public Sub PerformMenuCorreoTemplateClick(ByVal Parent As Form, ByVal e As ApplicationServices.StartupEventArgs)
        Try
            Dim frm As New eFacturasWinForms.xFEC220012

            If e IsNot Nothing Then
                Dim URLDoc As String
                URLDoc = LORVAVEX.PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                If Not String.IsNullOrEmpty(URLDoc) Then
                    frm.UrlDocumentation = URLDoc
                End If
            End If

            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show("PerformMenuCorreoTemplateClick: " & ex.Message)
        End Try
    End Sub
    Public Sub PerformMenuFormatoImpresionClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFEC530011
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show("rbbtnNueva_ItemClick: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "eBOOK.DefaultBooks"

    Public Sub PerformMenuClientesClick()
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            BookId = bbal.GetId("eClient")

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de Clientes", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuClientesClick: {0}", ex.Message))
        End Try

    End Sub
    Public Sub PerformConcentradorClick()
        Try
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim isDefault As Boolean
            ' VerifyBookStruct runs before GetId, so a book it creates on first use is found by
            ' the lookup below. IsDefault is its ByRef output.
            bbal.VerifyBookStruct(CLS_ConcentradorBAL.GetBookStructure(My.Resources.AssemblyName), isDefault)
            Dim BookId As Integer
            BookId = bbal.GetId("ConcentradorCfg")
            Dim ConcentradorInfo As CLS_ConcentradorInfo
            ConcentradorInfo = New CLS_ConcentradorBAL().LoadGeneralConfiguracion()
            Dim DocNumber As Integer
            ' Positions the editor on the existing configuration record when one exists.
            If ConcentradorInfo IsNot Nothing AndAlso ConcentradorInfo.Id > 0 Then
                DocNumber = ConcentradorInfo.Id
            End If
            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        If DocNumber > 0 Then
                            .DocumentNumber = DocNumber
                        End If
                        .OnlyOneDocument = True
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de Clientes", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuClientesClick: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformMenuProveedoresClick()
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            BookId = bbal.GetId("eSupplier")

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de Proveedores", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuProveedoresClick: {0}", ex.Message))
        End Try

    End Sub

    Public Sub PerformMenuProductosClick()
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            BookId = bbal.GetId("eProduct")

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de Productos", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuProductosClick: {0}", ex.Message))
        End Try

    End Sub

    Public Sub PerformMenuEntregaSucursalClick()
        Try
            Dim BookId As Integer
            Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            BookId = bbal.GetId("efact_DeliveryInfo")

            If BookId > 0 Then
                Using EBTools As New WinForms.eBook.xEBC110014()
                    With EBTools
                        .BookId = BookId
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de información de entrega.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuEntregaSucursalClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformMenuAddendasCfgClick(ByVal Parent As Form)
        Try

            Dim frm As New eFacturasWinForms.xFEC700010
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "eBOOK.Facturak"
    Public Sub PerformMenuInterfaseCfgClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFEC640110
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuInterfaseCfgClick: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformMenuGeneralConfigClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFEC670011
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformMenuGeneralRECIBONETConfigClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFEC670011
            frm.IsRecibonet = True
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformMenuRestriccionesClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFER130010
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuRestriccionesClick: {0}", ex.Message))
        End Try
    End Sub


    Public Sub PerformAddendaConfigClick(ByVal Parent As Form)
        Try

            Dim frm As New eFacturasWinForms.xFEC700010
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformDownloadCertificates()

        ' Nothing runs unless the user answers Yes.
        If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim msp As New DevExpress.XtraSplashScreen.SplashScreenManager
            ' The wait form stays up while the download blocks this thread. ShowForm and CloseForm
            ' are static calls.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(GetType(WinForms.WaitForm1))
            ' A False result shows no message.
            If New CLS_CertificadoBAL().DownloadCertificatesFromSAT Then
                MessageBox.Show("Se registraron los certificados correctamente.")
            End If
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
        End If

    End Sub

    Public Sub PerformEnvioConcentradorClick(ByVal Parent As Form)
        Try

            Dim frm As New xFEC510011
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformEnvioConcentradorClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformEnvioConcentradorDineroElectronicoClick(ByVal Parent As Form)

    End Sub

    Public Sub PerformFacturasDeCreditos()
        Try
            Dim f As New eFacturasWinForms.Forms.xFEC500610
            f.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformFacturasDeCreditos: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformMenuInterfaseBetaConfigClick(ByVal Parent As Form)
        Try
            Dim frm As New eFacturasWinForms.xFEC680110
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuInterfaseBetaConfigClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Ejecuta la ventana de Captura de Preventas.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PerformMenuNuevaOperacionClick(Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "") As DialogResult


        Try

            Dim IdPrefactura As Double = 0
            Dim ObjSerie As CLS_SerieInfo

            Using FrmCaptura As New eFacturasWinForms.FC210010()

                With FrmCaptura
                    .ViewSeries = ViewSeries
                    .ViewOperation = ViewOperation
                    .ShowDialog()

                    If .DialogResult = DialogResult.OK Then
                        If .OperationBook > 0 Then

                            ' The serie comes from the combo's SelectedValue. If GetSerie returns
                            ' Nothing, the next line throws and ends in the Catch below.
                            ObjSerie = (New CLS_SerieBAL).GetSerie(FrmCaptura.cboSerie.SelectedValue)

                            ' Only sale-note series go through xFEC590010. For any other type
                            ' IdPrefactura stays 0 and the operation book does not open.
                            If (New CLS_TipoComprobanteBAL).GetTipoComprobante(ObjSerie.OperationType).TipoOperacion = TipoOperacion.Notas_de_Venta Then
                                Using Ventana As New eFacturasWinForms.xFEC590010
                                    Ventana.OperationId = 0
                                    Ventana.SerieInfo = ObjSerie
                                    Ventana.ShowDialog()
                                    IdPrefactura = Ventana.IdPrefactura
                                End Using
                            End If

                            If IdPrefactura > 0 Then
                                Using FrmBook As New WinForms.eBook.xEBC110014()
                                    FrmBook.BookId = .OperationBook
                                    FrmBook.OnlyOneDocument = True
                                    ' The id comes back as Double. CInt rounds half to even and
                                    ' throws OverflowException above Int32.MaxValue.
                                    FrmBook.DocumentNumber = CInt(IdPrefactura)
                                    Return FrmBook.ShowDialog()
                                End Using
                            End If

                        End If
                    End If

                End With

            End Using
        Catch ex As Exception
            Console.WriteLine(String.Format("ModGlobal.PerformNewOperation: {0}", ex.Message))
        End Try
        ' Nothing converts to DialogResult.None (0). Callers get None whenever the book editor was
        ' not reached, and also after an exception, which is only written to the console.
        Return Nothing
    End Function

    Public Sub PerformMenuEditarOperacionClick()
    End Sub


#End Region


    Public Sub PerformMenuPendientesEnvioClick(ByVal Parent As Form)
        If (ValidaSeries()) Then

            Dim Form As New xFEC510010()
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Abre La pantalla de Facturas Por Enviar
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub PerformMenuPendientesPorEnviarClick(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        If (ValidaSeries()) Then

            Dim Form As New xFEC510010()

            'Validamos si el MDIFrom esta presente
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .Show()
                End With
            Else
                Form.ViewOperation = ViewOperation
                Form.ViewSeries = ViewSeries
                Form.ShowDialog()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Abre La pantalla de Recibos Por Enviar
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub PerformMenuRecibosPorEnviarClick(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        If (ValidaSeries()) Then

            Dim Form As New xFEC510010()

            'Validamos si el MDIFrom esta presente.
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .IsRecibonet = True
                    .Show()
                End With
            Else
                Form.ViewOperation = ViewOperation
                Form.ViewSeries = ViewSeries
                Form.IsRecibonet = True
                Form.ShowDialog()
            End If
        End If


    End Sub
    Public Sub PerformResignCFDsClick(ByVal Parent As Form)
        Dim Form As New xFEC660010()
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformUpdateCertificatesAndFolios()
        Try
            ' Folios are downloaded only after the certificate download reports True.
            If (New CLS_CertificadoBAL).DownloadCertificatesFromSAT() Then
                Call (New BusinessLayer.CLS_SerieBAL).DownloadFoliosFromSAT()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformUpdateCertificatesAndFolios: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Returns 1 when the preview was shown and 0 on any exception. The exception message itself is
    ''' neither shown nor returned.
    ''' </summary>
    Public Function PerformShowPreviewDocument(ByVal NumDoc As Integer, ByVal BookId As Integer, ByVal Serie As String) As Integer
        Try
            Dim obal As BusinessLayer.CLS_ComprobanteBAL
            Dim CFD As CLS_ComprobanteInfo
            obal = New BusinessLayer.CLS_ComprobanteBAL()

            ' The new object is only a key. Id, book and serie select the document, and
            ' GetComprobante returns the loaded one.
            CFD = New CLS_ComprobanteInfo()
            CFD.Id = NumDoc
            CFD.ComprobanteBookId = BookId
            CFD.FolioSeries = Serie

            CFD = obal.GetComprobante(CFD)

            Satelites.Facturak.eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(CFD, 0)
            Return 1

        Catch ex As Exception
            Return 0
        End Try


    End Function

    Public Function PerformShowPreviewEnvioDocument(ByVal NumDoc As Integer, ByVal BookId As Integer, ByVal Serie As String) As Integer
        Try


            Dim obal As New BusinessLayer.CLS_ComprobanteBAL
            Dim CFD As New CLS_ComprobanteInfo

            CFD.Id = NumDoc
            CFD.ComprobanteBookId = BookId
            CFD.FolioSeries = Serie

            ' A failure while loading the document returns 0. After that, mail and preview
            ' failures are each ignored, so 1 comes back even if neither step succeeded.
            CFD = obal.GetComprobante(CFD)
            Try
                Dim PrintRule As CLS_PrintTemplateInfo
                ' The print rule is resolved for this document before sending, and SendByMail
                ' receives it with the document.
                PrintRule = obal.GetComprobantePrintRule(CFD)
                obal.SendByMail(CFD, PrintRule)
            Catch ex As Exception

            End Try

            Try
                Satelites.Facturak.eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(CFD, 0)
            Catch ex As Exception

            End Try

            Return 1
        Catch ex As Exception
            Return 0
        End Try

    End Function
    Public Sub PerformAddendaConfigurationClick(ByVal Parent As Form)

        Dim Form As New eFacturasWinForms.xFEC700010()
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub
    Public Sub PerformMenuCFDIsEmitidosClick(ByVal Parent As Form)
        If ValidaSeries() Then


            Dim Form As New eFacturasWinForms.xFEC580010()
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuComprobantesEmitidosByClientClick(ByVal Parent As Form, ByVal RFCClient As String)
        If ValidaSeries() Then


            Dim Form As New eFacturasWinForms.xFEC570010()

            If Not String.IsNullOrEmpty(RFCClient) Then
                Form.RFCClient = RFCClient
            End If

            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuProdByClientClick(ByVal Parent As Form, ByVal RFCClient As String)
        If ValidaSeries() Then

            Dim Form As New eFacturasWinForms.xFEC570010()
            If Not String.IsNullOrEmpty(RFCClient) Then
                Form.RFCClient = RFCClient
            End If
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub


    Public Sub PerformMenu_ComprobantesEmitidosByFolioNumberClick(ByVal FolioNumber As Integer, ByVal Serie As String)
        Try
            Dim Book As CLS_BookInfo

            ' The book check comes before the series check, so a missing book gives only its own
            ' message.
            Book = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()).GetBook("eFact_Folios")
            If Book Is Nothing Then
                MessageBox.Show("No tiene configurado @Facturak.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If Not ValidaSeries() Then Return

            Dim cbal As New BusinessLayer.CLS_ComprobanteBAL
            Dim dat As DataTable

            dat = cbal.GetComprobantesEmitidos_ByFolioNumber(FolioNumber)

            If dat IsNot Nothing AndAlso dat.Rows.Count > 0 Then
                Dim row As DataRow = Nothing
                ' An empty Serie takes the first row returned for that folio number. When several
                ' series share the number, the query's row order decides which one is previewed.
                If Serie = "" Then
                    row = dat.Rows(0)
                Else
                    ' Only the first row with the matching FolioSeries is previewed.
                    Dim rows As DataRow() = dat.Select("FolioSeries='" & Serie & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows.First
                    End If

                End If

                If row IsNot Nothing Then
                    Dim oInvoices As New eFacturasWinForms.CLS_Invoices
                    oInvoices.PrintPreview(row)
                Else
                    MessageBox.Show(String.Format("No se localizó la Factura para Visualizar: Serie={0} Folio={1}", Serie, FolioNumber), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else


                MessageBox.Show(String.Format("No se localizó la Factura #: {0}", FolioNumber), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Abre la pantalla de Recibos Cancelados
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub PerformMenuRecibosCanceladosClick(ByVal Parent As Form)
        If ValidaSeries() Then
            ' IsReciboNET is set in the initializer, before the form is attached or shown.
            Dim Form As New xFEC550010 With {.IsReciboNET = True}
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuComprobantesCanceladosClick(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        If ValidaSeries() Then

            Dim Form As New eFacturasWinForms.xFEC550010


            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .Show()
                End With
            Else
                Form.ViewOperation = ViewOperation
                Form.ViewSeries = ViewSeries
                Form.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuFacturasRecibidasClick(ByVal Parent As Form)
    End Sub

    Public Sub PerformMenuArchicoSatClick(ByVal Parent As Form)
        If (ValidaSeries()) Then

            VerificaVersion3()
            Dim Form As New eFacturasWinForms.xFEC560010()
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                Form.ShowDialog()
            End If
        End If
    End Sub
    Public Sub PerformWelvoNiaClick(ByVal Parent As Form)
        Dim Form As New xFEC600010
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub
    Public Sub PerformFoliosActivationFileClick(ByVal Parent As Form)
        Dim Form As New xFEC400010
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformImportCfd(ByVal Parent As Form)
        Dim Form As New PROCNASA.Forms.Generic.xFrmSimpleComboSelector
        Form.Text = "eFacturas"
        Form.InstructionsLabelControl.Text = "Seleccione bajo que esquema desea realizar la importación de documentos."
        Form.LabelControl.Text = "Dirección:"
        Form.ComboBoxEdit.Properties.Items.Add(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
        Form.ComboBoxEdit.Properties.Items.Add(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)
        If Form.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Form.ComboBoxEdit.SelectedIndex >= 0 Then
                ' The selected index, 0 or 1, is passed as the direction by its numeric value. The
                ' order of the two Add calls above and the numbering of eCFDDirection must agree.
                PerformImportCfd(Parent, Form.ComboBoxEdit.SelectedIndex, False)
            End If
        End If
        Form = Nothing
    End Sub
    Public Sub PerformImportCfd(ByVal Parent As Form, ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, Optional ByVal AutoProcess As Boolean = False)

        Dim Form As New eFacturasWinForms.xFEC610014
        Form.CFDDirection = CFDDirection
        ' The direction comes from the caller, and the combo is made read-only so it cannot be
        ' changed on the form.
        Form.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        Form.RibbonPageGeneral.Category.Color = Color.Red

        If Parent IsNot Nothing Then

            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformImportCfd2(ByVal Parent As Form, ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, Optional ByVal AutoProcess As Boolean = False, Optional ByVal Sucursal As Integer = 1)

        Dim Form As New eFacturasWinForms.xFEC610015
        Form.CFDDirection = CFDDirection
        Form.AutoProcess = AutoProcess
        ' Sucursal is 1 when the caller gives none.
        Form.Sucursal = Sucursal
        Form.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        Form.RibbonPageGeneral.Category.Color = Color.Red


        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub
    Public Sub PerformImportCfdII(ByVal Parent As Form, ByVal AutoProcess As String)

        Dim Form As New eFacturasWinForms.xCUS010010
        ' Only the exact text "1" turns AutoProcess on. "0", "true", an empty string or Nothing
        ' leave it off.
        Form.AutoProcess = IIf(AutoProcess = "1", True, False)
        If Form.AutoProcess Then
            Form.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        End If
        If Form.AutoProcess Then
            Form.RibbonPageGeneral.Category.Color = Color.Red
        End If


        ' Direction is always Recibidos here, whatever AutoProcess is.
        Form.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas

        If Parent IsNot Nothing Then

            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub


    Public Sub PerformReceiveCFDsClick(ByVal Parent As Form, Optional ByVal ActivarFTP As Boolean = False, Optional ByVal path As String = "")
        Dim Form As New eFacturasWinForms.xFEC610014
        ' Always auto-processes received documents. An empty path is passed through as given.
        Form.AutoProcess = True
        Form.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
        Form.Path = path
        Form.ActivarFTP = ActivarFTP
        If Parent IsNot Nothing Then


            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If

    End Sub

    Public Sub PerformPrefacturasFijas(ByVal Parent As Form)
        Dim objSBAL As New BusinessLayer.CLS_SerieBAL
        Dim objSeries As List(Of CLS_SerieInfo)
        objSeries = objSBAL.GetSeries

        ' At least one serie must exist; otherwise only the message is shown.
        If Not objSeries Is Nothing AndAlso objSeries.Count > 0 Then
            Dim frm As New eFacturasWinForms.Forms.xFEC840011
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Else
            MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
        End If
    End Sub

    Public Sub PerformPrefacturasFijasLorvavex(ByVal Parent As Form, Optional ByVal RFC As String = "", Optional ByVal FolioPedido As String = "")
        Dim objSBAL As New BusinessLayer.CLS_SerieBAL
        Dim objSeries As List(Of CLS_SerieInfo)
        objSeries = objSBAL.GetSeries

        If Not objSeries Is Nothing AndAlso objSeries.Count > 0 Then
            Dim frm As New eFacturasWinForms.Forms.xFEC840111
            If Not String.IsNullOrEmpty(RFC) Then
                frm.RFC = RFC
            End If
            If Not String.IsNullOrEmpty(FolioPedido) Then
                ' Non-numeric FolioPedido makes Convert.ToInt32 throw FormatException. There is no
                ' Try here, so it reaches the caller.
                frm.FolioPedido = Convert.ToInt32(FolioPedido)
            End If

            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Else
            MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
        End If
    End Sub
    Public Sub PerformImportacionPrefacturas(ByVal Parent As Form)
        Dim Form As New xFEC640013
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformReglasDeImpresionClick(ByVal Parent As Form)

        Dim Form As New eFacturasWinForms.xFEC710010

        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformReordenarReglasDeImpresionClick(ByVal Parent As Form)

        Dim Form As New eFacturasWinForms.xFEC101010

        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If

    End Sub

    Public Sub PerformFormatosDeImpresion(ByVal Parent As Form)

        Dim Form As New xFEC710011

        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If


    End Sub

    Public Sub PerformSendCFD2Customer(ByVal Parent As Form)

        Try
            Dim frm As New eFacturasWinForms.xFEP110010
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSendCFD2Customer: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Abre el Catalogo de Facturas Recibidas enviadas por los Proveedores
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub PerformMenuProcesoFacturasRecibidas(ByVal Parent As Form)
        Dim frm As New xFEC720010()
        If Parent IsNot Nothing Then
            With frm
                .MdiParent = Parent
                .Show()
            End With
        Else
            frm.ShowDialog()
        End If
    End Sub

    Public Sub PerformDetailTaxConfiguration(ByVal Parent As Form)
        Try
            Dim tbSeries As DataTable = (New BusinessLayer.CLS_SerieBAL).GetSeriesTable()
            Dim tbTiposComprobante As DataTable = (New CLS_TipoComprobanteBAL).GetTiposComprobanteTable()
            ' When the selection is Nothing or has no rows, nothing runs and no message is shown.
            Dim tbSeriesSelected As DataTable = CLS_Series.SelectOneOrMoreSeries(tbSeries, tbTiposComprobante)

            If Not tbSeriesSelected Is Nothing AndAlso tbSeriesSelected.Rows.Count > 0 Then

                Dim BookId As Integer
                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
                Dim IsDefault As Boolean

                For Each rw As DataRow In tbSeriesSelected.Rows
                    ' BookId comes from the selected row as Object and is converted implicitly.
                    ' Each book gets its own detail-tax structure verified.
                    BookId = rw("BookId")
                    BookStruct = (New CLS_OperacionBAL).GetConfigurationIvaEnDetalle(BookId)
                    Call (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                Next

                ' Shown once after every selected book has been verified. An exception in any book
                ' stops the remaining ones.
                MessageBox.Show("Proceso terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSendCFD2Customer: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Each addenda method below has the same shape: confirm, build the structure, verify it,
    ''' report. A No answer only shows the abort message.
    ''' </summary>
    Public Sub PerformDalvolioAddendaConfiguration(ByVal Parent As Form)
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de dalvolio?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                ' The structure is built by the addenda's own BAL for this assembly's name.
                ' VerifyBookStruct creates or aligns the book, and IsDefault is its ByRef output,
                ' not read afterwards.
                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaDalvolioBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de dalvolio creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué abortado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformDalvolioAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub


    Public Sub PerformWalmartAddendaConfiguration(ByVal Parent As Form)
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de walmart?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaWalmartBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de walmart creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué abortado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformWalmartAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformOxxoAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Oxxo?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaOxxoBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Oxxo creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformOxxoAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformComexAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Comex?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaComexBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Comex creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformComexAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformVolkswagenAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Volkswagen?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaVolkswagenBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Volkswagen creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformVolkswagenAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub


    Public Sub PerformSuperNetoAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Superneto?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaSupernetoBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)

                MessageBox.Show("Book addenda de Comercios Superneto creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSuperNetoAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformArcelorMittalAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de ArcelorMittal?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaArcelorMittalBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda Arcelor Mittal creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformArcelorMittalAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformQualitasAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Qualitas?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaQualitasBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Qualitas creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformQualitasAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformLiverpoolAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Liverpool?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaLiverpoolBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Liverpool creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformLiverpoolAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformAHMSAAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de AHMSA?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaAHMSABAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Altos Hornos de México creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformAHMSAAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformWellarioAddendaConfiguration()
        Try
            If MessageBox.Show("¿Crear/verificar el book para generar la addenda de Wellario?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                Dim BookStruct As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = BusinessLayer.Addendas.CLS_AddendaWellarioBAL.GetBookStructure(My.Resources.AssemblyName)
                Dim IsDefault As Boolean = False
                Call (New CLS_Book).VerifyBookStruct(BookStruct, IsDefault)
                MessageBox.Show("Book addenda de Wellario creado/verificado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Proceso fué cancelado.")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformWellarioAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformAddendaConfiguration(ByVal ParentForm As Form)
        Try
            Using Frm As New PROCNASA.Forms.Generic.xFrmSimpleComboSelector()
                Frm.InstructionsLabelControl.Text = "Seleccione la addenda que quiere configurar o verificar"
                Frm.LabelControl.Text = "Addenda"
                Frm.IsMandatory = True

                Dim AddendaNames() As String = [Enum].GetNames(GetType(CLS_AddendaInfo.eAddenda))
                If Not AddendaNames Is Nothing AndAlso AddendaNames.Length > 0 Then
                    For Each addName As String In AddendaNames
                        Frm.ComboBoxEdit.Properties.Items.Add(addName)
                    Next

                    ' Preselects the first name so the mandatory combo never starts empty.
                    Frm.ComboBoxEdit.SelectedIndex = 0
                    If Frm.ShowDialog = DialogResult.OK Then
                        ' Enum.GetNames lists the names ordered by value, and the chosen index is
                        ' cast straight back to eAddenda. The pick lands on the name shown only
                        ' while the enum values run 0, 1, 2 and so on without gaps.
                        Dim AddendaSelected As CLS_AddendaInfo.eAddenda = CType(Frm.ComboBoxEdit.SelectedIndex, CLS_AddendaInfo.eAddenda)
                        Select Case AddendaSelected
                            ' These three members share one book configuration.
                            Case CLS_AddendaInfo.eAddenda.DalvolioReverse, CLS_AddendaInfo.eAddenda.DalvolioConsolidado, CLS_AddendaInfo.eAddenda.DalvolioPieDeCamion
                                Call PerformDalvolioAddendaConfiguration(ParentForm)
                            Case CLS_AddendaInfo.eAddenda.Walmart
                                Call PerformWalmartAddendaConfiguration(ParentForm)
                            Case CLS_AddendaInfo.eAddenda.Oxxo
                                Call PerformOxxoAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Comex
                                Call PerformComexAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Volkswagen
                                Call PerformVolkswagenAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Superneto
                                Call PerformSuperNetoAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Qualitas
                                Call PerformQualitasAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.ArcelorMittal
                                Call PerformArcelorMittalAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Wellario
                                Call PerformWellarioAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.Liverpool
                                Call PerformLiverpoolAddendaConfiguration()
                            Case CLS_AddendaInfo.eAddenda.AHMSA
                                Call PerformAHMSAAddendaConfiguration()
                            Case Else
                                MessageBox.Show("")
                        End Select

                    End If
                End If

            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformAddendaConfiguration: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformRe_TimbrarPago(ByVal Parent As Form)

        Dim Form As New eFacturasWinForms.xFEC1000110
        If Parent IsNot Nothing Then
            With Form
                .MdiParent = Parent
                .Show()
            End With
        Else
            Form.ShowDialog()
        End If
    End Sub

#Region "HELP"

    ''' <summary>
    ''' Execute Unique Form Instance
    ''' </summary>
    ''' <param name="frm">Form to Execute</param>
    ''' <remarks></remarks>
    Public Sub ExecuteUniqueForm(ByVal frm As Form)
        Try
            Dim proc As Process = Process.GetCurrentProcess()


            ' Project code, process name and form name together, so the same form can run once per
            ' project and executable.
            Dim MutexName As String = String.Format("{0}:{1}:{2}", PROCNASA.GLOBAL.CONFIG.ProjectCode, proc.ProcessName, frm.Name)
            Dim createdNew As Boolean = True

            ' With initiallyOwned True, the thread owns the mutex only when createdNew comes back
            ' True. Otherwise another holder exists and only the message is shown. A name without
            ' a "Global\" prefix is scoped to the current session.
            Using mut As New Mutex(True, MutexName, createdNew)
                If createdNew Then
                    ' Application.Run blocks until frm closes, so the mutex is held for the form's
                    ' lifetime. It also starts a message loop, so calling it on a thread that
                    ' already runs one throws InvalidOperationException.
                    Application.Run(frm)
                Else
                    MessageBox.Show(String.Format("El formulario <{0}> - ""{1}"" ya se encuentra en ejecución.", frm.Name, frm.Text), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("ExecuteUniqueForm: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Sub PerformHELP()
        Dim xFecHelp As New xFEC740010
        xFecHelp.ShowDialog()
        If xFecHelp.DialogResult = DialogResult.OK Then
            ' Functions are matched as literal strings, including the text
            ' "PerformResignCFDsClick(Nothing)". A value from xFEC740010 that matches no case does
            ' nothing, so a rename on either side must be made on both.
            Select Case xFecHelp.SelectedFunction
                Case "ExecuteFacturakChk"
                    ExecuteFacturakChk()
                Case "PerformResignCFDsClick(Nothing)"
                    PerformResignCFDsClick(Nothing)
                Case "RestartFacturakProject"
                    RestartFacturakProject()
                Case "CleanQRCodes"
                    CleanQRCodes()

            End Select


        End If
    End Sub
#End Region


#Region "FUNCIONES DE TRABAJO"

    Private Function GetDemoRow(ByVal Table As DataTable) As DataRow
        Dim NewRow As DataRow = Nothing
        If Table IsNot Nothing Then
            ' For example, a table with 4 rows gives 5 to every Integer and Decimal column.
            Dim val As Integer = Table.Rows.Count + 1
            ' NewRow only builds the row; it is not added to Table. Columns of any type not listed
            ' below stay DBNull.
            NewRow = Table.NewRow
            For Each col As DataColumn In Table.Columns
                If col.ColumnName = "FolioNumber" Then
                    MessageBox.Show("Folio")
                End If
                If col.DataType Is GetType(String) Then

                    ' String columns get their own column name as text.
                    NewRow(col.ColumnName) = col.ColumnName
                ElseIf col.DataType Is GetType(Integer) Then
                    NewRow(col.ColumnName) = val
                ElseIf col.DataType Is GetType(Decimal) Then
                    NewRow(col.ColumnName) = val
                ElseIf col.DataType Is GetType(Boolean) Then
                    NewRow(col.ColumnName) = False
                ElseIf col.DataType Is GetType(Date) Then
                    NewRow(col.ColumnName) = Date.Now
                End If

            Next

        End If
        Return NewRow
    End Function

    Private Sub SerieliazarCompania(ByVal CompaniaInfo As CLS_CompaniaInfo)
        Dim textWriter As New StringWriter()
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(CLS_CompaniaInfo))
        serializer.Serialize(textWriter, CompaniaInfo)
    End Sub

    ''' <summary>
    ''' @:VerificarVigenciaDeCertificado
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaCertificado(InvoiceDate As Date) As Boolean
        Try
            Dim CertBal As New CLS_CertificadoBAL()
            ' The active certificate is looked up for InvoiceDate, so the caller decides which
            ' date selects the certificate.
            Dim CertInfo As CLS_CertificadoInfo = CertBal.GetCertificadoActivo(InvoiceDate)
            If CertInfo IsNot Nothing Then
                ' Expiry is compared with today's date, not with InvoiceDate, and only the date
                ' part counts. A certificate whose ValidTo is today still passes.
                If CertInfo.ValidTo.Date >= Now.Date Then
                    ' DateDiff by month counts calendar-month boundaries crossed, not elapsed
                    ' time. Today 31 Jan with ValidTo 1 Mar gives 2 and warns. Today 1 Jan with
                    ' ValidTo 31 Mar also gives 2, although that is about three months away.
                    If DateDiff(DateInterval.Month, Now.Date, CertInfo.ValidTo) <= 2 Then
                        MessageBox.Show("Le quedan menos de 2 meses de vigencia a su certificado. Considere solicitar y configurar un nuevo certificado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return True
                    Else
                        Return True
                    End If
                Else
                    MessageBox.Show("Su certificado ha expirado. Favor de configurar nuevo certficado.", "Importnate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            Else
                MessageBox.Show("No cuenta con ningun certificado activo. Favor de configurar certficado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

        Catch ex As Exception
            ' After an exception the function ends without Return, so it yields the default False
            ' and the caller treats the certificate as unusable.
            MessageBox.Show(ex.Message & "")
        End Try
    End Function

    Private Function ValidaSeries() As Boolean
        Try
            Dim sbal As New BusinessLayer.CLS_SerieBAL
            ' True only with at least one serie. Otherwise the message is shown and the function
            ' ends without Return, yielding False. An exception also yields False, after its own
            ' message.
            Dim series As List(Of CLS_SerieInfo) = sbal.GetSeries

            If series IsNot Nothing AndAlso series.Count > 0 Then
                Return True
            End If
            MessageBox.Show("No cuenta con SERIE/FOLIOS configurados. Configure nueva serie y folios.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Function

    Private Function VerificaVersion3() As Boolean
        Try
            Dim sbal As New BusinessLayer.CLS_GeneralConfigBAL
            Dim ginfo As CLS_GeneralConfigInfo = sbal.LoadGeneralConfiguracion()

            ' Returns False only for version 3.3, after telling the user. A missing configuration
            ' returns True, and an exception yields the default False.
            If Not ginfo Is Nothing AndAlso ginfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                MessageBox.Show("Esta opción no puede ser utilizada para CFDIs", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidaVersion3: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Each book is created when missing and otherwise has its fields checked. InteractiveMode only
    ''' controls the success message; errors are always shown in a message box.
    ''' </summary>
    Public Sub ValidateDataBase(ByVal InteractiveMode As Boolean)
        Try
            Dim TipoBal As New CLS_TipoComprobanteBAL
            If Not TipoBal.CheckIfBookExists() Then
                Call TipoBal.CreateBook()

            Else
                Call TipoBal.CheckFields()
            End If
            Dim templatebal As New CLS_MailTemplateBAL
            If Not templatebal.CheckIfBookExists() Then
                Call templatebal.CreateBook()
            Else
                Call templatebal.CheckFields()
            End If

            Dim cbal As New BusinessLayer.CLS_ComprobanteBAL
            cbal.VerifyComprobanteBook()

            Dim CertBal As New CLS_CertificadoBAL
            If Not CertBal.CheckIfBookExists() Then
                Call CertBal.CreateBook()
            Else
                Call CertBal.CheckFields()
            End If
            Dim OperBAL As New CLS_OperacionBAL
            If Not OperBAL.CheckIfBookExists() Then
                Call OperBAL.CreateOperacionBook()
            Else
                Call OperBAL.CheckFields()
                ' Field changes on the operation book run only when the book already existed.
                Call OperBAL.AlterTableFieldsOperacion()
            End If

            If InteractiveMode Then
                MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' The first failing step stops the remaining ones; steps already completed stay as
            ' they are.
            MessageBox.Show(String.Format("ValidateDataBase: {0}", ex.Message))
        End Try
    End Sub

    Public Sub ExecuteNotaRemision()
    End Sub

    Public Sub ExecuteFacturakChk()

        Dim frm As WinForms.xFrmProgress = Nothing

        Try
            Dim result As DialogResult = _
            MessageBox.Show("Con este proceso verificará la estructura de las tablas que usa facturak. El proceso puede tardar un par de minutos. ¿Confirma que desea ejecutar el proceso de verificación de tablas de Facturak?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                Dim afrk As New BusinessLayer.AssemblyStructures.CLS_eFacturacion
                ' The progress form is built on the checker's ProgressTable before the run and
                ' shown non-modally. Finally disposes it even on error.
                frm = New WinForms.xFrmProgress(afrk.ProgressTable)
                frm.Show()
                afrk.ExecuteAssemblyBookStructure()

                frm.Hide()
                MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("ExecuteFacturakChk: {0}", ex.Message))
        Finally
            If Not frm Is Nothing Then
                frm.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Utilizado para hacer funcionar la notificacion de avance en el procesoAlpha/facturak
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChkAuto()
        Try
            ' The one-argument constructor treats Server as the pipe name, on the local machine.
            namedPipeClientStream = New NamedPipeClientStream(Server)

            Dim afrk As New CLS_eFacturacion
            ' Connect with no timeout waits until the server end of the pipe exists. The progress
            ' handler is attached only after that, so no progress message is written to an
            ' unconnected pipe.
            namedPipeClientStream.Connect()
            AddHandler afrk.ProgressPercent, AddressOf ProgressPerce
            afrk.ExecuteAssemblyBookStructure()
        Catch ex As Exception
            ' Errors are reported over the pipe with the "[ERROR]:" tag instead of in a message
            ' box.
            SendMessage(String.Format("[ERROR]:{0}", ex.Message))
        End Try
    End Sub


    Private Sub ProgressPerce(ByVal porcentaje As Integer)
        SendMessage("[PROGRESS]" & porcentaje.ToString)
    End Sub

    Private Sub SendMessage(ByVal Message As String)
        ' ASCII encoding turns every non-ASCII character into "?". An accented text such as
        ' "conexión" reaches the pipe as "conexi?n".
        Dim utf As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim messageBytes() As Byte = utf.GetBytes(Message)
        ' Messages go out as raw bytes with no length prefix or terminator. One read on the other
        ' side can hold several messages, e.g. "[PROGRESS]10[PROGRESS]20", and the reader has to
        ' split them on the tags.
        namedPipeClientStream.Write(messageBytes, 0, messageBytes.Length)

    End Sub

    Public Sub ExecuteValidaNETChk()

    End Sub

    Public Sub DescargarCatalogosCfdi33(ByVal form As Form)
        Try
            Dim bal As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster
            bal.DescargarCatalogosCfdi33(form)

        Catch ex As Exception
            MessageBox.Show(String.Format("DescargarCatalogosCfdi33: {0}", ex.Message))
        End Try
    End Sub

    Public Function LoadEmbeddedFileResource(ByVal ResourceName As String) As Byte()
        Dim buffer As Byte() = Nothing
        Try
            buffer = CLS_FileAccess.GetStreamAsByteArray(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceName))
        Catch ex As Exception
            ' ResourceName must be the full manifest resource name. Any failure is rethrown as a
            ' plain Exception with the method name prefixed; the original exception is not
            ' attached.
            Dim msg As String = String.Format("Mod_General.LoadEmbeddedFileResource: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return buffer
    End Function

    ''' <summary>
    ''' Returns the editor's result only when four conditions hold: both dialogs end in OK, the
    ''' operation book is above 0, and the operation id is above 0. Every other path, errors
    ''' included, ends without Return and yields DialogResult.None.
    ''' </summary>
    Public Function PerformOpenLantaRelImportForm(ByVal ParentForm As Object) As DialogResult
        Try

            Dim OperBAL As New BusinessLayer.CLS_OperacionBAL
            Dim SerieDAO As New DataLayer.CLS_SerieDAO

            Using Form As New eFacturasWinForms.FC210010()
                With Form
                    .ShowDialog()
                    If .DialogResult = DialogResult.OK Then
                        If .OperationBook > 0 Then

                            Using FormP As New eFacturasWinForms.xFEC130110
                                FormP.Serie = Form.Serie
                                If FormP.ShowDialog() = DialogResult.OK Then
                                    If FormP.OperationId > 0 Then
                                        Using FBook As New WinForms.eBook.xEBC110014
                                            FBook.BookId = Form.OperationBook
                                            FBook.OnlyOneDocument = True
                                            FBook.DocumentNumber = FormP.OperationId
                                            Return FBook.ShowDialog
                                        End Using
                                    End If
                                End If

                            End Using

                        End If
                    End If

                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformOpenLantaRelImportForm: {0}", ex.Message))
        End Try
    End Function

    Public Sub RestartFacturakProject()
        Try
            Dim result As DialogResult = _
            MessageBox.Show(String.Format("CON ESTE PROCESO SUS PREFACTURAS Y FACTURAS EMITIDAS SE ELIMINAN; ADEMÁS SUS FOLIOS COMIENZAN DESDE 1. ¿DESEA CONTINUAR CON EL PROCESO DE REINICIO? {0}{0}ADVERTENCIA: LAS FACTURAS SE ELIMINARÁN POR COMPLETO Y NO PODRÁN RECUPERARSE.", VbCrLf), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            ' RestartSeries runs only after two separate Yes answers. Per the warning, emitted
            ' invoices and pre-invoices are deleted and folios restart at 1.
            If result = DialogResult.Yes Then
                Dim result2 As DialogResult = _
                    MessageBox.Show(String.Format("ADVERTENCIA: LAS FACTURAS SE ELIMINARÁN POR COMPLETO Y NO PODRÁN RECUPERARSE.", VbCrLf), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If result2 = DialogResult.Yes Then
                    Call (New CLS_SerieBAL).RestartSeries()
                    MessageBox.Show("Proyecto de Facturación Electrónica Reiniciado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("RestartFacturakProject: {0}", ex.Message))
        End Try

    End Sub

    Public Sub InsertaNotaComoComprobante(ByVal Num_Doc As Integer)
        Try
            Dim result As DialogResult = _
           MessageBox.Show(String.Format("CON ESTE PROCESO SU PREFACTURA PASA A SER FACTURA EMITIDA SIN TIMBRAR. ¿DESEA CONTINUAR?", VbCrLf), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If result = DialogResult.Yes Then
                Dim bal As New BusinessLayer.CLS_ComprobanteBAL
                Dim dal As New CLS_ComprobanteDAO
                Dim tbNotaVenta As New DataTable
                Dim rowComprobante As New CLS_ComprobanteInfo

                ' Num_Doc is an Integer, so the filter text holds only digits.
                tbNotaVenta = bal.GetNotaVenta("NUM_DOC=" & Num_Doc)

                If tbNotaVenta IsNot Nothing AndAlso tbNotaVenta.Rows.Count > 0 Then
                    ' Values are assigned as text and converted to the property types under the
                    ' current culture, which needs Option Strict Off. FolioNumber takes the sale
                    ' note's own num_doc, and the series is fixed to "NV".
                    rowComprobante.InvoiceDate = tbNotaVenta.Rows(0).Item("FECHAVENTA").ToString
                    rowComprobante.ReceptorRfc = tbNotaVenta.Rows(0).Item("RFC").ToString
                    rowComprobante.ReceptorName = tbNotaVenta.Rows(0).Item("RAZONSOCIAL").ToString
                    rowComprobante.SubTotal = tbNotaVenta.Rows(0).Item("SUBTOTAL").ToString
                    rowComprobante.Descuento = tbNotaVenta.Rows(0).Item("DESCUENTO").ToString
                    rowComprobante.Total = tbNotaVenta.Rows(0).Item("TOTAL").ToString
                    rowComprobante.FolioSeries = "NV"
                    rowComprobante.FolioNumber = tbNotaVenta.Rows(0).Item("num_doc").ToString

                    bal.Save(rowComprobante, Date.MinValue)

                End If

                MessageBox.Show("Operación Exitosa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("RestartFacturakProject: {0}", ex.Message))
        End Try

    End Sub

    Public Sub VERPDFYEXPORTARFACTURA(ByVal UUID As String, Optional ByRef Print As Boolean = True, Optional ByRef Send As Boolean = True)
        Dim cbal As New BusinessLayer.CLS_ComprobanteBAL
        Dim row As New CLS_ComprobanteInfo
        Try
            row = cbal.GetComprobante(UUID)
            ' Any exception is swallowed, so the caller gets no sign of failure. Print and Send
            ' are ByRef and passed on as they are.
            cbal.PrintAndSendByMail(row, Print, Send)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub PerfomInvoicesManagerFrm()
        Using frm As New Facturak.eFacturasWinForms.xFEC800010()
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub PerfomFacturacionFija()
        Using frm As New Facturak.eFacturasWinForms.xFEC810010()
            frm.ShowDialog()
        End Using
    End Sub
    Public Sub CleanQRCodes()
        Dim result As DialogResult = MessageBox.Show("Confirma que desea eliminar todos los QRcodes de la tabla?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            Dim tablaQR As String = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()).GetBook("eFact_QRCode").HeaderTableName
            Dim sql As New System.Text.StringBuilder
            ' The table is emptied and the eFact_QRCode counter in dbConf_Bloq is reset to 1 in
            ' one batch, so numbering restarts along with the empty table. The table name comes
            ' from the book's HeaderTableName.
            sql.AppendFormat("Truncate Table {0} {1};", tablaQR, vbNewLine)
            sql.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where Des_Bloq = '{0}';", "eFact_QRCode".ToString)

            ' The success message appears only when a positive count comes back.
            If (SqlHelper.ExecuteNonQuery(sql.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString) > 0) Then
                MessageBox.Show("se borraron correctamente todos los registros de la tabla de QRcode.")
            End If
        End If

    End Sub

    Public Sub perfromMailTemplateRulers()
        Using frm As New Facturak.eFacturasWinForms.xFEC840010()
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub performRetencion()
        Dim bbal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL()

        Try
            Dim BookId As Integer

            BookId = bbal.GetId("eIntegradorRetenciones")
            ' An id of 0 or less shows the message and opens nothing.
            If BookId > 0 Then
                Dim ConsoleGestionEmpresas As New WinForms.eBook.Forms.xEBC860010
                With ConsoleGestionEmpresas.CtrL_SeguimientoEmpresas1
                    .idConfigIntegrador = BookId
                End With
                ConsoleGestionEmpresas.ShowDialog()
            Else
                MessageBox.Show("No ha seleccionado ningún registro.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If




        Catch ex As Exception
            MessageBox.Show(String.Format("ExecuteBarLargeButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub ShowPagos()
        Dim sbal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Try

            Dim sinfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = sbal.GetSubSetConfiguration("RecepcionPagoSubset")
            ' The process list is loaded only when the configuration came without one, and this
            ' happens before the viewer is built on the subset id.
            If sinfo.Processes Is Nothing Then
                sinfo.Processes = sbal.GetSubsetProcessList(sinfo.Id)
            End If
            Dim EBTools As New WinForms.eBook.Forms.xEBC560013(sinfo.Id)
            With EBTools
                .AllowEditLayout = False
                ' Shown non-modally with layout editing off. Errors here, including a missing
                ' subset configuration, are swallowed and nothing opens.
                .Show()
            End With

        Catch ex As Exception

        End Try


    End Sub

    Public Sub ShowPagosRecibidos()
        Dim sbal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Try

            Dim sinfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = sbal.GetSubSetConfiguration("RecepcionPagoRecibidosSubset")
            If sinfo.Processes Is Nothing Then
                sinfo.Processes = sbal.GetSubsetProcessList(sinfo.Id)
            End If
            Dim EBTools As New WinForms.eBook.Forms.xEBC560013(sinfo.Id)
            With EBTools
                .AllowEditLayout = False
                .Show()
            End With

        Catch ex As Exception

        End Try


    End Sub

    Public Sub ShowRetencion()
        Dim bbal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Try


            Dim binfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bbal.GetSubSetConfiguration("SubSet-RetencionGeneradaView")
            If binfo.Processes Is Nothing Then
                binfo.Processes = bbal.GetSubsetProcessList(binfo.Id)
            End If
            Dim EBTools As New WinForms.eBook.Forms.xEBC560013(binfo.Id)
            With EBTools
                .AllowEditLayout = False
                .Show()
            End With

        Catch ex As Exception

        End Try
    End Sub
    Public Sub timbrarRetencion(idRet As String)
        Dim oFolio As Integer = 0
        If Not String.IsNullOrEmpty(idRet) Then
            ' Integer.Parse throws FormatException on non-numeric text, and there is no Try here.
            oFolio = Integer.Parse(idRet)


            Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion
            rBal.Commit(oFolio)

        End If
    End Sub
    Public Sub VisualizarRetencion(idRet As String)
        Dim oFolio As Integer = 0
        If Not String.IsNullOrEmpty(idRet) Then
            oFolio = Integer.Parse(idRet)
            ' Ids at or below 0 do nothing.
            If oFolio > 0 Then

                Dim bal As New BusinessLayer.CLS_RetencionesBAL
                Dim rInfo As CFDLib.Entities.Retenciones.RetencionesEntity = bal.GetRetencion(oFolio)
                If rInfo IsNot Nothing Then
                    Dim bbal As New BusinessLayer.CLS_QRCodeBAL
                    Dim oQR As New CLS_QRCodeInfo

                    With oQR
                        .ComprobanteBookId = rInfo.Retenciones.BookId
                        .ComprobanteId = rInfo.Retenciones.Id
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = bbal.BuildQRCode(rInfo)
                    End With
                    ' The QR code is saved only when BuildQRCode produced one. The report opens
                    ' afterwards even when no retention was found.
                    If oQR.QRCode IsNot Nothing Then
                        bbal.Save(oQR)
                    End If


                End If

                Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion
                rBal.ViewReport(oFolio)

            End If
        End If
    End Sub

    Public Sub VisualizarXMLRetencion(idRet As String)

        If Not String.IsNullOrEmpty(idRet) Then


            Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion
            rBal.ViewXML(idRet)

        End If
    End Sub

    Public Sub CancelarRetencion(idRet As String)

        If Not String.IsNullOrEmpty(idRet) Then


            Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion

            rBal.CancelarRetencion(idRet)

        End If

    End Sub

    Public Sub ExportarPDFRetencion(idRet As String)

        If Not String.IsNullOrEmpty(idRet) Then


            Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion

            rBal.Export2PDF(idRet)

        End If

    End Sub

    Public Sub ExportarXMLRetencion(idRet As String)

        If Not String.IsNullOrEmpty(idRet) Then


            Dim rBal As New eFacturasWinForms.CLS_InvoicesRetencion

            rBal.Export2XML(idRet)

        End If

    End Sub

    Public Sub VisualizarXMLPagos(idPAG As String, UUID As String)

        ' A UUID of "*" marks a payment that is not stamped yet. View, export and send all refuse
        ' it.
        If UUID = "*" Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then

            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos

            oBal.ViewXML(idPAG)

        End If
    End Sub

    Public Sub ExportarXMLPagos(idPAG As String, UUID As String)

        If UUID = "*" Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then


            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos

            oBal.Export2XML(idPAG)

        End If

    End Sub

    Public Sub VisualizarPago(idPAG As String, UUID As String)
        Dim Num_doc As Integer = 0

        If UUID = "*" Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then
            ' A comma means several payments were selected, and only one can be viewed.
            If idPAG.Contains(",") Then
                MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", VbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Num_doc = Integer.Parse(idPAG)


            If Num_doc > 0 Then

                Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
                pBal.ViewReport(Num_doc)
            End If
        End If

    End Sub

    Public Sub ExportarPDFPagos(idPAG As String, UUID As String)

        If UUID = "*" Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then


            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos

            oBal.Export2PDF(idPAG)

        End If

    End Sub
    Public Sub EnviarPago(idPAG As String, UUID As String, RFC As String)

        If UUID = "*" Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then

            Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
            pBal.EvioPagoF(idPAG)

        End If

    End Sub

    Public Sub SuprimirPago(idPAG As String, UUID As String)

        ' The reverse of the other payment actions: only unstamped payments, with UUID "*", can be
        ' removed.
        If Not UUID = "*" Then
            MessageBox.Show(String.Format("Solo se pueden suprimir los pagos que no estan timbrados."), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not String.IsNullOrEmpty(idPAG) Then

            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos
            oBal.SuprimirPago(idPAG, True)
        End If

    End Sub

    Public Sub CancelarPago(Num_Doc As String, UUID As String)

        If Not String.IsNullOrEmpty(Num_Doc) Then


            Dim pbal As New eFacturasWinForms.CLS_InvoicesPagos

            pbal.CancelarPago(Num_Doc, True)

        End If

    End Sub

    Public Sub Import2Guartada(NUM_DOC As String, UUID As String, Optional RFC As String = "")

        ' Or evaluates both sides. The export runs when either the document number or the UUID is
        ' present.
        If Not String.IsNullOrEmpty(NUM_DOC) Or Not String.IsNullOrEmpty(UUID) Then


            Dim pbal As New eFacturasWinForms.CLS_InvoicesPagos

            pbal.Export2Zalrevik(NUM_DOC, UUID, RFC)

        End If

    End Sub
    Public Sub ExportPDF(NumDocList As String)
        Try
            ' The literal text "&NUM_DOC" is handled the same as an empty list.
            If NumDocList Is Nothing OrElse String.IsNullOrEmpty(NumDocList) OrElse NumDocList = "&NUM_DOC" Then

                MessageBox.Show("No hay factura seleccionada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim Folios() As String = NumDocList.ToString.Split(",")
            Dim iVal As Integer = 0
            For Each row As String In Folios
                iVal = 0
                ' Every part must parse as an Integer before NumDocList goes into the "num_doc in
                ' (...)" filter below. TryParse allows surrounding spaces and a sign, so "12, 15"
                ' passes. "12,,15" is rejected because of its empty part.
                If Not Integer.TryParse(row, iVal) Then
                    MessageBox.Show("Parametros incorrectos, deben ser números enteros")
                    Return
                End If
            Next
            If Folios IsNot Nothing AndAlso Folios.Length > 0 Then
                Dim bbal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim id As Integer
                id = bbal.GetId("eFact_ReceivedCFD")
                If id = 0 Then
                    MessageBox.Show(String.Format("No existe el book {0}", "eFact_ReceivedCFD"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return

                End If
                Dim ent As New DataTable
                ent.Columns.Add("num_doc")
                ent.Columns.Add("BookId")
                ent.Columns.Add("FolioSeries")


                ' The whole list goes into one query. For example, "12, 15" loads both headers
                ' with num_doc in (12, 15), and each folio is then matched by its trimmed NUM_DOC.
                Dim cbal As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eFact_ReceivedCFD", String.Format("num_doc in ({0})", NumDocList))
                For i As Integer = 0 To Folios.Length - 1
                    If Not String.IsNullOrEmpty(Folios(i).Trim) Then
                        Dim rows As DataRow() = cbal.HeaderTable.Select(String.Format("NUM_DOC = {0}", Folios(i).Trim))
                        If rows IsNot Nothing AndAlso rows.Length > 0 Then
                            Dim NwRow As DataRow = ent.NewRow
                            NwRow("num_doc") = rows(0).Item("num_doc")
                            NwRow("BookId") = rows(0).Item("CVE_BLOQ")
                            NwRow("FolioSeries") = rows(0).Item("FolioSeries")
                            ent.Rows.Add(NwRow)
                        End If
                    End If
                Next

                Dim gc As New DevExpress.XtraGrid.GridControl
                Dim gv As New DevExpress.XtraGrid.Views.Grid.GridView()
                gc.ViewCollection.Add(gv)
                gc.MainView = gv

                ' The grid is never placed on a form, so it has no inherited BindingContext.
                ' Setting one lets DataSource bind, and ForceInitialize builds the view's rows
                ' before the selection helper reads them.
                gc.BindingContext = New BindingContext()
                gc.DataSource = ent
                gv.PopulateColumns()
                gc.ForceInitialize()
                Dim Cb As New WinForms.Common.GridCheckMarksSelection(gv)

                ' Every row is checked, so ExportPDF receives all documents that were found.
                ' Folios absent from the book were never added to ent and are skipped without a
                ' message.
                Cb.SelectAll()
                Dim fact As New eFacturasWinForms.CLS_Invoices
                fact.ExportPDF(Cb, CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public Sub provlistas()
        Try
            Dim sbal As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            Dim Provedores As List(Of CLS_SupplierInfo) = sbal.GetSuppliers

            ' Each supplier is updated on its own, so a failure for one RFC is ignored and the
            ' loop goes on. Outer failures, such as loading the list, are swallowed too.
            For Each pr As CLS_SupplierInfo In Provedores
                Try
                    sbal.UpdateObservacion(pr.Id, ListaNegra(pr.RFC))
                Catch ex As Exception

                End Try

            Next


        Catch ex As Exception

        End Try
    End Sub

    Public Sub clienlistas()
        Try
            Dim cbal As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            Dim Clientes As List(Of CLS_ClientInfo) = cbal.GetClients

            ' Same per-record rule as provlistas, applied to clients.
            For Each pr As CLS_ClientInfo In Clientes
                Try
                    cbal.UpdateObservacion(pr.Id, ListaNegra(pr.RFC))
                Catch ex As Exception

                End Try

            Next


        Catch ex As Exception

        End Try
    End Sub
    Public Function ListaNegra(RFC As String) As String
        Dim Lista As String = ""
        Dim Service2 As New CoreFoundation.CHK_NET.BusinessLayer.CLS_LicenseServiceProxy
        ' Activation runs on every call, so provlistas and clienlistas activate the service once
        ' per RFC.
        Service2.LicenseServiceActive()
        ' List is late-bound Object, so Count and For Each resolve at run time. That needs Option
        ' Strict Off, and each item must convert to String.
        Dim List As Object = Service2.ListasRFC(RFC)

        If List IsNot Nothing AndAlso List.Count > 0 Then
            For Each item As String In List
                ' The separator is added before the item is checked, so empty items still count.
                ' {"A", "", "B"} gives "A,,B". A leading empty item leaves nothing behind, so {"",
                ' "B"} gives "B".
                Lista += IIf(Lista.Length = 0, "", ",")
                If Not String.IsNullOrEmpty(item) Then
                    Lista += item

                End If
            Next
        End If
        Return Lista
    End Function

    Public Sub PerfomReconsPref()
        Using Frm As New xFEP140010()
            Frm.ShowDialog()
        End Using
    End Sub


    Public Sub PerformMenuAnticiposPendientesEmitirClick(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        ' AndAlso checks the certificate first. When that fails, the series are not checked and
        ' only the certificate message appears.
        If (ValidaCertificado(Now) AndAlso ValidaSeries()) Then

            Dim Form As New eFacturasWinForms.xFEC501010()

            'Validamos si el MDIFrom esta presente
            If Parent IsNot Nothing Then
                With Form
                    .MdiParent = Parent
                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .Show()
                End With
            Else
                Form.ViewOperation = ViewOperation
                Form.ViewSeries = ViewSeries
                Form.ShowDialog()
            End If
        End If


    End Sub

    Public Sub PerformBitacoraCFDI()
        Try
            Dim Ventana As New eFacturasWinForms.frmBitacoraCFDI
            Ventana.ShowDialog()
        Catch ex As Exception
            ' Rethrown with the method name prefixed; the original exception is not attached.
            Throw New Exception(String.Format("PerformBitacoraCFDI: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformPagarFactura(ByVal Folio As String, ByVal Serie As String)
        Try
            Dim bal As New BusinessLayer.CLS_ComprobanteBAL
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim operbal As New CLS_OperacionBAL
            Dim Operacion As New CLS_OperacionInfo
            Dim Seriebal As New BusinessLayer.CLS_SerieBAL
            Dim Serie1 As New CLS_SerieInfo
            Dim Hset As CLS_OperacionInfo = Nothing
            Dim ClientList As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            Dim Pagarfactura As New eFacturasWinForms.CLS_RecepcionPagos
            Dim ListaOperacion As New List(Of CLS_OperacionInfo)

            ' Folio and Serie are parallel comma lists matched by position, so "10,11" with "A,B"
            ' gives A-10 and B-11. Serie needs at least as many items as Folio.
            Dim ListFolios() As String = Folio.Split(",")
            Dim ListSerie() As String = Serie.Split(",")

            For i As Integer = 0 To ListFolios.Count - 1

                Comprobante = bal.GetComprobanteBySerieFolio(ListSerie(i), ListFolios(i))

                If Not Comprobante Is Nothing Then

                    Serie1 = Seriebal.GetSeriesBySerie(ListSerie(i))
                    Operacion = operbal.GetOperacionByComprobante(Serie1, Comprobante.OperationBookId, Comprobante.OperationId)

                    If Not Operacion Is Nothing Then
                        Dim objCliente As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = ClientList.GetClient(Operacion.Receptor.Rfc)
                        ' Every document is checked before any payment is generated, so one
                        ' missing comprobante, operation or client account stops the whole batch.
                        If objCliente Is Nothing OrElse String.IsNullOrEmpty(objCliente.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", Operacion.Receptor.Rfc))
                        End If
                        ListaOperacion.Add(Operacion)

                    Else
                        Throw New Exception(String.Format("No existe la operacion"))
                    End If
                Else
                    Throw New Exception(String.Format("No existe el comprobante"))
                End If

            Next

            ' Hset is passed as Nothing.
            If Pagarfactura.GenerarPago(ListaOperacion, Hset, True, 0, False, "") Then

                MessageBox.Show("Pago generado correctamente", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If


        Catch ex As Exception
            Throw New Exception(String.Format("PerformPagarFactura: {0}", ex.Message))
        End Try
    End Sub
    Public Sub PerformParamFacturak(ByVal Param As String)
        Try

            Using frm As New xFEC790010()
                ' Exist is discarded here; the form receives the full parameter table.
                Dim dt As DataTable = GetParametrosFacturak(Param, False)
                frm.SetDataSource(dt)
                frm.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' There is no As clause, so the function returns Object and callers use the DataTable
    ''' late-bound.
    ''' </summary>
    Public Function GetParametrosFacturak(ByVal Param As String, ByRef Exist As Boolean)

        Dim dt As New DataTable

        Exist = False 'Al ejecutar el metodo por primera vez brincaba al form de todas formas.
        Dim Path As String = ""
        Try

            ' The file sits in the current directory, which can differ from the executable's
            ' folder.
            Path = System.Environment.CurrentDirectory & "\" & String.Format("{0}.xml", "ParametrosFacturak")
            ' Both branches give the same result: the file is always rewritten from the embedded
            ' resource. Edits made to it on disk are lost on the next call.
            If Not System.IO.File.Exists(Path) Then
                Dim Writer As New System.IO.StreamWriter(Path)
                Writer.Write(My.Resources.ParametrosFacturak)
                Writer.Close()
            Else
                System.IO.File.Delete(Path)
                Dim Writer As New System.IO.StreamWriter(Path)
                Writer.Write(My.Resources.ParametrosFacturak)
                Writer.Close()
            End If

            Dim DS As New DataSet
            DS.ReadXml(Path)
            If Not DS Is Nothing AndAlso DS.Tables.Count > 0 Then
                dt = DS.Tables(0)
                For Each r As DataRow In dt.Rows
                    ' The Parameter column is trimmed and compared exactly, case-sensitive. The
                    ' row also needs a non-empty Description.
                    If Param.Equals(r("Parameter").ToString.Trim) AndAlso Not String.IsNullOrEmpty(r("Description").ToString.Trim) Then
                        Exist = True
                        Exit For
                    End If
                Next
                Return dt
            Else
                ' This throw is caught by the Catch just below, so the caller gets the empty table
                ' instead.
                Throw New Exception("El archivo ParametrosZalrevik.xml no tiene registros.")
            End If

        Catch ex As Exception
        End Try
        Return dt
    End Function

    Public Sub PerformPagosMultiples()

    End Sub

#End Region

    Public Sub UpdateListaNegra()

        Dim sTest As New mx.com.minetra.www.Service
        sTest.LoadBlacklist()
        ' The entry goes to the Windows Application event log.
        PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Se actualizan listas negras del SAT", "Minetra", EventLogEntryType.Information, "Application")


    End Sub
    Public Sub UpdateListaNegraIndividual()

        Dim sTest As New mx.com.minetra.www.Service
        sTest.LoadBlacklistIndividual()
        PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Se actualizan listas negras del SAT", "Minetra", EventLogEntryType.Information, "Application")


    End Sub

    Public Function ChangeConfig99Connection(ByVal ProjectId As Integer) As Boolean
        Try
            If ProjectId > 0 Then
                Dim Service As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                Service.LicenseServiceActive()
                ' The locally stored project is tried first. The license service is asked only
                ' when there is none.
                Dim oProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(ProjectId)
                If oProjectInfo Is Nothing Then
                    oProjectInfo = Service.GetProject(ProjectId)
                End If

                Dim ErrorMsg As String = String.Empty

                If Not oProjectInfo Is Nothing AndAlso oProjectInfo.Id > 0 Then
                    ' The global configuration is overwritten field by field, so later connections
                    ' in this process use the new project.
                    Dim sConfig As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG

                    With oProjectInfo
                        sConfig.ProjectName = .ConfigurationName
                        sConfig.LicenseSerial = .LicenseSerial
                        sConfig.LicenseObjectId = .LicenseObjectId
                        sConfig.ProjectCode = .Id
                        'Configurar la base de datos
                        sConfig.SystemConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                        sConfig.EstuderConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(.EstuderServer, .EstuderUser, .EstuderPassword, .EstuderDatabase)
                        sConfig.PassConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(.PasswordServer, .PasswordUser, .PasswordPassword, .PasswordDatabase)
                        'Mantener la compatibilidad.
                        sConfig.CONN_STRING_SIST = sConfig.EstuderConnectionString
                        sConfig.CONN_STRING_PASS = sConfig.PassConnectionString
                        sConfig.CONN_STRING_BOOK = sConfig.SystemConnectionString
                        Return True
                    End With

                End If
            End If
            Return False
        Catch ex As Exception
            ' Any exception returns False, and the configuration may already be partly changed.
            Return False
        End Try
    End Function
    Public Sub VisualizarPago2(idPAG As String, FechaAlta As String)
        Dim Num_doc As Integer = 0
        Dim Date1 As String = ""

        If Not String.IsNullOrEmpty(idPAG) Then

            If idPAG.Contains(",") Then
                MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", VbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            Num_doc = Integer.Parse(idPAG)


            If Num_doc > 0 Then
                Dim FA As Date
                ' FechaAlta may carry several dates separated by commas, and only the first is
                ' used. "05/03/2024,06/03/2024" yields the first date.
                If (FechaAlta).Contains(",") Then
                    Dim FA2 As String() = FechaAlta.Split(",")
                    ' When the configured pattern is anything other than exactly "dd/MM/yyyy",
                    ' three steps run under the current culture: CDate parses the text, it is
                    ' rewritten in that pattern, and CDate parses it again. With "dd/MM/yyyy" it
                    ' is parsed once. Text that CDate cannot read throws InvalidCastException, and
                    ' this method has no Try.
                    If Date1 <> "dd/MM/yyyy" Then
                        FA = CDate(CDate(FA2(0)).ToString(Date1))
                    Else
                        FA = CDate(FA2(0))
                    End If
                Else
                    If Date1 <> "dd/MM/yyyy" Then
                        FA = CDate(CDate(FechaAlta).ToString(Date1))
                    Else
                        FA = CDate(FechaAlta)
                    End If
                End If


                Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
                pBal.ViewReport(Num_doc, FA)
            End If
        End If

    End Sub

    Public Sub VisualizarXMLPagos2(idPAG As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(idPAG) Then


            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If
            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos
            oBal.ViewXML(idPAG, FA)

        End If
    End Sub

    Public Sub ExportarPDFPagos2(idPAG As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(idPAG) Then


            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If
            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos
            oBal.Export2PDF(idPAG, FA)

        End If

    End Sub

    Public Sub ExportarXMLPagos2(idPAG As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(idPAG) Then


            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If
            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos
            oBal.Export2XML(idPAG, FA)

        End If
    End Sub
    Public Sub SuprimirPago2(idPAG As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(idPAG) Then
            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If

            Dim oBal As New eFacturasWinForms.CLS_InvoicesPagos
            oBal.SuprimirPago(idPAG, True, FA)
        End If

    End Sub

    Public Sub EnviarPago2(idPAG As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(idPAG) Then


            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If
            Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
            pBal.EvioPagoF(idPAG, FA)

        End If

    End Sub

    Public Sub UpdateEmail(RFC As String)

        If Not String.IsNullOrEmpty(RFC) Then


            Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
            pBal.UpdateEmail(RFC)
            MessageBox.Show("Proceso Terminado")

        End If

    End Sub

    Public Sub ExportLineal(FechaAlta As String)

        If Not String.IsNullOrEmpty(FechaAlta) Then


            Dim Date1 As String = ""
            Dim FA As Date
            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If
            Dim pBal As New eFacturasWinForms.CLS_InvoicesPagos
            pBal.ExportToExcelLineal(FA)

        End If

    End Sub

    Public Sub CancelarPago2(Num_Doc As String, FechaAlta As String)

        If Not String.IsNullOrEmpty(Num_Doc) Then
            ' Payments are cancelled one at a time; a comma list is refused before any date is
            ' parsed.
            If Num_Doc.Contains(",") Then
                MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para Cancelar,{0}solo se puede Cancelar de uno por uno.{0}No se realizará ninguna acción.", VbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim Date1 As String = ""
            Dim FA As Date

            Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom

            ' Same first-date and pattern rule as VisualizarPago2.
            If (FechaAlta).Contains(",") Then
                Dim FA2 As String() = FechaAlta.Split(",")
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FA2(0)).ToString(Date1))
                Else
                    FA = CDate(FA2(0))
                End If
            Else
                If Date1 <> "dd/MM/yyyy" Then
                    FA = CDate(CDate(FechaAlta).ToString(Date1))
                Else
                    FA = CDate(FechaAlta)
                End If
            End If


            Dim rpbal As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim pbal As New eFacturasWinForms.CLS_InvoicesPagos
            pbal.CancelarPago(Num_Doc, True, FA)

        End If

    End Sub
    Public Sub ValidarEstatusPagoSAT(Num_doc As String, FechaAlta As String)
        Try

            Dim cinfo As New CLS_ComprobanteInfo
            Dim cbal As New BusinessLayer.CLS_ComprobanteBAL
            Dim cdal As New CLS_ComprobanteDAO
            Dim cInfoGeneral As CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' A single date is expected here, because FechaAlta goes straight into CDate without
            ' the comma split the other payment methods use.
            cinfo = cbal.GetComprobanteByNum_DocFecha(Num_doc, CDate(FechaAlta))

            If cinfo.IsCancelled Then
                MessageBox.Show("El Pago seleccionado se encuentra cancelado en el sistema.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                Dim serieinfo As CLS_SerieInfo = (New BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(cinfo.FolioSeries)

                Dim CancelacionInfo As CLS_CfdiStatusInfo = BusinessLayer.CLS_ComprobanteBAL.GetCfdiStatus(cinfo.EmisorRFC, cinfo.ReceptorRfc, cinfo.Total, cinfo.UUID)
                ' Only the exact strings "Cancelado" and "Vigente" are acted on. Any other state
                ' leaves the payment untouched and shows nothing.
                If CancelacionInfo.Estado = "Cancelado" AndAlso (Not cinfo.IsCancelled) Then
                    cinfo.AcuseCancelado = ""
                    'Verifica si esta configurado para canceladar en zalrevik cuando se cancela en Facturak
                    If cInfoGeneral.IsAutomaticSending2Zalrevik Then
                        Call BusinessLayer.CLS_CancelacionCFDI.CancelarEnZalrevik(cinfo, cInfoGeneral.IdZalrevikProject, False)
                    End If

                    Dim opDAL As New CLS_OperacionDAO
                    ' The operation id is looked up again by folio, UUID and serie before the
                    ' operation is loaded, and that value replaces the stored OperationId.
                    cinfo.OperationId = cbal.GetOperationIdByPoliza(cinfo.FolioNumber, cinfo.UUID, serieinfo, opDAL)


                    Dim oper As CLS_OperacionInfo = opDAL.GetOperacionByComprobante(serieinfo, cinfo.OperationBookId, cinfo.OperationId)

                    If oper IsNot Nothing Then
                        oper.IsCancelled = True
                        oper.CancelledOn = Now
                        oper.IsCancelledonSAT = True
                        oper.CancelledOnSAT = Now

                        opDAL.UpdateStatusCanceladoCFDI(oper)
                    End If
                    cinfo.IsCancelled = True
                    cinfo.CancelledOn = Now
                    cinfo.isCancelledSAT = True
                    cinfo.CancelledOnSAT = Now
                    cinfo.EstatusCancelacion = BusinessLayer.CLS_CancelacionCFDI.GetEnumEstatusCancelacion(CancelacionInfo.EstatusCancelacion)
                    cdal.UpdateStatusComprobante(cinfo)


                    Dim PolizaRevertir As String = ""
                    If oper IsNot Nothing AndAlso Not String.IsNullOrEmpty(oper.cxcFolioPoliza) Then
                        Dim rpbal As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                        Dim Comp As New List(Of EntityObjects.Complementos.CLS_Pago)
                        Comp = rpbal.GetComplementoByOperationId2(oper.Id)
                        ' Comp.Item(0) needs at least one payment complement for the operation,
                        ' and the reversal poliza is generated from that first one.
                        oper.cxcFolioPolizaCanc = rpbal.GenerarPolizaPago(Comp.Item(0), True, 0, Nothing, Now)
                        opDAL.UpdateFolioPolizaCXC(oper, True)
                        PolizaRevertir = String.Format(" y se contabilizo la cancelacion de manera correcta con el folio {0}", oper.cxcFolioPolizaCanc)
                    End If

                    MessageBox.Show(String.Format("El pago se encuentra cancelado en el SAT,se ha actualizado el estatus del pago correctamente{0}", PolizaRevertir), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf CancelacionInfo.Estado = "Vigente" Then
                    MessageBox.Show("El pago se encuentra vigente en el SAT.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Unlike most handlers in this module, this one keeps the original exception as inner
            ' exception.
            Throw New Exception(String.Format("ValidarEstatusPagoSAT: {0}", ex.Message), ex)
        End Try

    End Sub

    Public Sub Import2Guartada2(NUM_DOC As String, FechaAlta As String)

        Dim pbal As New eFacturasWinForms.CLS_InvoicesPagos
        Dim Date1 As String = ""
        Dim FA As Date
        Date1 = PROCNASA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom
        ' Same first-date and pattern rule as VisualizarPago2. There is no check on FechaAlta or
        ' NUM_DOC before parsing.
        If (FechaAlta).Contains(",") Then
            Dim FA2 As String() = FechaAlta.Split(",")
            If Date1 <> "dd/MM/yyyy" Then
                FA = CDate(CDate(FA2(0)).ToString(Date1))
            Else
                FA = CDate(FA2(0))
            End If
        Else
            If Date1 <> "dd/MM/yyyy" Then
                FA = CDate(CDate(FechaAlta).ToString(Date1))
            Else
                FA = CDate(FechaAlta)
            End If
        End If

        pbal.Export2Zalrevik3(NUM_DOC, FA)


    End Sub
    Public Sub PrepagosXEmitir()
        Try
            Using frm As New Facturak.eFacturasWinForms.xFEC1140010()
                frm.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Public Sub PerformSuppliersImport(ByVal OptionParameters As Specialized.StringCollection)
        Try
            Using frm As New eFacturasWinForms.xFEC1160010()
                If Not OptionParameters Is Nothing AndAlso OptionParameters.Count > 0 Then
                    Try
                        ' CBool accepts "True"/"False" and numeric text, where "0" is False and
                        ' any other number True. Anything else is ignored and IsAutomatic keeps
                        ' its default.
                        frm.IsAutomatic = CBool(OptionParameters.Item(0))
                    Catch ex As Exception

                    End Try
                End If
                frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSuppliersImport: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Public Sub PerformNotifyPendingCFD()
        Dim cTray As New NotifyIcon
        cTray.Visible = True
        cTray.Icon = SystemIcons.Application
        cTray.BalloonTipTitle = "ValidaNET - Facturas pendientes"
        Try

            cTray.BalloonTipIcon = ToolTipIcon.Info
            cTray.BalloonTipText = "Verificando si hay facturas pendientes..."
            cTray.ShowBalloonTip(3000)

            Dim bal As New BusinessLayer.Interfaces.CLS_ImportCFDBAL
            ' True when a notification went out, False when nothing was pending.
            Dim res As Boolean = bal.SendPendingCFDByMail
            cTray.BalloonTipIcon = ToolTipIcon.Info
            cTray.BalloonTipText = "Proceso finalizado correctamente."
            If res Then
                ' For example: "Proceso finalizado correctamente. Notificación enviada."
                cTray.BalloonTipText += " Notificación enviada."
            Else
                cTray.BalloonTipText += " Sin facturas pendientes."
            End If
        Catch ex As Exception
            cTray.BalloonTipIcon = ToolTipIcon.Error
            cTray.BalloonTipText = "Proceso finalizado con error."
            PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("PerformNotifyPendingCFD: {0}", ex.Message))
        Finally
            ' This runs in Finally, so every run logs its final text. On error, the exception
            ' message was already logged just before.
            PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("PerformNotifyPendingCFD: {0}", cTray.BalloonTipText))
            cTray.ShowBalloonTip(3000)
            ' The balloon shows only while the icon exists, so the thread sleeps 3 s before
            ' Dispose removes the icon. The caller is blocked for that time.
            Threading.Thread.Sleep(3000)
            cTray.Dispose()
        End Try

    End Sub

    Public Sub PerformTorlaTia()
        Try
            Using frm As New eFacturasWinForms.xFEC1170010()
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformTorlaTia: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Sub PerfomConfigUsuariosAgrupaciones(ByVal Parent As Form)
        Try

            Dim frm As New Facturak.eFacturasWinForms.Forms.xFER140010
            If Parent IsNot Nothing Then
                With frm
                    .MdiParent = Parent
                    .Show()
                End With
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerfomConfigUsuariosAgrupaciones: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformSendReceivedReports(ByVal OptionParameters As Specialized.StringCollection, ByVal TipoReporte As Facturak.DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
        Try
            Dim date2Send As Date = Now.Date
            If OptionParameters Is Nothing Then
                date2Send = date2Send.AddDays(-1)
            ElseIf Not OptionParameters Is Nothing AndAlso OptionParameters.Count > 0 Then
                ' The first option is a day offset back from today, so "3" on 10 Mar gives 7 Mar.
                ' With no options at all the report is for yesterday. With an empty collection it
                ' is for today.
                date2Send = date2Send.AddDays(-1 * CInt(OptionParameters.Item(0)))
            End If

            BusinessLayer.CLS_ReceivedComprobanteBAL.SendReceivedReport(date2Send, TipoReporte)
        Catch ex As Exception
            ' The relative path puts EmailLog.txt in the current directory, and the timestamp and
            ' message are joined with no separator.
            IO.File.AppendAllLines("EmailLog.txt", {(DateTime.Now.ToString + ex.Message)})
        End Try
    End Sub

#Region "Interface Alpha"
    Public Sub ExecuteintefaceAlphaWelrolorChk()

        Dim frm As WinForms.xFrmProgress = Nothing

        Try
            Dim result As DialogResult = _
            MessageBox.Show("Con este proceso verificará la estructura de las tablas que usara Interface Alpha para Cliente Norte. El proceso puede tardar un par de minutos. ¿Confirma que desea ejecutar el proceso de verificación de tablas de Interface Alpha Cliente Norte?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                Dim CHKWelrolor As New BusinessLayer.Interfaces.Welrolor.CHK_Welrolor

                Using frmProgress As New WinForms.xFrmProgress(CHKWelrolor.ProgressTable)

                    frmProgress.ProgressBarControl1.Properties.Maximum = 11
                    frmProgress.Show()
                    ' DoEvents lets the progress form paint before the blocking structure check
                    ' starts on this same thread.
                    Application.DoEvents()
                    CHKWelrolor.ExecuteAssemblyBookStructure()
                    frmProgress.Close()
                End Using
                MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("ExecuteFacturakChk: {0}", ex.Message))
        Finally
            If Not frm Is Nothing Then
                frm.Dispose()
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' With IDFacturaFija 0 the user picks one through the help lookup, optionally filtered by RFC.
    ''' Every exception here is swallowed, including the ones PedidoAndValidations rethrows.
    ''' </summary>
    Public Sub GenerarPedidoDesdeFacturaFija(ByVal IDFacturaFija As Integer, Optional ByVal RFC As String = "")
        Try
            Dim ffDAL As New CLS_FacturasFijasDAL
            If IDFacturaFija = 0 Then
                Dim Help As New CoreFoundation.eBOOK.BusinessLayer.CLS_HELP
                Dim x As New CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo
                x.Description = "AYUDA-FacturasFijas"
                Dim Lf As List(Of CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo) = Help.FindBy(x)
                If Not Lf Is Nothing AndAlso Lf.Count > 0 Then
                    Dim dummy As New Label

                    Dim CadWhere As String
                    'Se establece los criterios de busqueda en la cadena condicional
                    CadWhere = If(String.IsNullOrWhiteSpace(RFC), Nothing, $"RFC = '{RFC.Replace("'", "''")}'")

                    Dim hp As New WinForms.eBook.CLS_PERFORMHELP(dummy, Lf(0), False, CadWhere, 0)
                    hp.PerformHelp()
                    ' The help lookup writes the chosen id into the dummy Label's Text. Empty,
                    ' non-numeric or non-positive text means nothing was chosen, and the method
                    ' returns.
                    If Not dummy.Text.Trim = "" AndAlso IsNumeric(dummy.Text) AndAlso CInt(dummy.Text.Trim) > 0 Then
                        IDFacturaFija = dummy.Text.Trim
                    Else
                        Return
                    End If
                    PedidoAndValidations(IDFacturaFija)

                Else
                    Return
                End If
            Else
                PedidoAndValidations(IDFacturaFija)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub PedidoAndValidations(ByVal IDFacturaFija As Integer)
        Try
            Dim ffDAL As New CLS_FacturasFijasDAL
            Dim BookFF As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook("eFact_FacturasFijas")
            'Generar el pedido desde la factura fija
            Dim FFBD As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(BookFF)
            Call FFBD.SetNumDocto(IDFacturaFija)
            ' dtEnc.Rows(0) requires SetNumDocto to have loaded a row. Or evaluates both sides,
            ' which is harmless here because both are plain reads.
            If String.IsNullOrEmpty(FFBD.dtEnc.Rows(0)("Periodicidad").ToString) Or String.IsNullOrEmpty(FFBD.dtEnc.Rows(0)("SiguienteFecha").ToString) Then
                MessageBox.Show("No se puede generar el pedido, el Periodo o la Siguiente Fecha se encuentran vacios", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Periodicidad "0" and "2" need a confirmation first; the message calls them monthly
            ' or single. Every other value generates the order directly.
            If FFBD.dtEnc.Rows(0)("Periodicidad").ToString <> "0" AndAlso FFBD.dtEnc.Rows(0)("Periodicidad").ToString <> "2" Then
                FFBD.dtEnc.Rows(0)("Pedido") = ffDAL.GeneratePedido(IDFacturaFija, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                If MessageBox.Show("El periodo de la factura es mensual o unica, ¿Confirma que desea generar Pedido?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    FFBD.dtEnc.Rows(0)("Pedido") = ffDAL.GeneratePedido(IDFacturaFija, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Else
                    Exit Sub
                End If
            End If

            'Llamar  a la ventana de FacturasFijas PROCESAR
            Dim ffvp As New Facturak.eFacturasWinForms.Forms.xFEC840111
            ' Save runs only when ValidateDocument accepts the header row, so UltimaEjecucion and
            ' SiguienteFecha change only after a passed validation.
            If ffvp.ValidateDocument(FFBD.dtEnc.Rows(0)) Then
                FFBD.dtEnc.Rows(0)("UltimaEjecucion") = Now
                ' The next date advances from the stored SiguienteFecha, not from today, so runs
                ' keep their schedule. Now becomes the base only when the field is empty or not a
                ' date.
                Dim fechaSig As Date = Now
                If Not IsDBNull(FFBD.dtEnc.Rows(0)("SiguienteFecha")) AndAlso IsDate(FFBD.dtEnc.Rows(0)("SiguienteFecha")) Then
                    fechaSig = FFBD.dtEnc.Rows(0)("SiguienteFecha")
                End If
                ' "1" adds a year, "3" three months and "4" six months. "2" clears the date. Any
                ' other value leaves SiguienteFecha as it was.
                Select Case FFBD.dtEnc.Rows(0)("Periodicidad").ToString
                    Case "0"
                        ' AddMonths keeps the day but clamps it to the month's end. A next date of
                        ' 31 Jan becomes 28 Feb (29 in a leap year), and later runs move on from
                        ' that day.
                        FFBD.dtEnc.Rows(0)("SiguienteFecha") = fechaSig.AddMonths(1)
                    Case "1"
                        FFBD.dtEnc.Rows(0)("SiguienteFecha") = fechaSig.AddYears(1)
                    Case "2"
                        FFBD.dtEnc.Rows(0)("SiguienteFecha") = DBNull.Value
                    Case "3"
                        FFBD.dtEnc.Rows(0)("SiguienteFecha") = fechaSig.AddMonths(3)
                    Case "4"
                        FFBD.dtEnc.Rows(0)("SiguienteFecha") = fechaSig.AddMonths(6)
                End Select
                FFBD.Save()
            End If
        Catch ex As Exception
            ' Rethrown with the method name prefixed; the original exception is not attached as
            ' inner exception.
            Throw New Exception($"PedidoAndValidations: {ex.Message}")
        End Try

    End Sub

End Module
