' Checks each invoice ticked in the grid against the status SAT reports and writes the result back
' to the stored invoice, Zalrevik and CancelaNET. For each ticked row, ValidateEstatusOnSAT loads
' the invoice by UUID and asks for its SAT status. It then may prompt for the SAT cancellation
' date, which has to fall inside the open accounting period, and may post the cancellation. The
' rest of the file sets up the form: it enables buttons from user permissions, shows or hides
' ribbon groups and columns from the general configuration, and adds extra grid columns described
' by a configuration string.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraSplashScreen
Imports DOL = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports NOM = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports BLL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports BEL = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports PPO = LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Works through the ticked rows one by one, keeping three counters that are shown in one
    ''' summary box at the end. A row whose invoice is not found or has Id of zero or less is
    ''' skipped and counted nowhere.
    ''' </summary>
    Private Sub ValidateEstatusOnSAT()
        Dim splashScreenManager As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), False, False)
        Dim TotalCanceladosEnSAT As Integer = 0
        Dim TotalCanceladosEnSistema As Integer = 0
        Dim TotalNoEncontradoSAT As Integer = 0
        Try
            Dim selectedRows As Integer = TempGridCheckMarksSelection.SelectedCount
            For Row As Integer = 0 To selectedRows - 1 Step 1
                ' The wait form is closed at the end of each processed row and before the date
                ' prompt, so it is reopened at the top of every pass.
                If Not splashScreenManager.IsSplashFormVisible Then splashScreenManager.ShowWaitForm()
                splashScreenManager.SetWaitFormCaption("Espere un momento...")
                Dim rowHandle As DataRowView = TryCast(TempGridCheckMarksSelection.GetSelectedRow(Row), DataRowView)
                Dim uuid As String = rowHandle("UUID").ToString
                Dim ComprobanteManager As New DOL.CLS_ComprobanteBAL, ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo = ComprobanteManager.GetComprobante(uuid)
                Dim AddendaManager As New DOL.CLS_AddendaBAL
                ' The addenda is removed before the XML is parsed below, so the XML that is read
                ' is the one left after RemoveAddendaNode runs.
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ComprobanteInfo.CFDXML) AndAlso AddendaManager.CFDXMLAlreadyHasAddenda(ComprobanteInfo.CFDXML) Then AddendaManager.RemoveAddendaNode(ComprobanteInfo)
                If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.Id > 0 Then
                    splashScreenManager.SetWaitFormDescription(String.Format("Validando factura {0}{1}.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                    ' This counts the stored flag as it was before SAT was queried, so an invoice
                    ' that was already cancelled in the system is counted even if SAT now reports
                    ' it as vigente.
                    If ComprobanteInfo.IsCancelled Then TotalCanceladosEnSistema += 1
                    Dim xmlDoCFD As New Xml.XmlDocument
                    Dim dsCFD As New DataSet
                    xmlDoCFD.LoadXml(ComprobanteInfo.CFDXML)
                    Dim nr As New System.Xml.XmlNodeReader(xmlDoCFD)
                    ' ReadXml turns the CFDI XML into DataSet tables, and the total sent to SAT is
                    ' read from the "total" column of the first row of the first table.
                    dsCFD.ReadXml(nr)
                    Dim dtCFD As New DataTable
                    Dim Total As Decimal = dsCFD.Tables(0).Rows(0)("total").ToString
                    ' The status query needs issuer RFC, receiver RFC, total and UUID. If it
                    ' returns Nothing, nothing is updated and the row is not counted.
                    Dim cfdiStatus As NOM.CLS_CfdiStatusInfo = DOL.CLS_ComprobanteBAL.GetCfdiStatus(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, Total, ComprobanteInfo.UUID)
                    If cfdiStatus IsNot Nothing Then
                        ComprobanteInfo.FechaActualizacionSAT = Date.Now

                        ' Estado is compared with the name of the enum member Cancelado, so the
                        ' text must match that name exactly. The branch at 68 uses the same test.
                        If cfdiStatus.Estado = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then TotalCanceladosEnSAT += 1
                        ' An empty EsCancelable or EstatusCancelacion from SAT becomes the enum's
                        ' "none" value, and any other text is mapped by CLS_CancelacionCFDI.
                        If cfdiStatus.EsCancelable = "" Then
                            ComprobanteInfo.EsCancelable = CLS_ComprobanteInfo.eEsCancelable.NINGUNO
                        Else
                            Dim EsCancelable As CLS_ComprobanteInfo.eEsCancelable
                            EsCancelable = DOL.CLS_CancelacionCFDI.GetEnumEsCancelable(cfdiStatus.EsCancelable)
                            ComprobanteInfo.EsCancelable = EsCancelable
                        End If
                        If cfdiStatus.EstatusCancelacion = "" Then
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                        Else
                            Dim EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion
                            EstatusCancelacion = DOL.CLS_CancelacionCFDI.GetEnumEstatusCancelacion(cfdiStatus.EstatusCancelacion)
                            ComprobanteInfo.EstatusCancelacion = EstatusCancelacion
                        End If
                        Dim msgCanceladoEnZalrevik As String = String.Empty
                        If cfdiStatus.Estado = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado.ToString Then
                            ComprobanteInfo.isCancelledSAT = True
                            ComprobanteInfo.IsCancelled = True
                            ' A Date compared with Nothing tests for the default date, so an
                            ' existing cancellation date is kept and only a missing one is set to
                            ' now.
                            If ComprobanteInfo.CancelledOn = Nothing Then
                                ComprobanteInfo.CancelledOn = Date.Now
                            End If
                            ' The date prompt appears only when no SAT cancellation date is stored
                            ' yet, so rows validated again later do not ask a second time.
                            If ComprobanteInfo.CancelledOnSAT = Nothing Then
                                ' The wait form is closed first so it does not cover the modal
                                ' input box.
                                If splashScreenManager.IsSplashFormVisible Then splashScreenManager.CloseWaitForm()
                                Dim ProjectVariableBAL As New BLL.CLS_ProjectVariableBAL
                                ' These project variables give the accounting period that is open.
                                ' The chosen date must fall in that year and month.
                                Dim MesProceso As Integer = CInt(ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue)
                                Dim AnioProceso As Integer = CInt(ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue)
                                Dim ArgXtraInputBox As New XtraInputBoxArgs
                                ArgXtraInputBox.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True
                                ArgXtraInputBox.Caption = "Fecha cancelación SAT"
                                ArgXtraInputBox.DefaultButtonIndex = 0
                                ' Args_Showing renames the input box buttons to "Mas tarde" and
                                ' "Aceptar".
                                AddHandler ArgXtraInputBox.Showing, AddressOf Args_Showing
                                Dim DateEdit1 As New DateEdit : DateEdit1.Properties.Mask.EditMask = "MMMM d, yyyy"
                                ArgXtraInputBox.Editor = DateEdit1
                                ArgXtraInputBox.DefaultResponse = Date.Now
                                Dim Flag As Boolean = False
                                Dim fecha As Date
                                While Flag = False
                                    ArgXtraInputBox.Prompt = String.Format("<b>DOCUMENTO CANCELADO</b><br><br><b>Serie:</b> {0} <b>Folio:</b> {1}<br><br>Seleccionar la fecha en la que el SAT cancelo el documento, esta fecha se usara para contabilizar la cancelación en el mes contable. <br><br> Contabilidad del sistema en proceso Año: {2} Mes: {3}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, AnioProceso, MesProceso)
                                    fecha = XtraInputBox.Show(ArgXtraInputBox)
                                    ' A result of Nothing, for example after "Mas tarde", leaves
                                    ' both loops with Flag still False, so CancelledOnSAT stays
                                    ' empty.
                                    If fecha = Nothing Then Exit While
                                    While Flag = False
                                        ' Worked example: the open period is year 2024, month 3,
                                        ' and the user picks a day in month 4. The year matches
                                        ' but the month does not, so the conflict message appears.
                                        If fecha.Year <> AnioProceso OrElse fecha.Month <> MesProceso Then
                                            Dim Args As New XtraMessageBoxArgs()
                                            Args.Caption = "Conflicto"
                                            Args.Text = "La fecha seleccionada no va de acuerdo a la contabilidad en proceso, ¿Desea abrir la contabilidad de un mes diferente?"
                                            Args.Buttons = {DialogResult.Yes, DialogResult.No}
                                            Dim Result As DialogResult = XtraMessageBox.Show(Args)
                                            If Result = Windows.Forms.DialogResult.Yes Then
                                                ' "Yes" opens the period form modally and then reads
                                                ' the period again, and the inner loop checks the
                                                ' same date against the new period. "No" leaves only
                                                ' the inner loop, so the outer loop shows the date
                                                ' prompt again.
                                                Execute_Cierres("APERTURA")
                                                MesProceso = CInt(ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue)
                                                AnioProceso = CInt(ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue)
                                            Else
                                                Exit While
                                            End If
                                        Else
                                            Flag = True
                                        End If
                                    End While
                                End While
                                If Flag = True Then
                                    ' The date is stored only once it matches the open period.
                                    ComprobanteInfo.CancelledOnSAT = fecha
                                End If
                            End If
                            ' UpdateInZalrevik takes ComprobanteInfo ByRef and replaces it with a
                            ' copy reloaded from storage. The checks on 117 and 118 therefore read
                            ' the reloaded values, not the ones set above.
                            If ComprobanteManager.SetComprobanteEmitidoVigente(ComprobanteInfo) > 0 Then UpdateInZalrevik(ComprobanteManager, ComprobanteInfo)
                            If ComprobanteInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then UpdateInCancelaNET(ComprobanteInfo)
                            ' Posting happens only when automatic CxC accounting is on, SAT marks
                            ' the invoice cancelled, and a SAT cancellation date exists. If the
                            ' user chose "Mas tarde" at the prompt, nothing is posted.
                            If gGeneralConfig.CxCContabilizaAutomatica AndAlso ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.CancelledOnSAT <> Nothing Then
                                If Not splashScreenManager.IsSplashFormVisible Then splashScreenManager.ShowWaitForm()
                                splashScreenManager.SetWaitFormCaption("Espere un momento...")
                                splashScreenManager.SetWaitFormDescription(String.Format("Contabilizando cancelación {0}{1}.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                                Dim CancelacionBAL As New DOL.CLS_CancelacionCFDI
                                CancelacionBAL.ContabilizarCancelacion(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                            End If
                        ElseIf cfdiStatus.Estado.Trim.ToUpper.Equals("VIGENTE") Then
                            ' A vigente status from SAT clears both cancelled flags, which undoes
                            ' an earlier cancellation in the system.
                            If ComprobanteInfo.isCancelledSAT OrElse ComprobanteInfo.IsCancelled Then
                                ComprobanteInfo.isCancelledSAT = False
                                ComprobanteInfo.IsCancelled = False
                            End If
                            If ComprobanteManager.SetComprobanteEmitidoVigente(ComprobanteInfo) > 0 Then UpdateInZalrevik(ComprobanteManager, ComprobanteInfo)
                            If ComprobanteInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then UpdateInCancelaNET(ComprobanteInfo)
                        Else
                            ' Any Estado other than Cancelado or VIGENTE (compared after trimming
                            ' and upper-casing) counts as not found in SAT.
                            TotalNoEncontradoSAT += 1
                        End If
                        If splashScreenManager.IsSplashFormVisible Then splashScreenManager.CloseWaitForm()
                    End If
                End If
            Next
            ' The counts are shown only after every row has been processed. An exception on any
            ' row skips this message.
            MessageBox.Show(String.Concat(String.Concat(String.Concat("El proceso de valicación ha finalizado, se encontraron: " & vbNewLine, TotalCanceladosEnSAT.ToString, " comprobantes cancelados en SAT." & vbNewLine), TotalCanceladosEnSistema.ToString, " comprobantes cancelados en el Sistema." & vbNewLine), TotalNoEncontradoSAT.ToString, " comprobantes NO encontrados en el SAT." & vbNewLine), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' Only the message is kept in the new exception, prefixed with the method name, so the
            ' original stack trace and type are lost to callers.
            Throw New Exception(String.Format("ValidateEstatusOnSAT: {0}", ex.Message))
        Finally
            ' Closes the wait form even when the loop stopped with an exception.
            If splashScreenManager.IsSplashFormVisible Then splashScreenManager.CloseWaitForm()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the invoice before syncing with Zalrevik, so Zalrevik sees the saved state. The
    ''' caller's reference then points to the reloaded object.
    ''' </summary>
    Private Sub UpdateInZalrevik(ByRef m_ComprobanteBAL As DOL.CLS_ComprobanteBAL, ByRef m_ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            m_ComprobanteInfo = m_ComprobanteBAL.GetComprobante(m_ComprobanteInfo.UUID)
            ActualizaEnZalrevik(m_ComprobanteInfo)
            ' CanceladoEnZalrevik is a form field read after ActualizaEnZalrevik returns. Whatever
            ' value it holds at that moment is the one saved.
            m_ComprobanteInfo.IsCancelledInZalrevik = CanceladoEnZalrevik
            ' Saves the Zalrevik flag on the reloaded invoice.
            m_ComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(m_ComprobanteInfo)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateInZalrevik: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the invoice's current cancellation status and EsCancelable into its CancelaNET
    ''' cancellation record and sets Estatus to VIGENTE or CANCELADO.
    ''' </summary>
    Private Sub UpdateInCancelaNET(m_ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            Dim m_FacturasCancelacion_BAL As New DOL.CLS_FacturasCancelacion_BAL
            Dim m_FacturasCancelacion_Info As NOM.CLS_FacturasCancelacion_Info = m_FacturasCancelacion_BAL.GetCancelacionInfo(m_ComprobanteInfo.UUID)
            ' Invoices with no cancellation record are left alone without error.
            If m_FacturasCancelacion_Info Is Nothing Then Exit Sub
            m_FacturasCancelacion_Info.EstatusCancelacion = m_ComprobanteInfo.EstatusCancelacion
            m_FacturasCancelacion_Info.EsCancelable = m_ComprobanteInfo.EsCancelable
            Dim IsCancelled As Boolean = DOL.CLS_CancelacionCFDI.IsCancelled(m_FacturasCancelacion_Info.EstatusCancelacion)
            ' Estatus defaults to VIGENTE and becomes CANCELADO only when IsCancelled accepts the
            ' copied EstatusCancelacion.
            m_FacturasCancelacion_Info.Estatus = "VIGENTE"
            If IsCancelled Then
                ' FechaCancelacion is set to the current time on every call that finds a cancelled
                ' status, so a later check moves it forward.
                m_FacturasCancelacion_Info.FechaCancelacion = Now()
                m_FacturasCancelacion_Info.Estatus = "CANCELADO"
            End If
            m_FacturasCancelacion_BAL.UpdateEstatusCancelacion(m_FacturasCancelacion_Info)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateInCancelaNET: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Handles Showing for the SAT date input box. It gives the dialog the form's icon and sets the
    ''' Cancel and OK captions, and expects the form to be an XtraForm with both buttons present.
    ''' </summary>
    Private Sub Args_Showing(ByVal sender As Object, ByVal e As XtraMessageShowingArgs)
        CType(e.Form, XtraForm).Icon = Me.Icon
        e.Buttons(DialogResult.Cancel).Text = "Mas tarde"
        e.Buttons(DialogResult.OK).Text = "Aceptar"
    End Sub

    ''' <summary>
    ''' Opens the period form for the Polizas section in the mode given by TipoDeProceso. The
    ''' parameter has no declared type, so it is taken as Object.
    ''' </summary>
    Private Function Execute_Cierres(ByVal TipoDeProceso) As Boolean
        Try
            Dim AccountingSystemBAL As New BLL.CLS_AccountingSystemBAL
            ' The accounting system is looked up under CxC first, then SINF, then CxP. If all
            ' three are missing, no form is shown and the function still returns True.
            Dim AccountingSystemInfo As BEL.CLS_AccountingSystemInfo = AccountingSystemBAL.GetEntityObjects("CxC")
            If AccountingSystemInfo Is Nothing Then AccountingSystemInfo = AccountingSystemBAL.GetEntityObjects("SINF")
            If AccountingSystemInfo Is Nothing Then AccountingSystemInfo = AccountingSystemBAL.GetEntityObjects("CxP")
            If AccountingSystemInfo IsNot Nothing Then
                ' Clave is overwritten with "Polizas" before the object is passed to the form,
                ' whichever key was used to find it.
                AccountingSystemInfo.Clave = "Polizas"
                With New PPO.xEBD220010()
                    .AccountingSystemInfo = AccountingSystemInfo
                    .ProgramName = "Polizas"
                    .SectionName = "Polizas"
                    .TipoDeProceso = TipoDeProceso
                    ' ShowDialog blocks until the user closes the form, so the caller reads the
                    ' period variables only after any change is saved.
                    .ShowDialog()
                End With
            End If
            Return True
        Catch ex As Exception
            ' Errors are shown here and turned into False instead of being thrown.
            ' ValidateEstatusOnSAT ignores this return value and reads the period again either
            ' way.
            MessageBox.Show("Execute_Cierres: " + ex.Message)
            Return False
        End Try
    End Function

    Private Sub ContablilizarCancelacion(FolioSerie As String, FolioNumber As String)
        Dim splashScreenManager As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), False, False)
        Dim CancelacionBAL As New DOL.CLS_CancelacionCFDI
    End Sub

    ''' <summary>
    ''' Maps a month name to 1 through 12, ignoring case, and returns 0 for any name not listed.
    ''' Example: "Marzo" becomes "marzo" and returns 3.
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
            Case Else : Return 0
        End Select
    End Function

    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBAL As New DOL.CLS_PermissionBAL
            ' FacturakPermissions is indexed by fixed positions, and each ribbon button takes the
            ' flag at its own index. If the permission lookup returns Nothing, the buttons keep
            ' their current state.
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak
            If FacturakPermissions Is Nothing Then Exit Sub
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

        Catch ex As Exception
            ' Errors are shown to the user and not thrown, so the form keeps opening with whatever
            ' buttons were already set.
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    Private Sub VerifyExtraColumnsAndModulesConfiguration()
        Try
            ' With no general configuration, or an Id of zero or less, every column and group
            ' keeps its designer default.
            If gGeneralConfig Is Nothing OrElse gGeneralConfig.Id <= 0 Then Return
            ' Plain CFD invoices have no UUID or stamping date, so those columns and the Zalrevik
            ' group are hidden.
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Then
                UUIDGridColumn.Visible = False
                FechaTimbradoGridColumn.Visible = False
                ZalrevikRibbonPageGroup.Visible = False
            End If
            ' Runs after the CFD check, so a Zalrevik project id shows the group again even for
            ' CFD.
            If gGeneralConfig.IdZalrevikProject > 0 Then
                IdZalrevikProject = gGeneralConfig.IdZalrevikProject
                ZalrevikRibbonPageGroup.Visible = True
            Else
                ' Without a Zalrevik project the Zalrevik column is hidden, but the group keeps
                ' whatever visibility the CFD check left.
                IsInZalrevikGridColumn.Visible = False
            End If
            ' The digitizer group and its button are switched together, so they are always both
            ' shown or both hidden.
            If gGeneralConfig.IsDigitalizadorFacturak Then
                DigitalizadorRibbonPageGroup.Visible = True
                DigitalizacionBarButtonItem.Visibility = BarItemVisibility.Always
            Else
                DigitalizadorRibbonPageGroup.Visible = False
                DigitalizacionBarButtonItem.Visibility = BarItemVisibility.Never
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsAndModulesConfiguration: {0}", ex.Message))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Reads FieldsOperation, a list of entries separated by "|". Each entry is a source field,
    ''' optionally followed by "&amp;" and a target name. For each entry it adds a SQL select
    ''' fragment to Campos and CamposSimples and a currency grid column.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            FieldOperation = gGeneralConfig.FieldsOperation
            If FieldOperation <> "" Then
                ' Worked example: "Importe & Total|Saldo" splits into "Importe & Total" and
                ' "Saldo". If Campos starts empty, it becomes "Importe as Total,Saldo", and two
                ' columns, Total and Saldo, are added.
                Dim ListOfExtraColumns As String() = FieldOperation.Split("|")
                For I As Integer = 0 To ListOfExtraColumns.Count - 1
                    Dim ColumnCxc As New DevExpress.XtraGrid.Columns.GridColumn
                    Dim DatosDeCampoCxc As String() = ListOfExtraColumns(I).Split("&")
                    If DatosDeCampoCxc Is Nothing OrElse DatosDeCampoCxc.Length <= 0 Then Continue For
                    Dim CampoOrigen As String = "", CampoDestino As String = "", LabelCampo As String = ""
                    CampoOrigen = DatosDeCampoCxc(0).Trim
                    If DatosDeCampoCxc.Length > 1 Then
                        CampoDestino = DatosDeCampoCxc(1).Trim
                        ' When a target is given, it also serves as the caption. Otherwise the
                        ' source name is used for field, alias and caption.
                        LabelCampo = DatosDeCampoCxc(1).Trim
                    Else
                        CampoDestino = CampoOrigen
                        LabelCampo = CampoOrigen
                    End If


                    ' An empty source, such as from a trailing "|", adds nothing, and the column
                    ' built for it is dropped.
                    If Not String.IsNullOrEmpty(CampoOrigen) Then
                        If DatosDeCampoCxc.Length > 1 Then
                            ' Campos and CamposSimples are appended to from their current values
                            ' and not reset here, so calling this method again repeats the
                            ' fragments.
                            Campos += String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), CampoOrigen, CampoDestino)
                            CamposSimples += String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), CampoDestino)
                        Else
                            Campos += String.Format("{0}{1}", IIf(Campos = "", "", ","), CampoOrigen)
                            CamposSimples += String.Format("{0}FE_Operation.{1}", IIf(Campos = "", "", ","), CampoOrigen)
                        End If

                        ColumnCxc.FieldName = CampoDestino
                        ColumnCxc.Caption = LabelCampo
                        ' Every extra column is formatted as currency with two decimals, both in
                        ' cells and in its summary.
                        ColumnCxc.SummaryItem.DisplayFormat = "{0:c2}"
                        ColumnCxc.DisplayFormat.FormatString = "{0:c2}"
                        ColumnCxc.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                        InvoicesGridView.Columns.Add(ColumnCxc)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraColumnsOfOperation: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Hides both policy folio columns when the "eConfigGral" book cannot be found, and leaves them
    ''' unchanged otherwise.
    ''' </summary>
    Private Sub SetCxcColumns()
        Try
            'se verifica que exista el libro de cuentas por 
            If New CLS_Book().GetBook("eConfigGral") Is Nothing Then
                GridColumnCxcFolioPoliza.Visible = False
                GridColumnCxcFolioPolizaCanc.Visible = False
            End If
        Catch ex As Exception
            ' Errors are shown and not thrown, so a failed book lookup leaves both columns
            ' visible.
            MessageBox.Show(String.Format("SetCxcColumns: {0}", ex.Message))
        End Try
    End Sub

End Class
