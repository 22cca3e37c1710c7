' Fills and shows the general configuration form the first time it is activated, and installs a
' satellite serial key through the license service. On first activation the handler fills the
' combo boxes from the business layer and from enum names, then loads GeneralConfigInfo (or a new
' default one). It then connects each editor to that object, either with a two-way data binding or
' with a one-time copy of the value. InstallSerialKey finds the project, asks the user for a key
' in a dialog, and registers the key both remotely and locally. Both methods share the
' bEnableEvents flag, the cursor and the program message, and reset them in their Finally blocks.
Imports DevExpress.XtraEditors.Controls.Localization
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports DevExpress.XtraEditors

Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' Activated fires each time the form regains focus, so the bStart flag limits the loading to
    ''' the first activation.
    ''' </summary>
    Private Sub xFEC670011_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        If (bStart) Then

            ' bStart is cleared before the bEnableEvents check, so if events are disabled on the
            ' first activation the loading is skipped from then on.
            bStart = False
            If (Not bEnableEvents) Then
                Exit Sub
            End If

            ' Events stay suppressed while controls are filled and bound, so change handlers do
            ' not react to values being loaded; the Finally block turns them back on.
            bEnableEvents = False

            Cursor = System.Windows.Forms.Cursors.WaitCursor

            FormNameBarStaticItem.Caption = Name

            ' If both IsValidaNet and IsRecibonet are true, the ReciboNET caption wins because it
            ' is set second.
            If IsValidaNet Then
                Me.Text = "Configuración General de ValidaNET"
            End If

            If IsRecibonet Then
                Me.Text = "Configuración General de ReciboNET"
            End If

            Try
                'SeriesPaig
                Dim dt As DataTable = New BusinessLayer.CLS_SerieBAL().GetSeriesPAG
                For Each row As DataRow In dt.Rows
                    SeriesPAGComboBoxEdit.Properties.Items.Add(row("Series"))
                Next

                ' Only this one version name is added, so the SelectedItem assignment below can
                ' match an item only when the stored version is CFDI33.
                Me.CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)
                'Importacion Prefacturas
                Dim namesArr() As String =
               [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessPrefacturas))
                ' Enum.GetNames returns names ordered by their underlying value, so the item at
                ' index n names the member whose value is n only while the values run 0, 1, 2…
                ' with no gaps.
                If (namesArr IsNot Nothing) AndAlso (namesArr.Length > 0) Then
                    For Each name As String In namesArr
                        Me.ImportProcessComboBoxEdit.Properties.Items.Add(name)
                    Next
                End If

                Dim namesArr2() As String =
               [Enum].GetNames(GetType(CLS_GeneralConfigInfo.ePSECFDI))
                If (namesArr2 IsNot Nothing) AndAlso (namesArr2.Length > 0) Then
                    ' Both PSE combos get the same list, so one enum value indexes either of them.
                    For Each name As String In namesArr2
                        Me.PSECFDIComboBoxEdit.Properties.Items.Add(name)
                        Me.PSECFDIConsultasComboBoxEdit.Properties.Items.Add(name)
                    Next
                End If

                Dim arrFeedBackProcess() As String =
                    [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eFeedBackProcessValNet))

                For Each FeedBackProcess As String In arrFeedBackProcess
                    Me.ComboRetroalimentacion.Properties.Items.Add(FeedBackProcess)
                Next


                ' A Nothing result is replaced by a fresh default object, so every later binding
                ' has a non-null source.
                Dim bal As New BusinessLayer.CLS_GeneralConfigBAL
                GeneralConfigInfo = bal.LoadGeneralConfiguracion

                If IsNothing(GeneralConfigInfo) Then
                    GeneralConfigInfo = New CLS_GeneralConfigInfo
                End If

                CLS_View.GetSimpleHelpTable()
                Dim tableBook As CLS_BookInfo = New CLS_Book().GetBook("eFact_FacturasFijas")
                If tableBook IsNot Nothing Then
                    Dim idView As Integer = tableBook.TemplateId
                    ' The help table is expected to have at least two columns: column 0 supplies
                    ' the stored value and column 1 the text shown.
                    Dim dtView As DataTable = CLS_View.GetSimpleHelpTable(tableBook.Id)
                    Me.FacturasFijasLookUpEdit.Properties.DataSource = dtView
                    Me.FacturasFijasLookUpEdit.Properties.DisplayMember = dtView.Columns(1).ColumnName
                    Me.FacturasFijasLookUpEdit.Properties.ValueMember = dtView.Columns(0).ColumnName
                End If

                CFDVersionComboBoxEdit.SelectedItem = GeneralConfigInfo.CFDVersion.ToString
                ' Index assignments like this one need the items added above to exist first; for
                ' example, a stored value of 1 selects the second enum name.
                Me.ImportProcessComboBoxEdit.SelectedIndex = GeneralConfigInfo.ImportProcessPrefacturas


                ' DataBindings writes edits straight back to GeneralConfigInfo, while the plain
                ' assignments further down copy the value once, so those controls must be read
                ' back separately before saving.
                FhaCFDsCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "MostrarFhaGenerarCFD")
                ModoAgenciaAutoCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ModoAgenciasAuto")
                PSECFDIComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.PSECFDI)
                PSECFDIConsultasComboBoxEdit.SelectedIndex = CInt(GeneralConfigInfo.PSECFDIconsultas)
                EnProduccionCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "CFDIEnProduccion")
                UserNameTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "UserName")
                PasswordTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "Password")
                Me.ImportInputDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportInputDirectory")
                Me.ImportedDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportedDirectory")
                Me.OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", GeneralConfigInfo, "OldDaysAllowedForImport")
                Me.AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "AllowImportUnauthorized")
                Me.ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ImportCFDIdentity")
                Me.CheckEditWebService.DataBindings.Add("Checked", GeneralConfigInfo, "ValidateforWebService")

                Me.SpinEditNoDecimalesCFD.DataBindings.Add("Value", GeneralConfigInfo, "NoDecimalesCFD")

                Me.RegimenFiscalTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "RegimenFiscal")

                ' These checkboxes are set by value rather than bound, so changing them does not
                ' touch GeneralConfigInfo until other code copies them back.
                ChkIsAutoSendAcuse.Checked = GeneralConfigInfo.IsAutoSendAcuse
                chkEnviarAlGenerar.Checked = GeneralConfigInfo.SeEnviaAlGenerar
                chkImprimirAlGenerar.Checked = GeneralConfigInfo.SeImprimeAlGenerar
                CierresDiariosCheckEdit.Checked = GeneralConfigInfo.CierreDiarioActivo
                IdProyectoHistrorialButtonEdit.Text = GeneralConfigInfo.IdProjectHistorial
                ConservarNombreCheckEdit.Checked = GeneralConfigInfo.ConservaNombreOriginal
                SeEnviaCCCheckEdit.Checked = GeneralConfigInfo.SeEnviaCC
                AppendTaxAlwaysCheckEdit.Checked = GeneralConfigInfo.AppendTaxAlways
                Me.HideExchangeRateCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "HideExchangeRateXML")

                ' The fiscal-regime item is made visible whenever the current year is 2012 or
                ' later.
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

                txtFormatOutputName.DataBindings.Add("Text", GeneralConfigInfo, "FormatOutputName")
                ' The checkbox is ticked exactly when the text box is non-empty after the binding
                ' on the previous line is added.
                chkFormatOutputName.Checked = IIf(txtFormatOutputName.Text <> String.Empty, True, False)
                ComboRetroalimentacion.SelectedIndex = CInt(GeneralConfigInfo.FeedBackProcess)

                Dim _ValInternas = New List(Of CLS_ProceduresDbInfo)
                _ValInternas = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL().GetEntityLists("ValInterna")
                ' A blank first entry lets a configuration without a validation procedure show as
                ' empty, and it shifts every procedure name one index down.
                ValInternaTextEdit.Properties.Items.Add("")
                For Each procedureInfo As CLS_ProceduresDbInfo In _ValInternas
                    ValInternaTextEdit.Properties.Items.Add(procedureInfo.Name)
                Next

                If GeneralConfigInfo.ValInterna <> "" Then
                    ValInternaTextEdit.SelectedIndex = GeneralConfigInfo.ValInterna
                End If
                Me.ValidarSoloEnSATCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidarSoloEnSAT")
                Me.CuentaPagoButtonEdit.DataBindings.Add("EditValue", GeneralConfigInfo, "CuentaPagoDefault")
                Me.ListaImportTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "ValListas")

                ' The automatic-accounting checkbox is only ever enabled here, for CFDI32 or
                ' CFDI33; for any other version it keeps its designer state.
                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    CxCContabilizaAutomaticaCheckEdit.Enabled = True
                End If
                If String.IsNullOrEmpty(GeneralConfigInfo.SeriePAGDefault) Then
                    ' The default series is written back into the configuration object, so "PAG"
                    ' is what gets saved unless the user changes it.
                    GeneralConfigInfo.SeriePAGDefault = "PAG"
                End If

                Me.PAGLayoutControlItem33.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                ' The series is shown through Text rather than a binding, which also allows a
                ' value that is not among the loaded series items.
                Me.SeriesPAGComboBoxEdit.Text = GeneralConfigInfo.SeriePAGDefault

                If String.IsNullOrEmpty(CInt(GeneralConfigInfo.TipoPagoClientes)) Then
                    GeneralConfigInfo.TipoPagoClientes = CLS_GeneralConfigInfo.eTipoClientePago.AutoDeterminar 'Forzamos Val 0
                End If
                Dim strTipoPagoList() As String =
                         [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eTipoClientePago))
                If (strTipoPagoList IsNot Nothing) AndAlso (strTipoPagoList.Length > 0) Then
                    ' Items must be added before the SelectedIndex assignment below, which maps
                    ' the enum value to its position, for example AutoDeterminar forced to 0
                    ' selects the first name.
                    For Each name As String In strTipoPagoList
                        TipoPagoComboBoxEdit.Properties.Items.Add(name)
                    Next
                End If
                TipoPagoComboBoxEdit.SelectedIndex = GeneralConfigInfo.TipoPagoClientes

                CorreosPagoTextEdit.Text = GeneralConfigInfo.CorreosPago

                ' The production flag as it was at load time is kept apart from the bound value,
                ' which the checkbox may change afterwards.
                EnProduccionInicial = GeneralConfigInfo.CFDIEnProduccion
                ' In ReciboNET, once the configuration is in production the checkbox is locked, so
                ' the flag cannot be turned off from this form.
                If IsRecibonet AndAlso GeneralConfigInfo.CFDIEnProduccion Then
                    Me.EnProduccionCheckEdit.Enabled = False
                End If


            Catch ex As Exception
                ' Exit Sub still runs the Finally block, so the cursor and event flag are restored
                ' after an error too.
                MessageBox.Show($"xFEC670011_Activated: {ex.Message}") : Exit Sub
            Finally
                SetProgramMessage("")

                bEnableEvents = True
                Cursor = System.Windows.Forms.Cursors.Default
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Holds the project found by InstallSerialKey, either from the local system or from the
    ''' license service.
    ''' </summary>
    Public Property Project() As CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(c As CLS_ProjectInfo)
            m_Project = c
        End Set
    End Property

    ''' <summary>
    ''' InstallSerialKey replaces this proxy on each call and hands the same instance to the key
    ''' dialog.
    ''' </summary>
    Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return _LicenseServiceProxy
        End Get
        Set(ByVal Value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            _LicenseServiceProxy = Value
        End Set
    End Property

    Private Function InstallSerialKey() As Boolean
        Try
            ' A new proxy is created and activated on every call before any project lookup.
            LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            LicenseServiceProxy.LicenseServiceActive()

            Dim ChkNetProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            ' The local system is checked first; the license service is asked only when no local
            ' project exists.
            Project = ChkNetProject.GetProjectFromSys(PROCNASA.GLOBAL.CONFIG.ProjectCode)

            If (Project Is Nothing) Then
                Project = LicenseServiceProxy.GetProject(PROCNASA.GLOBAL.CONFIG.ProjectCode)
            End If


            If Not Project Is Nothing Then

                Dim SerialKey As String = ""

                Dim frm As New WinForms.Chk_Net.Forms.xCNC250010
                frm.LicenseServiceProxy = LicenseServiceProxy

                frm.Text = String.Format("Instalación de {0}", "Facturak")

                ' The dialog is disposed at the end of the Using block, so the serial key must be
                ' read inside it.
                Using frm
                    With frm
                        .InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
                        .ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Facturak"
                        .ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.producto.example/"
                        .LimitarDemo = True

                        ' Cancelling or closing the dialog returns False without registering
                        ' anything, and the Finally block still runs.
                        If (.ShowDialog(FindForm()) = DialogResult.OK) Then

                            ' If the user confirms but the key is not valid, SerialKey stays
                            ' empty, registration is skipped and the function still returns True.
                            If (.ValidateSatelliteSerialKeyXtraUserControl1.IsValid) Then
                                SerialKey = .SerialKey
                            End If

                        Else
                            Return False
                        End If

                    End With
                End Using

                SetProgramMessage("Registramos localmente la licencia...")

                If Not String.IsNullOrEmpty(SerialKey) Then
                    ' The proxy is rebuilt and activated if it has become Nothing by this point,
                    ' so the remote registration always has an active proxy.
                    If (LicenseServiceProxy Is Nothing) Then
                        LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                        LicenseServiceProxy.LicenseServiceActive()
                    End If

                    ' The key is registered with the license service under the project Id and then
                    ' stored locally, in that order, so a failure in the remote call throws before
                    ' the local record is written.
                    LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, "Facturak", SerialKey)

                    Dim ChkNetSatellite As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                    ChkNetSatellite.RegisterSatelliteSerialKey("Facturak", SerialKey)
                End If

                Return True

            Else
                ' A missing project, like any exception, falls out of the Try without a Return, so
                ' the function returns the default False.
                MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' The message, cursor and event flag are reset whatever the outcome, including the
            ' early Return False.
            SetProgramMessage("")

            Cursor = System.Windows.Forms.Cursors.Default

            bEnableEvents = True
        End Try
    End Function

End Class
