' Backs a general-configuration form. The flag properties pick the window title and carry a
' project, and the Activated handler fills every picker from enums and business-layer tables, then
' loads the saved CLS_GeneralConfigInfo and attaches it to the controls. The handler runs its body
' once, guarded by bStart, and keeps bEnableEvents false while it fills controls. Lists are filled
' before their SelectedIndex is set from the stored config, because those indexes point into the
' lists. Some controls are data-bound to the config object and others get values copied once, so
' only the bound ones write edits back.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.CORE
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Reads and writes straight through to m_IsValidaNet; if set before activation, the handler
    ''' gives the window the ValidaNET title.
    ''' </summary>
    Public Property IsValidaNet As Boolean
        Get
            Return m_IsValidaNet
        End Get
        Set(value As Boolean)
            m_IsValidaNet = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_IsReciboNet; when true, activation uses the ReciboNET title and can lock
    ''' the production checkbox.
    ''' </summary>
    Public Property IsRecibonet As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

    Private Sub xFEC670011_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus, so bStart makes setup one-shot;
        ' repeating it would add duplicate list items, and DataBindings.Add throws on a second
        ' binding of the same control property.
        If Not Me.bStart Then Return
        Me.bStart = False
        ' If bEnableEvents is already false, setup is skipped entirely; otherwise it stays false
        ' until the Finally block sets it back to true.
        If Not Me.bEnableEvents Then Return
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Me.FormNameBarStaticItem.Caption = Me.Name


        ' When both flags are set the ReciboNET title wins because it is assigned second.
        If IsValidaNet Then Me.Text = "Configuración General de ValidaNET"
        If IsRecibonet Then Me.Text = "Configuración General de ReciboNET"

        Try
            Dim oSeriePAGBAL As New BusinessLayer.CLS_SerieBAL
            ' Each row's Series column becomes a choice; the saved default is later written to the
            ' editor's Text, so it can show a value that is not in this list.
            Dim dtSeriePAG As DataTable = oSeriePAGBAL.GetSeriesPAG()

            For Each row As DataRow In dtSeriePAG.Rows
                Me.SeriesPAGComboBoxEdit.Properties.Items.Add(row("Series"))
            Next

            ' Selection is later made by matching CFDVersion.ToString() against these text items,
            ' so the items must be the enum names.
            Me.CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString)
            Me.CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)

            'Cargando la lista de Formatos de esta versión de eFacturas
            Dim processList() As String
            ' Enum names are added in declaration order, and the stored integer is later used
            ' directly as SelectedIndex, so positions match only while the enum values run 0, 1, 2
            ' in that order.
            processList = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessPrefacturas))
            If Not processList Is Nothing AndAlso processList.Length > 0 Then
                For Each process As String In processList
                    Me.ImportProcessComboBoxEdit.Properties.Items.Add(process)
                Next
            End If

            Dim listaPSECFDI() As String
            listaPSECFDI = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.ePSECFDI))
            If Not listaPSECFDI Is Nothing AndAlso listaPSECFDI.Length > 0 Then
                For Each lpsecfdi As String In listaPSECFDI
                    Me.PSECFDIComboBoxEdit.Properties.Items.Add(lpsecfdi)
                    ' The same enum fills both the issuing and the query selector; each keeps its
                    ' own index.
                    Me.PSECFDIConsultasComboBoxEdit.Properties.Items.Add(lpsecfdi)
                Next
            End If


            Dim ListaROAL() As String
            ListaROAL = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eFeedBackProcessValNet))
            For Each lroal As String In ListaROAL
                Me.ComboRetroalimentacion.Properties.Items.Add(lroal)
            Next

            Dim oCtaPagoDefaultBAL As New CLS_CuentaPagoBAL
            Dim dt As DataTable
            ' dt is kept for later: after the config loads, it decides whether to preselect the
            ' only account.
            dt = oCtaPagoDefaultBAL.GetSimpleHelpTable
            If Not dt Is Nothing Then
                Me.CuentaPagoDefaultLookUpEdit.Properties.DataSource = dt
                ' Value is column 3 and display column 2, taken by position, so the help table's
                ' column order matters; the preselection below also reads column 3.
                Me.CuentaPagoDefaultLookUpEdit.Properties.ValueMember = dt.Columns(3).ColumnName
                Me.CuentaPagoDefaultLookUpEdit.Properties.DisplayMember = dt.Columns(2).ColumnName
            End If

            Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL
            Me.GeneralConfigInfo = oGeneralConfigBAL.LoadGeneralConfiguracion

            ' Loading may return Nothing; a new default instance is then used so every binding
            ' below has a target.
            If GeneralConfigInfo Is Nothing Then GeneralConfigInfo = New CLS_GeneralConfigInfo

            Dim views As DataTable = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable()
            Dim oBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' Looks up the book by its fixed name; if it is absent, the fixed-invoice lookup gets
            ' no data source.
            Dim FacturasFijasBook As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = oBookBAL.GetBook("eFact_FacturasFijas")


            If Not FacturasFijasBook Is Nothing Then
                Dim FacturasFijasId As Integer = FacturasFijasBook.TemplateId
                Dim FacturasFijasView As DataTable = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable(FacturasFijasBook.Id)
                Me.FacturasFijasLookUpEdit.Properties.DataSource = FacturasFijasView
                ' Column 1 is shown and column 0 is the value that the binding below stores in
                ' IdVistaFacturasFijas.
                Me.FacturasFijasLookUpEdit.Properties.DisplayMember = FacturasFijasView.Columns(1).ColumnName
                Me.FacturasFijasLookUpEdit.Properties.ValueMember = FacturasFijasView.Columns(0).ColumnName
            End If


            ' When exactly one payment account exists and none is saved, that account is
            ' preselected. Its value is taken from column 3 of that row.
            If Not dt Is Nothing AndAlso dt.Rows.Count = 1 AndAlso String.IsNullOrEmpty(GeneralConfigInfo.CuentaPagoDefault) Then
                GeneralConfigInfo.CuentaPagoDefault = dt.Rows(0).Item(3).ToString.Trim
            End If

            ' Selects by text, which matches because the items were added with the same ToString
            ' names.
            Me.CFDVersionComboBoxEdit.SelectedItem = GeneralConfigInfo.CFDVersion.ToString()
            ' Example: a stored ImportProcessPrefacturas of 1 selects the second enum name added
            ' above.
            Me.ImportProcessComboBoxEdit.SelectedIndex = GeneralConfigInfo.ImportProcessPrefacturas

            ' These bindings show the config values and write edits back on validation; property
            ' names are strings, so renaming a property on CLS_GeneralConfigInfo breaks them only
            ' at run time.
            Me.FhaCFDsCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "MostrarFhaGenerarCFD")
            Me.ModoAgenciaAutoCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ModoAgenciasAuto")
            Me.PSECFDIComboBoxEdit.SelectedIndex = GeneralConfigInfo.PSECFDI
            Me.PSECFDIConsultasComboBoxEdit.SelectedIndex = GeneralConfigInfo.PSECFDIconsultas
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

            ' These values are copied once, not bound, so edits here reach GeneralConfigInfo only
            ' if other code reads the controls back.
            Me.ChkIsAutoSendAcuse.Checked = GeneralConfigInfo.IsAutoSendAcuse
            Me.chkEnviarAlGenerar.Checked = GeneralConfigInfo.SeEnviaAlGenerar
            Me.chkImprimirAlGenerar.Checked = GeneralConfigInfo.SeImprimeAlGenerar
            Me.CierresDiariosCheckEdit.Checked = GeneralConfigInfo.CierreDiarioActivo
            Me.IdProyectoHistrorialButtonEdit.Text = GeneralConfigInfo.IdProjectHistorial
            Me.ConservarNombreCheckEdit.Checked = GeneralConfigInfo.ConservaNombreOriginal
            Me.SeEnviaCCCheckEdit.Checked = GeneralConfigInfo.SeEnviaCC
            Me.AppendTaxAlwaysCheckEdit.Checked = GeneralConfigInfo.AppendTaxAlways
            Me.HideExchangeRateCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "HideExchangeRateXML")

            ' Shows the tax-regime item whenever the machine clock's year is 2012 or later.
            If Now.Year >= 2012 Then Me.RegimenFiscalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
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
            ' The binding has already pushed the loaded format into Text, so the checkbox is
            ' ticked exactly when a format name is stored.
            Me.chkFormatOutputName.Checked = IIf(txtFormatOutputName.Text <> String.Empty, True, False)
            Me.ComboRetroalimentacion.SelectedIndex = GeneralConfigInfo.FeedBackProcess

            'Llenado de las interfaces
            Dim lstProcedure As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)
            Dim oProcedurePAN As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL

            lstProcedure = oProcedurePAN.GetEntityLists("ValInterna")

            ' The empty first item allows choosing none, so procedure names start at index 1.
            Me.ValInternaTextEdit.Properties.Items.Add("")
            For Each item In lstProcedure
                Me.ValInternaTextEdit.Properties.Items.Add(item.Name)
            Next

            If GeneralConfigInfo.ValInterna <> "" Then
                ' ValInterna is stored as text and converted to an integer index here; with the
                ' blank first item, a stored "1" selects the first procedure name.
                Me.ValInternaTextEdit.SelectedIndex = GeneralConfigInfo.ValInterna
            End If

            Me.ValidarSoloEnSATCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidarSoloEnSAT")
            ' Bound after the single-account preselection so the lookup shows that value.
            Me.CuentaPagoDefaultLookUpEdit.DataBindings.Add("EditValue", GeneralConfigInfo, "CuentaPagoDefault")
            Me.ListaImportTextEdit.DataBindings.Add("Text", GeneralConfigInfo, "ValListas")

            ' Either offered version enables automatic accounting and shows the default payment
            ' account; any other stored version leaves them as the designer set them.
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Or GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                Me.CxCContabilizaAutomaticaCheckEdit.Enabled = True
                Me.CuentaPagoDefaultLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            End If

            'Seccion para complementos de pago
            If String.IsNullOrEmpty(GeneralConfigInfo.SeriePAGDefault) Then GeneralConfigInfo.SeriePAGDefault = "PAG"
            Me.PAGLayoutControlItem33.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Me.SeriesPAGComboBoxEdit.Text = GeneralConfigInfo.SeriePAGDefault

            ' TipoPagoClientes is a string; when empty it gets the Seleccione member, converted
            ' implicitly, and is later used as a SelectedIndex.
            If String.IsNullOrEmpty(GeneralConfigInfo.TipoPagoClientes) Then GeneralConfigInfo.TipoPagoClientes = CLS_GeneralConfigInfo.eTipoClientePago.Seleccione
            Dim listaTipoClientePago() As String
            listaTipoClientePago = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eTipoClientePago))
            If Not listaTipoClientePago Is Nothing AndAlso listaTipoClientePago.Length > 0 Then
                For Each ltcp As String In listaTipoClientePago
                    Me.TipoPagoComboBoxEdit.Properties.Items.Add(ltcp)
                Next
            End If
            Me.TipoPagoComboBoxEdit.SelectedIndex = GeneralConfigInfo.TipoPagoClientes
            Me.CorreosPagoTextEdit.Text = GeneralConfigInfo.CorreosPago

            ' EnProduccionInicial keeps the production flag as loaded, before the user can toggle
            ' the bound checkbox.
            EnProduccionInicial = GeneralConfigInfo.CFDIEnProduccion
            If IsRecibonet Then
                ' For ReciboNET, once production is on, the checkbox is disabled so it cannot be
                ' switched back from this form.
                If GeneralConfigInfo.CFDIEnProduccion Then
                    EnProduccionCheckEdit.Enabled = False
                End If
            End If

        Catch ex As Exception
            ' Any failure stops the remaining setup, leaving later controls unfilled, and is shown
            ' with the handler name as prefix.
            MessageBox.Show(String.Format("xFEC670011_Activated: {0}", ex.Message))
        Finally
            ' Runs on success and failure alike, so the message, events and cursor are restored
            ' either way.
            Me.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Plain wrapper over m_Project; the activation handler does not read it.
    ''' </summary>
    Public Property Project As CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(value As CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property

End Class
