' Loads the general invoicing configuration into this settings form the first time the form is
' activated, and provides a routine that installs a satellite serial key through a license dialog.
' The Activated handler fills each list control before selecting in it, then loads a
' GeneralConfigInfo object and either binds controls to its properties or copies its values into
' them. The bStart and bEnableEvents flags, shared with the rest of the partial class, stop the
' loading from running twice and are reset in Finally. InstallSerialKey finds the project locally
' or through the license service, asks for a key in a modal dialog, and registers an accepted key
' both through the service and locally.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Partial Public Class xFEC670011
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Variables Privadas "
#End Region


    ''' <summary>
    ''' Runs its body only on the first activation, because bStart is cleared at once. A second run
    ''' would call DataBindings.Add again for the same control properties, and Windows Forms rejects
    ''' a duplicate binding on a property.
    ''' </summary>
    Private Sub xFEC670011_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If bStart Then
            bStart = False
            If bEnableEvents Then
                ' bEnableEvents stays False for the whole load and is set back to True in Finally,
                ' even when loading fails.
                bEnableEvents = False
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Me.FormNameBarStaticItem.Caption = Me.Name
                    ' When both IsValidaNet and IsRecibonet are true, the ReciboNET caption wins
                    ' because it is assigned last.
                    If Me.IsValidaNet Then
                        Me.Text = "Configuración General de ValidaNET"
                    End If
                    If Me.IsRecibonet Then
                        Me.Text = "Configuración General de ReciboNET"
                    End If
                    Dim objSerieBAL As New MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                    Dim SeriesPAG As DataTable = objSerieBAL.GetSeriesPAG()
                    For Each row As DataRow In SeriesPAG.Rows
                        SeriesPAGComboBoxEdit.Properties.Items.Add(row.Item("Series"))
                    Next
                    ' Only the CFDI33 and CFDI40 versions are offered, so a loaded CFDVersion
                    ' outside these two finds no item to select.
                    CFDVersionComboBoxEdit.Properties.Items.Add(EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString())
                    CFDVersionComboBoxEdit.Properties.Items.Add(EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString())
                    ' Enum.GetNames returns names ordered by underlying value, so SelectedIndex
                    ' can later be set to the enum value directly. This holds only while the enum
                    ' values run 0, 1, 2 with no gaps.
                    Dim items() As String = System.Enum.GetNames(GetType(EntityObjects.Facturak.CLS_GeneralConfigInfo.eImportProcessPrefacturas))
                    If items IsNot Nothing AndAlso items.Length > 0 Then
                        For Each item As String In items
                            Me.ImportProcessComboBoxEdit.Properties.Items.Add(item)
                        Next
                    End If
                    Dim itemsPSE() As String = System.Enum.GetNames(GetType(EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI))
                    If itemsPSE IsNot Nothing AndAlso itemsPSE.Length > 0 Then
                        For Each item As String In itemsPSE
                            ' Both PSE combos receive the same list, so one enum value can index
                            ' either of them.
                            Me.PSECFDIComboBoxEdit.Properties.Items.Add(item)
                            Me.PSECFDIConsultasComboBoxEdit.Properties.Items.Add(item)
                        Next
                    End If
                    Dim itemsRetroalimentacion() As String = System.Enum.GetNames(GetType(EntityObjects.Facturak.CLS_GeneralConfigInfo.eFeedBackProcessValNet))
                    For Each item As String In itemsRetroalimentacion
                        Me.ComboRetroalimentacion.Properties.Items.Add(item)
                    Next

                    'Poblamos los DropDown de Datos Adicionales
                    Dim objCuentaPagoBAL As New MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_CuentaPagoBAL
                    Dim dtCuentaPago As DataTable = objCuentaPagoBAL.GetSimpleHelpTable()
                    If dtCuentaPago IsNot Nothing Then
                        Me.CuentaPagoDefaultLookUpEdit.Properties.DataSource = dtCuentaPago
                        Me.CuentaPagoDefaultLookUpEdit.Properties.ValueMember = dtCuentaPago.Columns.Item(3).ColumnName
                        Me.CuentaPagoDefaultLookUpEdit.Properties.DisplayMember = dtCuentaPago.Columns.Item(2).ColumnName
                    End If

                    Dim objGeneralConfigBAL As New MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                    ' A missing saved configuration is replaced by a new default object, so the
                    ' code below can read GeneralConfigInfo without checking for Nothing.
                    GeneralConfigInfo = objGeneralConfigBAL.LoadGeneralConfiguracion()
                    If GeneralConfigInfo Is Nothing Then
                        GeneralConfigInfo = New MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
                    End If
                    Dim Vista As DataTable
                    Vista = MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable
                    Dim objBookBAL As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim booktmp As MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = objBookBAL.GetBook("eFact_FacturasFijas")
                    ' If the book is not found, the fixed-invoice lookup gets no data source, but
                    ' it is still bound to IdVistaFacturasFijas further down.
                    If booktmp IsNot Nothing Then
                        Dim IdTemplateTmp As Integer = booktmp.TemplateId
                        Dim IdBookTmp As Integer = booktmp.Id
                        Dim Vista1 As DataTable
                        Vista1 = MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable(booktmp.Id)
                        Me.FacturasFijasLookUpEdit.Properties.DataSource = Vista1
                        ' Shows column 1 of the view table and stores column 0 as the value
                        ' written to IdVistaFacturasFijas.
                        Me.FacturasFijasLookUpEdit.Properties.DisplayMember = Vista1.Columns(1).ColumnName
                        Me.FacturasFijasLookUpEdit.Properties.ValueMember = Vista1.Columns(0).ColumnName
                    End If
                    If CuentaPagoDefaultLookUpEdit IsNot Nothing AndAlso dtCuentaPago IsNot Nothing AndAlso dtCuentaPago.Rows.Count = 1 AndAlso String.IsNullOrEmpty(GeneralConfigInfo.CuentaPagoDefault) Then
                        GeneralConfigInfo.CuentaPagoDefault = dtCuentaPago.Rows(0).Item(3).ToString.Trim
                    End If

                    Me.CFDVersionComboBoxEdit.SelectedItem = GeneralConfigInfo.CFDVersion.ToString
                    ' Selection by index, relying on the enum ordering noted above.
                    Me.ImportProcessComboBoxEdit.SelectedIndex = GeneralConfigInfo.ImportProcessPrefacturas
                    ' Properties added through DataBindings are written back into
                    ' GeneralConfigInfo when the user edits the control. The values assigned
                    ' directly further down are only copied in, so saving them has to read the
                    ' controls.
                    Me.FhaCFDsCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "MostrarFhaGenerarCFD")
                    Me.ModoAgenciaAutoCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ModoAgenciasAuto")
                    Me.PSECFDIComboBoxEdit.SelectedIndex = CType(GeneralConfigInfo.PSECFDI, Integer)
                    Me.PSECFDIConsultasComboBoxEdit.SelectedIndex = CType(GeneralConfigInfo.PSECFDIconsultas, Integer)
                    Me.EnProduccionCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "CFDIEnProduccion")
                    Me.UserNameTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "UserName")
                    Me.PasswordTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "Password")


                    Me.ImportInputDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportInputDirectory")
                    Me.ImportedDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportedDirectory")
                    Me.OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", GeneralConfigInfo, "OldDaysAllowedForImport")
                    Me.AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "AllowImportUnauthorized")
                    Me.ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ImportCFDIdentity")
                    Me.CheckEditWebService.DataBindings.Add("Checked", GeneralConfigInfo, "ValidateforWebService")
                    Me.SpinEditNoDecimalesCFD.DataBindings.Add("Value", GeneralConfigInfo, "NoDecimalesCFD")
                    Me.RegimenFiscalTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "RegimenFiscal")

                    ' These are one-way copies. Changing these check boxes does not update
                    ' GeneralConfigInfo by itself.
                    Me.ChkIsAutoSendAcuse.Checked = GeneralConfigInfo.IsAutoSendAcuse
                    Me.chkEnviarAlGenerar.Checked = GeneralConfigInfo.SeEnviaAlGenerar
                    Me.chkImprimirAlGenerar.Checked = GeneralConfigInfo.SeImprimeAlGenerar
                    Me.CierresDiariosCheckEdit.Checked = GeneralConfigInfo.CierreDiarioActivo
                    ' IdProjectHistorial is shown as text in a button edit and is not bound.
                    Me.IdProyectoHistrorialButtonEdit.Text = CType(GeneralConfigInfo.IdProjectHistorial, String)
                    Me.ConservarNombreCheckEdit.Checked = GeneralConfigInfo.ConservaNombreOriginal
                    Me.SeEnviaCCCheckEdit.Checked = GeneralConfigInfo.SeEnviaCC
                    Me.AppendTaxAlwaysCheckEdit.Checked = GeneralConfigInfo.AppendTaxAlways
                    Me.HideExchangeRateCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "HideExchangeRateXML")
                    'RegimenFiscal
                    If Now.Year >= 2012 Then
                        Me.RegimenFiscalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    End If

                    Me.IdIntegradorTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "IdIntegrador")
                    Me.ValidateXMLCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidateXMLforWebService")
                    Me.CxCContabilizaAutomaticaCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "CxCContabilizaAutomatica")
                    Me.GuardarPDFCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "SavePDFInDB")
                    Me.FieldsOperationTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "FieldsOperation")
                    Me.SerieNCAnticipoTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "SerieNCAnticipo")
                    Me.FacturasFijasLookUpEdit.DataBindings.Add("EditValue", GeneralConfigInfo, "IdVistaFacturasFijas")
                    Me.ProjectIdButtonEdit1.DataBindings.Add("EditValue", GeneralConfigInfo, "IdZalrevikProject")
                    Me.SINFIdTextEdit.DataBindings.Add("EditValue", GeneralConfigInfo, "IdSINFProject")
                    Me.chkDigitalizadorFacturak.DataBindings.Add("Checked", GeneralConfigInfo, "IsDigitalizadorFacturak")
                    Me.chkDigitalizadorValidaNET.DataBindings.Add("Checked", GeneralConfigInfo, "IsDigitalizadorValidaNET")
                    Me.Send2ZalrevikCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "IsAutomaticSending2Zalrevik")
                    Me.txtFormatOutputName.DataBindings.Add("Text", GeneralConfigInfo, "FormatOutputName")
                    ' Turns the check box on whenever the bound output-name format is not empty,
                    ' for example "{Serie}{Folio}" gives True and "" gives False.
                    Me.chkFormatOutputName.Checked = IIf(txtFormatOutputName.Text <> String.Empty, True, False)
                    Me.ComboRetroalimentacion.SelectedIndex = CType(GeneralConfigInfo.FeedBackProcess, Integer)

                    Dim List As New List(Of MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)
                    Dim objBal As New MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                    ' A blank entry goes first so that index 0 means no internal validation and
                    ' the procedures start at index 1.
                    List = objBal.GetEntityLists("ValInterna")
                    Me.ValInternaTextEdit.Properties.Items.Add("")
                    For Each item As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo In List
                        Me.ValInternaTextEdit.Properties.Items.Add(item.Name)
                    Next
                    ' The stored ValInterna is converted and used as an index into this list,
                    ' which is counted with the leading blank entry.
                    If GeneralConfigInfo.ValInterna <> "" Then
                        Me.ValInternaTextEdit.SelectedIndex = GeneralConfigInfo.ValInterna
                    End If
                    Me.ValidarSoloEnSATCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidarSoloEnSAT")
                    Me.CuentaPagoDefaultLookUpEdit.DataBindings.Add("EditValue", GeneralConfigInfo, "CuentaPagoDefault")

                    Me.ListaImportTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "ValListas")
                    ' The automatic receivables option and the default payment account are enabled
                    ' only for CFDI33 and CFDI40.
                    If GeneralConfigInfo.CFDVersion = EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or GeneralConfigInfo.CFDVersion = EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Me.CxCContabilizaAutomaticaCheckEdit.Enabled = True
                        Me.CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    End If
                    ' "PAG" is the fallback payment series. It is written into the configuration,
                    ' not only into the editor.
                    If String.IsNullOrEmpty(GeneralConfigInfo.SeriePAGDefault) Then GeneralConfigInfo.SeriePAGDefault = "PAG"

                    Me.PAGLayoutControlItem33.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    ' Assigned through Text rather than SelectedItem, so a saved series that is
                    ' missing from the list loaded earlier still appears.
                    Me.SeriesPAGComboBoxEdit.Text = GeneralConfigInfo.SeriePAGDefault

                    If String.IsNullOrEmpty(GeneralConfigInfo.TipoPagoClientes) Then GeneralConfigInfo.TipoPagoClientes = EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.General
                    Dim itemsTipoPago() As String = System.Enum.GetNames(GetType(MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago))
                    If itemsTipoPago IsNot Nothing AndAlso itemsTipoPago.Length > 0 Then
                        For Each item As String In itemsTipoPago
                            Me.TipoPagoComboBoxEdit.Properties.Items.Add(item)
                        Next
                    End If
                    Me.TipoPagoComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.TipoPagoClientes)
                    Me.CorreosPagoTextEdit.Text = GeneralConfigInfo.CorreosPago

                    ' Keeps the production flag as it was when loaded, so later code can compare
                    ' it with the current check box.
                    Me.EnProduccionInicial = GeneralConfigInfo.CFDIEnProduccion
                    ' In ReciboNET, once production mode is on it is shown locked and cannot be
                    ' switched back from this form.
                    If Me.IsRecibonet AndAlso GeneralConfigInfo.CFDIEnProduccion Then
                        Me.EnProduccionCheckEdit.Enabled = False
                    End If

                Catch ex As Exception
                    ' Any load error is shown with the handler name as a prefix. Controls filled
                    ' before the error keep their values.
                    MessageBox.Show(String.Format("{0}: {1}", "xFEC670011_Activated", ex.Message))
                Finally
                    Me.SetProgramMessage()
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#Region "INSTALL SERIAL KEY"
    ''' <summary>
    ''' Wraps the m_Project field. InstallSerialKey fills it from the local system or from the
    ''' license service.
    ''' </summary>
    Public Property Project() As MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(ByVal value As MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the license service client that InstallSerialKey creates and also hands to the license
    ''' dialog.
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy

    ''' <summary>
    ''' Returns True once a project exists and the dialog closes with OK, whether or not a key was
    ''' accepted. It returns False when the dialog is cancelled, when no project is found, or when
    ''' an exception occurs, since the function's default Boolean value is False.
    ''' </summary>
    Private Function InstallSerialKey() As Boolean
        Try
            Me.LicenseServiceProxy = New CLS_LicenseServiceProxy
            ' The service is activated before it is used, both for the project lookup below and
            ' inside the dialog that shares this proxy.
            Me.LicenseServiceProxy.LicenseServiceActive()

            Dim Project As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' The project is first looked up locally by CONFIG.ProjectCode, and the license
            ' service is asked only if that lookup returns Nothing.
            Me.Project = Project.GetProjectFromSys(CONFIG.ProjectCode)

            If Me.Project Is Nothing Then
                Me.Project = Me.LicenseServiceProxy.GetProject(CONFIG.ProjectCode)
            End If

            If Me.Project IsNot Nothing Then
                Dim SerialKey As String = ""
                ' The dialog gets the same proxy and is disposed by Using, including on the early
                ' Return False.
                Using frmLicencia As New xCNC250010 With {.LicenseServiceProxy = Me.LicenseServiceProxy, .Text = String.Format("Instalación de {0}", "Facturak")}

                    With frmLicencia

                        .InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
                        .ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Facturak"
                        .ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.producto-sat.example/"
                        .LimitarDemo = True

                        ' Owned by the containing form. Cancelling ends the install with False and
                        ' nothing is registered.
                        If .ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
                            ' An OK result with a key that fails validation leaves SerialKey
                            ' empty, so registration below is skipped while the function still
                            ' returns True.
                            If .ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                                SerialKey = .SerialKey
                            End If
                        Else
                            Return False
                        End If

                    End With
                End Using

                'Registramos la llave secreta en el archivo local...
                Me.SetProgramMessage("Registramos localmente la licencia...")
                ' The proxy is created again only if it was cleared while the dialog was open.
                If Not String.IsNullOrEmpty(SerialKey) Then
                    If Me.LicenseServiceProxy Is Nothing Then
                        Me.LicenseServiceProxy = New CLS_LicenseServiceProxy
                        Me.LicenseServiceProxy.LicenseServiceActive()
                    End If
                    ' The key is registered twice: with the license service under the project Id,
                    ' then locally through SatelliteBAL. Both use the program code "Facturak".
                    Me.LicenseServiceProxy.RegisterSatelliteSerialKey(Me.Project.Id, "Facturak", SerialKey)

                    Dim SatelliteBAL As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                    SatelliteBAL.RegisterSatelliteSerialKey("Facturak", SerialKey)
                End If
                Return True
            Else
                ' Reached when neither the local lookup nor the license service finds the project.
                ' The function then ends with its default False.
                MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
            End If
        Catch ex As Exception
            ' Exceptions are only shown to the user, and the result is False.
            MessageBox.Show(ex.Message)
        Finally
            ' Restores the program message, the cursor and bEnableEvents on every path, including
            ' the early Return.
            Me.SetProgramMessage()
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Function

#End Region


End Class
