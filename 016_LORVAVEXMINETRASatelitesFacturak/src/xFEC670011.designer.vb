Partial Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC670011))
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip18 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip19 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip20 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip21 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip22 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip23 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip24 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PrincipalRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.PSECFDIConsultasComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CorreosPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TipoPagoComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SeriesPAGComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.AppendTaxAlwaysCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SerieNCAnticipoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.FeedBackProcessSimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.ComboRetroalimentacion = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ListaImportTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RegimenFiscalTextEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.CuentaPagoDefaultLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.ValidarSoloEnSATCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SeEnviaCCCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ConservarNombreCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.chkImprimirAlGenerar = New DevExpress.XtraEditors.CheckEdit()
        Me.chkEnviarAlGenerar = New DevExpress.XtraEditors.CheckEdit()
        Me.ChkIsAutoSendAcuse = New DevExpress.XtraEditors.CheckEdit()
        Me.chkFormatOutputName = New DevExpress.XtraEditors.CheckEdit()
        Me.txtFormatOutputName = New DevExpress.XtraEditors.TextEdit()
        Me.FieldsOperationTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.GuardarPDFCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.FacturasFijasLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.CxCContabilizaAutomaticaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButtonConfigPAC = New DevExpress.XtraEditors.SimpleButton()
        Me.ValidateXMLCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportCFDIdentityCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AllowImportUnauthorizedCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OldDaysAllowedForImportSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.HideExchangeRateCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportedDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImportInputDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.IdIntegradorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EnProduccionCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.PSECFDIComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ModoAgenciaAutoCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CFDVersionComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SpinEditNoDecimalesCFD = New DevExpress.XtraEditors.SpinEdit()
        Me.FhaCFDsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportProcessComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CheckEditWebService = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButtonConfig = New DevExpress.XtraEditors.SimpleButton()
        Me.ValInternaTextEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportProcessLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.SimpleLabelItem2 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.PSECFDILayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem3 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.ImportInputDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportedDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OldDaysAllowedForImportLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FormatOutputNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FormatNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CFDVersionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem10 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem12 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemNoDecimales = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.HideExchangeRateLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem11 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.IdIntegradorLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem13 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem19 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem20 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem15 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem23 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem14 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem18 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem24 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem25 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem26 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CuentaPagoDefaultLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RegimenFiscalLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem28 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem29 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem30 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem31 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem21 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem22 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem32 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PAGLayoutControlItem33 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemTipoClientePago = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem33 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem34 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem4 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.XtraTabControl = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPageGeneral = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPageModulos = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.IdProyectoHistrorialButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.CierresDiariosCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAllowExtraData = New DevExpress.XtraEditors.CheckEdit()
        Me.Send2ZalrevikCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.chkDigitalizadorValidaNET = New DevExpress.XtraEditors.CheckEdit()
        Me.chkDigitalizadorFacturak = New DevExpress.XtraEditors.CheckEdit()
        Me.ProjectIdButtonEdit1 = New DevExpress.XtraEditors.ButtonEdit()
        Me.SINFIdTextEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SimpleLabelItem6 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ProjectIdLayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem7 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem5 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem9 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem16 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem8 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem21 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem22 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem20 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem17 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem9 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem27 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CachedRpt_Fctrk_Retencion1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion()
        Me.CachedRpt_Fctrk_Retencion2 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.PSECFDIConsultasComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CorreosPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoPagoComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeriesPAGComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AppendTaxAlwaysCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SerieNCAnticipoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboRetroalimentacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListaImportTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CuentaPagoDefaultLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidarSoloEnSATCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeEnviaCCCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConservarNombreCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkImprimirAlGenerar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkEnviarAlGenerar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkIsAutoSendAcuse.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkFormatOutputName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFormatOutputName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsOperationTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GuardarPDFCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturasFijasLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CxCContabilizaAutomaticaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateXMLCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HideExchangeRateCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdIntegradorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ModoAgenciaAutoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEditNoDecimalesCFD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FhaCFDsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditWebService.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValInternaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSECFDILayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDaysAllowedForImportLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormatOutputNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormatNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemNoDecimales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HideExchangeRateLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdIntegradorLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CuentaPagoDefaultLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PAGLayoutControlItem33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemTipoClientePago, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl.SuspendLayout()
        Me.XtraTabPageGeneral.SuspendLayout()
        Me.XtraTabPageModulos.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.IdProyectoHistrorialButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CierresDiariosCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllowExtraData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Send2ZalrevikCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDigitalizadorValidaNET.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDigitalizadorFacturak.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectIdButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SINFIdTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectIdLayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationIcon = Nothing
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarLargeButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(946, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(946, 508)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PrincipalRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'PrincipalRibbonPageGroup
        '
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.SaveBarLargeButtonItem)
        Me.PrincipalRibbonPageGroup.Name = "PrincipalRibbonPageGroup"
        Me.PrincipalRibbonPageGroup.Text = "Principal"
        '
        'SaveBarLargeButtonItem
        '
        Me.SaveBarLargeButtonItem.Caption = "Guardar"
        Me.SaveBarLargeButtonItem.Id = 7
        Me.SaveBarLargeButtonItem.ImageOptions.LargeImageIndex = 2
        Me.SaveBarLargeButtonItem.Name = "SaveBarLargeButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Save.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'GeneralLayoutControlGroup
        '
        Me.GeneralLayoutControlGroup.CustomizationFormText = "General"
        Me.GeneralLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControlGroup.Name = "GeneralLayoutControlGroup"
        Me.GeneralLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.GeneralLayoutControlGroup.Size = New System.Drawing.Size(734, 169)
        Me.GeneralLayoutControlGroup.Text = "General"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.PSECFDIConsultasComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.CorreosPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoPagoComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.SeriesPAGComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.AppendTaxAlwaysCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SerieNCAnticipoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.FeedBackProcessSimpleButton1)
        Me.LayoutControl1.Controls.Add(Me.ComboRetroalimentacion)
        Me.LayoutControl1.Controls.Add(Me.ListaImportTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RegimenFiscalTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CuentaPagoDefaultLookUpEdit)
        Me.LayoutControl1.Controls.Add(Me.ValidarSoloEnSATCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SeEnviaCCCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ConservarNombreCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.chkImprimirAlGenerar)
        Me.LayoutControl1.Controls.Add(Me.chkEnviarAlGenerar)
        Me.LayoutControl1.Controls.Add(Me.ChkIsAutoSendAcuse)
        Me.LayoutControl1.Controls.Add(Me.chkFormatOutputName)
        Me.LayoutControl1.Controls.Add(Me.txtFormatOutputName)
        Me.LayoutControl1.Controls.Add(Me.FieldsOperationTextEdit)
        Me.LayoutControl1.Controls.Add(Me.GuardarPDFCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.FacturasFijasLookUpEdit)
        Me.LayoutControl1.Controls.Add(Me.CxCContabilizaAutomaticaCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SimpleButtonConfigPAC)
        Me.LayoutControl1.Controls.Add(Me.ValidateXMLCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportCFDIdentityCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.AllowImportUnauthorizedCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.OldDaysAllowedForImportSpinEdit)
        Me.LayoutControl1.Controls.Add(Me.HideExchangeRateCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportedDirectoryButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportInputDirectoryButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.IdIntegradorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.PasswordTextEdit)
        Me.LayoutControl1.Controls.Add(Me.UserNameTextEdit)
        Me.LayoutControl1.Controls.Add(Me.EnProduccionCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.PSECFDIComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.ModoAgenciaAutoCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.CFDVersionComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.SpinEditNoDecimalesCFD)
        Me.LayoutControl1.Controls.Add(Me.FhaCFDsCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportProcessComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.CheckEditWebService)
        Me.LayoutControl1.Controls.Add(Me.SimpleButtonConfig)
        Me.LayoutControl1.Controls.Add(Me.ValInternaTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1055, 251, 445, 500)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(940, 480)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PSECFDIConsultasComboBoxEdit
        '
        Me.PSECFDIConsultasComboBoxEdit.Location = New System.Drawing.Point(112, 228)
        Me.PSECFDIConsultasComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIConsultasComboBoxEdit.Name = "PSECFDIConsultasComboBoxEdit"
        Me.PSECFDIConsultasComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIConsultasComboBoxEdit.Size = New System.Drawing.Size(163, 20)
        Me.PSECFDIConsultasComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem4.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Interne" & _
    "t"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se soli" & _
    "citarán las consultas, principalmente para la cancelación."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        SuperToolTip2.Items.Add(ToolTipItem4)
        SuperToolTip2.Items.Add(ToolTipTitleItem8)
        Me.PSECFDIConsultasComboBoxEdit.SuperTip = SuperToolTip2
        Me.PSECFDIConsultasComboBoxEdit.TabIndex = 48
        '
        'CorreosPagoTextEdit
        '
        Me.CorreosPagoTextEdit.Location = New System.Drawing.Point(673, 584)
        Me.CorreosPagoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreosPagoTextEdit.Name = "CorreosPagoTextEdit"
        Me.CorreosPagoTextEdit.Size = New System.Drawing.Size(238, 20)
        Me.CorreosPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CorreosPagoTextEdit.TabIndex = 47
        '
        'TipoPagoComboBoxEdit
        '
        Me.TipoPagoComboBoxEdit.Location = New System.Drawing.Point(583, 302)
        Me.TipoPagoComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TipoPagoComboBoxEdit.Name = "TipoPagoComboBoxEdit"
        Me.TipoPagoComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoPagoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TipoPagoComboBoxEdit.Size = New System.Drawing.Size(318, 20)
        Me.TipoPagoComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TipoPagoComboBoxEdit.TabIndex = 46
        '
        'SeriesPAGComboBoxEdit
        '
        Me.SeriesPAGComboBoxEdit.Location = New System.Drawing.Point(583, 278)
        Me.SeriesPAGComboBoxEdit.MenuManager = Me.RibbonControl
        Me.SeriesPAGComboBoxEdit.Name = "SeriesPAGComboBoxEdit"
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.Options.UseForeColor = True
        Me.SeriesPAGComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SeriesPAGComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.SeriesPAGComboBoxEdit.Size = New System.Drawing.Size(50, 20)
        Me.SeriesPAGComboBoxEdit.StyleController = Me.LayoutControl1
        Me.SeriesPAGComboBoxEdit.TabIndex = 45
        '
        'AppendTaxAlwaysCheckEdit
        '
        Me.AppendTaxAlwaysCheckEdit.Location = New System.Drawing.Point(12, 278)
        Me.AppendTaxAlwaysCheckEdit.MenuManager = Me.RibbonControl
        Me.AppendTaxAlwaysCheckEdit.Name = "AppendTaxAlwaysCheckEdit"
        Me.AppendTaxAlwaysCheckEdit.Properties.Caption = "Siempre incluir IVA traslado en XML"
        Me.AppendTaxAlwaysCheckEdit.Size = New System.Drawing.Size(263, 19)
        Me.AppendTaxAlwaysCheckEdit.StyleController = Me.LayoutControl1
        Me.AppendTaxAlwaysCheckEdit.TabIndex = 44
        '
        'SerieNCAnticipoTextEdit
        '
        Me.SerieNCAnticipoTextEdit.Location = New System.Drawing.Point(517, 252)
        Me.SerieNCAnticipoTextEdit.MenuManager = Me.RibbonControl
        Me.SerieNCAnticipoTextEdit.Name = "SerieNCAnticipoTextEdit"
        Me.SerieNCAnticipoTextEdit.Size = New System.Drawing.Size(159, 20)
        Me.SerieNCAnticipoTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "Serie NC Anticipo"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Serie o lista se series a utilizar para la generación de notas de créditos para f" & _
    "acturas relacionadas con anticipos." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ejemplo: NCA o F1-NC1,F2-NC2"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Facturak"
        SuperToolTip7.Items.Add(ToolTipTitleItem9)
        SuperToolTip7.Items.Add(ToolTipItem9)
        SuperToolTip7.Items.Add(ToolTipTitleItem10)
        Me.SerieNCAnticipoTextEdit.SuperTip = SuperToolTip7
        Me.SerieNCAnticipoTextEdit.TabIndex = 43
        '
        'FeedBackProcessSimpleButton1
        '
        Me.FeedBackProcessSimpleButton1.Location = New System.Drawing.Point(644, 394)
        Me.FeedBackProcessSimpleButton1.Name = "FeedBackProcessSimpleButton1"
        Me.FeedBackProcessSimpleButton1.Size = New System.Drawing.Size(77, 22)
        Me.FeedBackProcessSimpleButton1.StyleController = Me.LayoutControl1
        Me.FeedBackProcessSimpleButton1.TabIndex = 42
        Me.FeedBackProcessSimpleButton1.Text = "Configuración"
        '
        'ComboRetroalimentacion
        '
        Me.ComboRetroalimentacion.Location = New System.Drawing.Point(526, 394)
        Me.ComboRetroalimentacion.MenuManager = Me.RibbonControl
        Me.ComboRetroalimentacion.Name = "ComboRetroalimentacion"
        Me.ComboRetroalimentacion.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboRetroalimentacion.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboRetroalimentacion.Size = New System.Drawing.Size(114, 20)
        Me.ComboRetroalimentacion.StyleController = Me.LayoutControl1
        Me.ComboRetroalimentacion.TabIndex = 41
        '
        'ListaImportTextEdit
        '
        Me.ListaImportTextEdit.Location = New System.Drawing.Point(226, 584)
        Me.ListaImportTextEdit.MenuManager = Me.RibbonControl
        Me.ListaImportTextEdit.Name = "ListaImportTextEdit"
        Me.ListaImportTextEdit.Size = New System.Drawing.Size(229, 20)
        Me.ListaImportTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem20.Text = "Listas Negras"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "1 - Incumplidos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2 - Nolocalizados" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3 - Presuntos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4 - Definitivos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5 - Desvirtuaro" & _
    "n" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Ej.: 4,5)"
        ToolTipTitleItem21.LeftIndent = 6
        ToolTipTitleItem21.Text = "RalleNia"
        SuperToolTip18.Items.Add(ToolTipTitleItem20)
        SuperToolTip18.Items.Add(ToolTipItem14)
        SuperToolTip18.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip18.Items.Add(ToolTipTitleItem21)
        Me.ListaImportTextEdit.SuperTip = SuperToolTip18
        Me.ListaImportTextEdit.TabIndex = 40
        '
        'RegimenFiscalTextEdit
        '
        Me.RegimenFiscalTextEdit.Location = New System.Drawing.Point(226, 150)
        Me.RegimenFiscalTextEdit.MenuManager = Me.RibbonControl
        Me.RegimenFiscalTextEdit.Name = "RegimenFiscalTextEdit"
        Me.RegimenFiscalTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RegimenFiscalTextEdit.Properties.MaxLength = 50
        Me.RegimenFiscalTextEdit.Size = New System.Drawing.Size(685, 20)
        Me.RegimenFiscalTextEdit.StyleController = Me.LayoutControl1
        Me.RegimenFiscalTextEdit.TabIndex = 39
        '
        'CuentaPagoDefaultLookUpEdit
        '
        Me.CuentaPagoDefaultLookUpEdit.Location = New System.Drawing.Point(226, 252)
        Me.CuentaPagoDefaultLookUpEdit.MenuManager = Me.RibbonControl
        Me.CuentaPagoDefaultLookUpEdit.Name = "CuentaPagoDefaultLookUpEdit"
        Me.CuentaPagoDefaultLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CuentaPagoDefaultLookUpEdit.Properties.NullText = "[Selecciona una cuenta de pago default]"
        Me.CuentaPagoDefaultLookUpEdit.Size = New System.Drawing.Size(182, 20)
        Me.CuentaPagoDefaultLookUpEdit.StyleController = Me.LayoutControl1
        Me.CuentaPagoDefaultLookUpEdit.TabIndex = 38
        '
        'ValidarSoloEnSATCheckEdit
        '
        Me.ValidarSoloEnSATCheckEdit.Location = New System.Drawing.Point(459, 490)
        Me.ValidarSoloEnSATCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidarSoloEnSATCheckEdit.Name = "ValidarSoloEnSATCheckEdit"
        Me.ValidarSoloEnSATCheckEdit.Properties.Caption = "Validar Solo En el SAT"
        Me.ValidarSoloEnSATCheckEdit.Size = New System.Drawing.Size(452, 19)
        Me.ValidarSoloEnSATCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem22.Text = "Validar Solo En El SAT"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Para que el servicio de validación de facturas sea más rápido puede validar solo" & _
    " que la factura esté en el SAT para considerarla válida y no realizar una valida" & _
    "ción detallada."
        ToolTipTitleItem23.LeftIndent = 6
        ToolTipTitleItem23.Text = "RalleNia"
        SuperToolTip19.Items.Add(ToolTipTitleItem22)
        SuperToolTip19.Items.Add(ToolTipItem15)
        SuperToolTip19.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip19.Items.Add(ToolTipTitleItem23)
        Me.ValidarSoloEnSATCheckEdit.SuperTip = SuperToolTip19
        Me.ValidarSoloEnSATCheckEdit.TabIndex = 37
        '
        'SeEnviaCCCheckEdit
        '
        Me.SeEnviaCCCheckEdit.Location = New System.Drawing.Point(709, 537)
        Me.SeEnviaCCCheckEdit.MenuManager = Me.RibbonControl
        Me.SeEnviaCCCheckEdit.Name = "SeEnviaCCCheckEdit"
        Me.SeEnviaCCCheckEdit.Properties.Caption = "¿Se envía CC?"
        Me.SeEnviaCCCheckEdit.Size = New System.Drawing.Size(91, 19)
        Me.SeEnviaCCCheckEdit.StyleController = Me.LayoutControl1
        Me.SeEnviaCCCheckEdit.TabIndex = 35
        '
        'ConservarNombreCheckEdit
        '
        Me.ConservarNombreCheckEdit.Location = New System.Drawing.Point(511, 513)
        Me.ConservarNombreCheckEdit.MenuManager = Me.RibbonControl
        Me.ConservarNombreCheckEdit.Name = "ConservarNombreCheckEdit"
        Me.ConservarNombreCheckEdit.Properties.Caption = "¿Conservar Nombre Original de XML importado?"
        Me.ConservarNombreCheckEdit.Size = New System.Drawing.Size(250, 19)
        Me.ConservarNombreCheckEdit.StyleController = Me.LayoutControl1
        Me.ConservarNombreCheckEdit.TabIndex = 34
        '
        'chkImprimirAlGenerar
        '
        Me.chkImprimirAlGenerar.Location = New System.Drawing.Point(284, 537)
        Me.chkImprimirAlGenerar.MenuManager = Me.RibbonControl
        Me.chkImprimirAlGenerar.Name = "chkImprimirAlGenerar"
        Me.chkImprimirAlGenerar.Properties.Caption = "Imprimir Factura Después de Generar"
        Me.chkImprimirAlGenerar.Size = New System.Drawing.Size(223, 19)
        Me.chkImprimirAlGenerar.StyleController = Me.LayoutControl1
        Me.chkImprimirAlGenerar.TabIndex = 33
        '
        'chkEnviarAlGenerar
        '
        Me.chkEnviarAlGenerar.Location = New System.Drawing.Point(511, 537)
        Me.chkEnviarAlGenerar.MenuManager = Me.RibbonControl
        Me.chkEnviarAlGenerar.Name = "chkEnviarAlGenerar"
        Me.chkEnviarAlGenerar.Properties.Caption = "Enviar Factura Después de Generar"
        Me.chkEnviarAlGenerar.Size = New System.Drawing.Size(194, 19)
        Me.chkEnviarAlGenerar.StyleController = Me.LayoutControl1
        Me.chkEnviarAlGenerar.TabIndex = 32
        '
        'ChkIsAutoSendAcuse
        '
        Me.ChkIsAutoSendAcuse.Location = New System.Drawing.Point(12, 537)
        Me.ChkIsAutoSendAcuse.MenuManager = Me.RibbonControl
        Me.ChkIsAutoSendAcuse.Name = "ChkIsAutoSendAcuse"
        Me.ChkIsAutoSendAcuse.Properties.Caption = "Enviar Acuse de Cancelación de Forma Automática"
        Me.ChkIsAutoSendAcuse.Size = New System.Drawing.Size(268, 19)
        Me.ChkIsAutoSendAcuse.StyleController = Me.LayoutControl1
        Me.ChkIsAutoSendAcuse.TabIndex = 31
        '
        'chkFormatOutputName
        '
        Me.chkFormatOutputName.Location = New System.Drawing.Point(12, 513)
        Me.chkFormatOutputName.MenuManager = Me.RibbonControl
        Me.chkFormatOutputName.Name = "chkFormatOutputName"
        Me.chkFormatOutputName.Properties.Caption = "Formato [Nombre] archivos exportados"
        Me.chkFormatOutputName.Size = New System.Drawing.Size(232, 19)
        Me.chkFormatOutputName.StyleController = Me.LayoutControl1
        Me.chkFormatOutputName.TabIndex = 24
        '
        'txtFormatOutputName
        '
        Me.txtFormatOutputName.Location = New System.Drawing.Point(248, 513)
        Me.txtFormatOutputName.MenuManager = Me.RibbonControl
        Me.txtFormatOutputName.Name = "txtFormatOutputName"
        Me.txtFormatOutputName.Size = New System.Drawing.Size(259, 20)
        Me.txtFormatOutputName.StyleController = Me.LayoutControl1
        Me.txtFormatOutputName.TabIndex = 25
        '
        'FieldsOperationTextEdit
        '
        Me.FieldsOperationTextEdit.Location = New System.Drawing.Point(550, 126)
        Me.FieldsOperationTextEdit.MenuManager = Me.RibbonControl
        Me.FieldsOperationTextEdit.Name = "FieldsOperationTextEdit"
        Me.FieldsOperationTextEdit.Size = New System.Drawing.Size(207, 20)
        Me.FieldsOperationTextEdit.StyleController = Me.LayoutControl1
        Me.FieldsOperationTextEdit.TabIndex = 30
        '
        'GuardarPDFCheckEdit
        '
        Me.GuardarPDFCheckEdit.Location = New System.Drawing.Point(323, 103)
        Me.GuardarPDFCheckEdit.MenuManager = Me.RibbonControl
        Me.GuardarPDFCheckEdit.Name = "GuardarPDFCheckEdit"
        Me.GuardarPDFCheckEdit.Properties.Caption = "Permitir Guardar PDF de Facturas emitidas"
        Me.GuardarPDFCheckEdit.Size = New System.Drawing.Size(326, 19)
        Me.GuardarPDFCheckEdit.StyleController = Me.LayoutControl1
        Me.GuardarPDFCheckEdit.TabIndex = 29
        '
        'FacturasFijasLookUpEdit
        '
        Me.FacturasFijasLookUpEdit.Location = New System.Drawing.Point(226, 394)
        Me.FacturasFijasLookUpEdit.MenuManager = Me.RibbonControl
        Me.FacturasFijasLookUpEdit.Name = "FacturasFijasLookUpEdit"
        Me.FacturasFijasLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FacturasFijasLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("cve_doc", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("desc_doc", "Nombre")})
        Me.FacturasFijasLookUpEdit.Properties.NullText = "[Seleccione una vista]"
        Me.FacturasFijasLookUpEdit.Size = New System.Drawing.Size(82, 20)
        Me.FacturasFijasLookUpEdit.StyleController = Me.LayoutControl1
        Me.FacturasFijasLookUpEdit.TabIndex = 27
        '
        'CxCContabilizaAutomaticaCheckEdit
        '
        Me.CxCContabilizaAutomaticaCheckEdit.Location = New System.Drawing.Point(326, 80)
        Me.CxCContabilizaAutomaticaCheckEdit.MenuManager = Me.RibbonControl
        Me.CxCContabilizaAutomaticaCheckEdit.Name = "CxCContabilizaAutomaticaCheckEdit"
        Me.CxCContabilizaAutomaticaCheckEdit.Properties.Caption = "CxC Contabilización Automática de Facturas y Notas de Crédito"
        Me.CxCContabilizaAutomaticaCheckEdit.Size = New System.Drawing.Size(327, 19)
        Me.CxCContabilizaAutomaticaCheckEdit.StyleController = Me.LayoutControl1
        Me.CxCContabilizaAutomaticaCheckEdit.TabIndex = 26
        '
        'SimpleButtonConfigPAC
        '
        Me.SimpleButtonConfigPAC.Location = New System.Drawing.Point(412, 204)
        Me.SimpleButtonConfigPAC.Name = "SimpleButtonConfigPAC"
        Me.SimpleButtonConfigPAC.Size = New System.Drawing.Size(264, 22)
        Me.SimpleButtonConfigPAC.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfigPAC.TabIndex = 25
        Me.SimpleButtonConfigPAC.Text = "Configuración [PAC]..."
        '
        'ValidateXMLCheckEdit
        '
        Me.ValidateXMLCheckEdit.Location = New System.Drawing.Point(12, 490)
        Me.ValidateXMLCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidateXMLCheckEdit.Name = "ValidateXMLCheckEdit"
        Me.ValidateXMLCheckEdit.Properties.Caption = "Validar XML por WebService."
        Me.ValidateXMLCheckEdit.Size = New System.Drawing.Size(443, 19)
        Me.ValidateXMLCheckEdit.StyleController = Me.LayoutControl1
        Me.ValidateXMLCheckEdit.TabIndex = 23
        '
        'ImportCFDIdentityCheckEdit
        '
        Me.ImportCFDIdentityCheckEdit.Location = New System.Drawing.Point(12, 467)
        Me.ImportCFDIdentityCheckEdit.MenuManager = Me.RibbonControl
        Me.ImportCFDIdentityCheckEdit.Name = "ImportCFDIdentityCheckEdit"
        Me.ImportCFDIdentityCheckEdit.Properties.Caption = "Importar el proveedor/cliente del documento importado."
        Me.ImportCFDIdentityCheckEdit.Size = New System.Drawing.Size(899, 19)
        Me.ImportCFDIdentityCheckEdit.StyleController = Me.LayoutControl1
        Me.ImportCFDIdentityCheckEdit.TabIndex = 22
        '
        'AllowImportUnauthorizedCheckEdit
        '
        Me.AllowImportUnauthorizedCheckEdit.Location = New System.Drawing.Point(12, 444)
        Me.AllowImportUnauthorizedCheckEdit.MenuManager = Me.RibbonControl
        Me.AllowImportUnauthorizedCheckEdit.Name = "AllowImportUnauthorizedCheckEdit"
        Me.AllowImportUnauthorizedCheckEdit.Properties.Caption = "Permitir importar documentos de proveedores/clientes no registrados."
        Me.AllowImportUnauthorizedCheckEdit.Size = New System.Drawing.Size(899, 19)
        Me.AllowImportUnauthorizedCheckEdit.StyleController = Me.LayoutControl1
        Me.AllowImportUnauthorizedCheckEdit.TabIndex = 21
        '
        'OldDaysAllowedForImportSpinEdit
        '
        Me.OldDaysAllowedForImportSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Location = New System.Drawing.Point(251, 420)
        Me.OldDaysAllowedForImportSpinEdit.MenuManager = Me.RibbonControl
        Me.OldDaysAllowedForImportSpinEdit.Name = "OldDaysAllowedForImportSpinEdit"
        Me.OldDaysAllowedForImportSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OldDaysAllowedForImportSpinEdit.Properties.Mask.EditMask = "n0"
        Me.OldDaysAllowedForImportSpinEdit.Size = New System.Drawing.Size(78, 20)
        Me.OldDaysAllowedForImportSpinEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem24.Text = "Dias de antigüedad permitidos para importación."
        ToolTipItem16.LeftIndent = 6
        ToolTipTitleItem25.LeftIndent = 6
        ToolTipTitleItem25.Text = "Rallenia"
        SuperToolTip20.Items.Add(ToolTipTitleItem24)
        SuperToolTip20.Items.Add(ToolTipItem16)
        SuperToolTip20.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip20.Items.Add(ToolTipTitleItem25)
        Me.OldDaysAllowedForImportSpinEdit.SuperTip = SuperToolTip20
        Me.OldDaysAllowedForImportSpinEdit.TabIndex = 20
        '
        'HideExchangeRateCheckEdit
        '
        Me.HideExchangeRateCheckEdit.Location = New System.Drawing.Point(653, 103)
        Me.HideExchangeRateCheckEdit.MenuManager = Me.RibbonControl
        Me.HideExchangeRateCheckEdit.Name = "HideExchangeRateCheckEdit"
        Me.HideExchangeRateCheckEdit.Properties.Caption = "Omitir Paridad [XML]"
        Me.HideExchangeRateCheckEdit.Size = New System.Drawing.Size(258, 19)
        Me.HideExchangeRateCheckEdit.StyleController = Me.LayoutControl1
        Me.HideExchangeRateCheckEdit.TabIndex = 24
        Me.HideExchangeRateCheckEdit.Visible = False
        '
        'ImportedDirectoryButtonEdit
        '
        Me.ImportedDirectoryButtonEdit.Location = New System.Drawing.Point(188, 370)
        Me.ImportedDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportedDirectoryButtonEdit.Name = "ImportedDirectoryButtonEdit"
        Me.ImportedDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportedDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportedDirectoryButtonEdit.Size = New System.Drawing.Size(723, 20)
        Me.ImportedDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportedDirectoryButtonEdit.TabIndex = 19
        '
        'ImportInputDirectoryButtonEdit
        '
        Me.ImportInputDirectoryButtonEdit.Location = New System.Drawing.Point(225, 346)
        Me.ImportInputDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportInputDirectoryButtonEdit.Name = "ImportInputDirectoryButtonEdit"
        Me.ImportInputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportInputDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportInputDirectoryButtonEdit.Size = New System.Drawing.Size(686, 20)
        Me.ImportInputDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportInputDirectoryButtonEdit.TabIndex = 18
        '
        'IdIntegradorTextEdit
        '
        Me.IdIntegradorTextEdit.Location = New System.Drawing.Point(315, 302)
        Me.IdIntegradorTextEdit.MenuManager = Me.RibbonControl
        Me.IdIntegradorTextEdit.Name = "IdIntegradorTextEdit"
        Me.IdIntegradorTextEdit.Size = New System.Drawing.Size(50, 20)
        Me.IdIntegradorTextEdit.StyleController = Me.LayoutControl1
        Me.IdIntegradorTextEdit.TabIndex = 17
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(184, 302)
        Me.PasswordTextEdit.MenuManager = Me.RibbonControl
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Size = New System.Drawing.Size(50, 20)
        Me.PasswordTextEdit.StyleController = Me.LayoutControl1
        Me.PasswordTextEdit.TabIndex = 16
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(60, 302)
        Me.UserNameTextEdit.MenuManager = Me.RibbonControl
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Size = New System.Drawing.Size(62, 20)
        Me.UserNameTextEdit.StyleController = Me.LayoutControl1
        Me.UserNameTextEdit.TabIndex = 15
        '
        'EnProduccionCheckEdit
        '
        Me.EnProduccionCheckEdit.Location = New System.Drawing.Point(279, 204)
        Me.EnProduccionCheckEdit.MenuManager = Me.RibbonControl
        Me.EnProduccionCheckEdit.Name = "EnProduccionCheckEdit"
        Me.EnProduccionCheckEdit.Properties.Caption = "En Producción"
        Me.EnProduccionCheckEdit.Size = New System.Drawing.Size(129, 19)
        Me.EnProduccionCheckEdit.StyleController = Me.LayoutControl1
        Me.EnProduccionCheckEdit.TabIndex = 14
        '
        'PSECFDIComboBoxEdit
        '
        Me.PSECFDIComboBoxEdit.Location = New System.Drawing.Point(112, 204)
        Me.PSECFDIComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIComboBoxEdit.Name = "PSECFDIComboBoxEdit"
        Me.PSECFDIComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.PSECFDIComboBoxEdit.Size = New System.Drawing.Size(163, 20)
        Me.PSECFDIComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem26.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Interne" & _
    "t"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se soli" & _
    "citará el Timbre Fiscal."
        ToolTipTitleItem27.LeftIndent = 6
        ToolTipTitleItem27.Text = "Rallenia"
        SuperToolTip21.Items.Add(ToolTipTitleItem26)
        SuperToolTip21.Items.Add(ToolTipItem17)
        SuperToolTip21.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip21.Items.Add(ToolTipTitleItem27)
        Me.PSECFDIComboBoxEdit.SuperTip = SuperToolTip21
        Me.PSECFDIComboBoxEdit.TabIndex = 13
        '
        'ModoAgenciaAutoCheckEdit
        '
        Me.ModoAgenciaAutoCheckEdit.Location = New System.Drawing.Point(12, 103)
        Me.ModoAgenciaAutoCheckEdit.MenuManager = Me.RibbonControl
        Me.ModoAgenciaAutoCheckEdit.Name = "ModoAgenciaAutoCheckEdit"
        Me.ModoAgenciaAutoCheckEdit.Properties.Caption = "Activar Validaciones ""Modo Agencia Automotriz""."
        Me.ModoAgenciaAutoCheckEdit.Size = New System.Drawing.Size(307, 19)
        Me.ModoAgenciaAutoCheckEdit.StyleController = Me.LayoutControl1
        Me.ModoAgenciaAutoCheckEdit.TabIndex = 10
        '
        'CFDVersionComboBoxEdit
        '
        Me.CFDVersionComboBoxEdit.Location = New System.Drawing.Point(82, 32)
        Me.CFDVersionComboBoxEdit.MenuManager = Me.RibbonControl
        Me.CFDVersionComboBoxEdit.Name = "CFDVersionComboBoxEdit"
        Me.CFDVersionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CFDVersionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CFDVersionComboBoxEdit.Size = New System.Drawing.Size(371, 20)
        Me.CFDVersionComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem28.Text = "Versión CFD"
        ToolTipItem18.LeftIndent = 6
        ToolTipTitleItem29.LeftIndent = 6
        ToolTipTitleItem29.Text = "Rallenia"
        SuperToolTip22.Items.Add(ToolTipTitleItem28)
        SuperToolTip22.Items.Add(ToolTipItem18)
        SuperToolTip22.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip22.Items.Add(ToolTipTitleItem29)
        Me.CFDVersionComboBoxEdit.SuperTip = SuperToolTip22
        Me.CFDVersionComboBoxEdit.TabIndex = 5
        '
        'SpinEditNoDecimalesCFD
        '
        Me.SpinEditNoDecimalesCFD.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Location = New System.Drawing.Point(226, 126)
        Me.SpinEditNoDecimalesCFD.MenuManager = Me.RibbonControl
        Me.SpinEditNoDecimalesCFD.Name = "SpinEditNoDecimalesCFD"
        Me.SpinEditNoDecimalesCFD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEditNoDecimalesCFD.Properties.Mask.EditMask = "n0"
        Me.SpinEditNoDecimalesCFD.Properties.MaxLength = 1
        Me.SpinEditNoDecimalesCFD.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Size = New System.Drawing.Size(93, 20)
        Me.SpinEditNoDecimalesCFD.StyleController = Me.LayoutControl1
        ToolTipTitleItem30.Text = "Número de decimales"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Seleccione el número de decimales que contendrá el archivo XML al momento de gene" & _
    "rar su CFD."
        ToolTipTitleItem31.LeftIndent = 6
        ToolTipTitleItem31.Text = "Rallenia"
        SuperToolTip23.Items.Add(ToolTipTitleItem30)
        SuperToolTip23.Items.Add(ToolTipItem19)
        SuperToolTip23.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip23.Items.Add(ToolTipTitleItem31)
        Me.SpinEditNoDecimalesCFD.SuperTip = SuperToolTip23
        Me.SpinEditNoDecimalesCFD.TabIndex = 11
        '
        'FhaCFDsCheckEdit
        '
        Me.FhaCFDsCheckEdit.Location = New System.Drawing.Point(12, 80)
        Me.FhaCFDsCheckEdit.MenuManager = Me.RibbonControl
        Me.FhaCFDsCheckEdit.Name = "FhaCFDsCheckEdit"
        Me.FhaCFDsCheckEdit.Properties.Caption = "Mostrar y permitir elegir Fecha de Facturacion al Emitir CFD."
        Me.FhaCFDsCheckEdit.Size = New System.Drawing.Size(310, 19)
        Me.FhaCFDsCheckEdit.StyleController = Me.LayoutControl1
        Me.FhaCFDsCheckEdit.TabIndex = 8
        '
        'ImportProcessComboBoxEdit
        '
        Me.ImportProcessComboBoxEdit.Location = New System.Drawing.Point(226, 56)
        Me.ImportProcessComboBoxEdit.MenuManager = Me.RibbonControl
        Me.ImportProcessComboBoxEdit.Name = "ImportProcessComboBoxEdit"
        Me.ImportProcessComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ImportProcessComboBoxEdit.Size = New System.Drawing.Size(291, 20)
        Me.ImportProcessComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem32.Text = "Proceso de importación de prefacturas"
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = "Con esta opción usted elige cual de los procesos de importación estándar desea im" & _
    "portar las prefacturas. Esto le facilitaría el proceso de captura de la informac" & _
    "ión."
        ToolTipTitleItem33.LeftIndent = 6
        ToolTipTitleItem33.Text = "Rallenia"
        SuperToolTip24.Items.Add(ToolTipTitleItem32)
        SuperToolTip24.Items.Add(ToolTipItem20)
        SuperToolTip24.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip24.Items.Add(ToolTipTitleItem33)
        Me.ImportProcessComboBoxEdit.SuperTip = SuperToolTip24
        Me.ImportProcessComboBoxEdit.TabIndex = 6
        '
        'CheckEditWebService
        '
        Me.CheckEditWebService.Enabled = False
        Me.CheckEditWebService.Location = New System.Drawing.Point(657, 80)
        Me.CheckEditWebService.MenuManager = Me.RibbonControl
        Me.CheckEditWebService.Name = "CheckEditWebService"
        Me.CheckEditWebService.Properties.Caption = "Validar Sellos Digitales y Folios por WebService."
        Me.CheckEditWebService.Size = New System.Drawing.Size(254, 19)
        Me.CheckEditWebService.StyleController = Me.LayoutControl1
        Me.CheckEditWebService.TabIndex = 9
        Me.CheckEditWebService.Visible = False
        '
        'SimpleButtonConfig
        '
        Me.SimpleButtonConfig.Location = New System.Drawing.Point(521, 54)
        Me.SimpleButtonConfig.Name = "SimpleButtonConfig"
        Me.SimpleButtonConfig.Size = New System.Drawing.Size(155, 22)
        Me.SimpleButtonConfig.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfig.TabIndex = 7
        Me.SimpleButtonConfig.Text = "Configuración..."
        '
        'ValInternaTextEdit
        '
        Me.ValInternaTextEdit.Location = New System.Drawing.Point(226, 560)
        Me.ValInternaTextEdit.MaximumSize = New System.Drawing.Size(285, 0)
        Me.ValInternaTextEdit.MenuManager = Me.RibbonControl
        Me.ValInternaTextEdit.Name = "ValInternaTextEdit"
        Me.ValInternaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ValInternaTextEdit.Size = New System.Drawing.Size(285, 20)
        Me.ValInternaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Validacion Interna"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Selección de vaidación interna adicional en importación de facturas"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem2)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ValInternaTextEdit.SuperTip = SuperToolTip1
        Me.ValInternaTextEdit.TabIndex = 36
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportProcessLayoutControlItem, Me.LayoutControlItem4, Me.EmptySpaceItem1, Me.SimpleSeparator1, Me.SimpleLabelItem1, Me.SimpleLabelItem2, Me.PSECFDILayoutControlItem, Me.LayoutControlItem10, Me.UserNameLayoutControlItem, Me.PasswordLayoutControlItem, Me.SimpleLabelItem3, Me.ImportInputDirectoryLayoutControlItem, Me.ImportedDirectoryLayoutControlItem, Me.OldDaysAllowedForImportLayoutControlItem, Me.EmptySpaceItem2, Me.LayoutControlItem17, Me.LayoutControlItem18, Me.EmptySpaceItem4, Me.LayoutControlItem1, Me.EmptySpaceItem6, Me.LayoutControlItem8, Me.FormatOutputNameLayoutControlItem, Me.FormatNameLayoutControlItem, Me.LayoutControlItem16, Me.CFDVersionLayoutControlItem, Me.EmptySpaceItem10, Me.EmptySpaceItem12, Me.EmptySpaceItem3, Me.LayoutControlItem7, Me.LayoutControlItem5, Me.LayoutControlItem15, Me.LayoutControlItemNoDecimales, Me.LayoutControlItem6, Me.LayoutControlItem3, Me.HideExchangeRateLayoutControlItem, Me.LayoutControlItem2, Me.EmptySpaceItem11, Me.IdIntegradorLayoutControlItem, Me.EmptySpaceItem13, Me.LayoutControlItem19, Me.LayoutControlItem20, Me.EmptySpaceItem5, Me.LayoutControlItem14, Me.EmptySpaceItem15, Me.LayoutControlItem23, Me.EmptySpaceItem14, Me.EmptySpaceItem18, Me.LayoutControlItem24, Me.LayoutControlItem25, Me.LayoutControlItem26, Me.CuentaPagoDefaultLayoutControlItem, Me.RegimenFiscalLayoutControlItem, Me.LayoutControlItem28, Me.LayoutControlItem29, Me.LayoutControlItem30, Me.LayoutControlItem31, Me.EmptySpaceItem21, Me.EmptySpaceItem22, Me.LayoutControlItem32, Me.PAGLayoutControlItem33, Me.LayoutControlItemTipoClientePago, Me.LayoutControlItem33, Me.LayoutControlItem34})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(923, 616)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportProcessLayoutControlItem
        '
        Me.ImportProcessLayoutControlItem.Control = Me.ImportProcessComboBoxEdit
        Me.ImportProcessLayoutControlItem.CustomizationFormText = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.Location = New System.Drawing.Point(0, 44)
        Me.ImportProcessLayoutControlItem.Name = "ImportProcessLayoutControlItem"
        Me.ImportProcessLayoutControlItem.Size = New System.Drawing.Size(509, 24)
        Me.ImportProcessLayoutControlItem.Text = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SimpleButtonConfig
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(509, 42)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(159, 26)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 162)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(903, 10)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 264)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(903, 2)
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem1.CustomizationFormText = "General"
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(903, 20)
        Me.SimpleLabelItem1.Text = "General"
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(212, 16)
        '
        'SimpleLabelItem2
        '
        Me.SimpleLabelItem2.AllowHotTrack = False
        Me.SimpleLabelItem2.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem2.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem2.CustomizationFormText = "CFDI"
        Me.SimpleLabelItem2.Location = New System.Drawing.Point(0, 172)
        Me.SimpleLabelItem2.Name = "SimpleLabelItem2"
        Me.SimpleLabelItem2.Size = New System.Drawing.Size(903, 20)
        Me.SimpleLabelItem2.Text = "CFDI"
        Me.SimpleLabelItem2.TextSize = New System.Drawing.Size(212, 16)
        '
        'PSECFDILayoutControlItem
        '
        Me.PSECFDILayoutControlItem.Control = Me.PSECFDIComboBoxEdit
        Me.PSECFDILayoutControlItem.CustomizationFormText = "PSECFDI :"
        Me.PSECFDILayoutControlItem.Location = New System.Drawing.Point(0, 192)
        Me.PSECFDILayoutControlItem.Name = "PSECFDILayoutControlItem"
        Me.PSECFDILayoutControlItem.Size = New System.Drawing.Size(267, 24)
        Me.PSECFDILayoutControlItem.Text = "PSECFDI :"
        Me.PSECFDILayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PSECFDILayoutControlItem.TextSize = New System.Drawing.Size(95, 13)
        Me.PSECFDILayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.EnProduccionCheckEdit
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(267, 192)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(133, 48)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        '
        'UserNameLayoutControlItem
        '
        Me.UserNameLayoutControlItem.Control = Me.UserNameTextEdit
        Me.UserNameLayoutControlItem.CustomizationFormText = "Usuario :"
        Me.UserNameLayoutControlItem.Location = New System.Drawing.Point(0, 290)
        Me.UserNameLayoutControlItem.Name = "UserNameLayoutControlItem"
        Me.UserNameLayoutControlItem.Size = New System.Drawing.Size(114, 24)
        Me.UserNameLayoutControlItem.Text = "Usuario :"
        Me.UserNameLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.UserNameLayoutControlItem.TextSize = New System.Drawing.Size(43, 13)
        Me.UserNameLayoutControlItem.TextToControlDistance = 5
        Me.UserNameLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'PasswordLayoutControlItem
        '
        Me.PasswordLayoutControlItem.Control = Me.PasswordTextEdit
        Me.PasswordLayoutControlItem.CustomizationFormText = "Password :"
        Me.PasswordLayoutControlItem.Location = New System.Drawing.Point(114, 290)
        Me.PasswordLayoutControlItem.Name = "PasswordLayoutControlItem"
        Me.PasswordLayoutControlItem.Size = New System.Drawing.Size(112, 24)
        Me.PasswordLayoutControlItem.Text = "Password :"
        Me.PasswordLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.PasswordLayoutControlItem.TextSize = New System.Drawing.Size(53, 13)
        Me.PasswordLayoutControlItem.TextToControlDistance = 5
        Me.PasswordLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'SimpleLabelItem3
        '
        Me.SimpleLabelItem3.AllowHotTrack = False
        Me.SimpleLabelItem3.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem3.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem3.CustomizationFormText = "Importación de XML"
        Me.SimpleLabelItem3.Location = New System.Drawing.Point(0, 314)
        Me.SimpleLabelItem3.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem3.Size = New System.Drawing.Size(903, 20)
        Me.SimpleLabelItem3.Text = "Importación de XML"
        Me.SimpleLabelItem3.TextSize = New System.Drawing.Size(212, 16)
        '
        'ImportInputDirectoryLayoutControlItem
        '
        Me.ImportInputDirectoryLayoutControlItem.Control = Me.ImportInputDirectoryButtonEdit
        Me.ImportInputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 334)
        Me.ImportInputDirectoryLayoutControlItem.Name = "ImportInputDirectoryLayoutControlItem"
        Me.ImportInputDirectoryLayoutControlItem.Size = New System.Drawing.Size(903, 24)
        Me.ImportInputDirectoryLayoutControlItem.Text = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportInputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(208, 13)
        Me.ImportInputDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'ImportedDirectoryLayoutControlItem
        '
        Me.ImportedDirectoryLayoutControlItem.Control = Me.ImportedDirectoryButtonEdit
        Me.ImportedDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 358)
        Me.ImportedDirectoryLayoutControlItem.Name = "ImportedDirectoryLayoutControlItem"
        Me.ImportedDirectoryLayoutControlItem.Size = New System.Drawing.Size(903, 24)
        Me.ImportedDirectoryLayoutControlItem.Text = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportedDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(171, 13)
        Me.ImportedDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'OldDaysAllowedForImportLayoutControlItem
        '
        Me.OldDaysAllowedForImportLayoutControlItem.Control = Me.OldDaysAllowedForImportSpinEdit
        Me.OldDaysAllowedForImportLayoutControlItem.CustomizationFormText = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.Location = New System.Drawing.Point(0, 408)
        Me.OldDaysAllowedForImportLayoutControlItem.Name = "OldDaysAllowedForImportLayoutControlItem"
        Me.OldDaysAllowedForImportLayoutControlItem.Size = New System.Drawing.Size(321, 24)
        Me.OldDaysAllowedForImportLayoutControlItem.Text = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.OldDaysAllowedForImportLayoutControlItem.TextSize = New System.Drawing.Size(234, 13)
        Me.OldDaysAllowedForImportLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(749, 408)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(154, 24)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.AllowImportUnauthorizedCheckEdit
        Me.LayoutControlItem17.CustomizationFormText = "LayoutControlItem17"
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 432)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(903, 23)
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem17.TextVisible = False
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.ImportCFDIdentityCheckEdit
        Me.LayoutControlItem18.CustomizationFormText = "LayoutControlItem18"
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 455)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(903, 23)
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem18.TextVisible = False
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(509, 20)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(394, 22)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ValidateXMLCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 478)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(447, 23)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(668, 192)
        Me.EmptySpaceItem6.MinSize = New System.Drawing.Size(104, 24)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(235, 72)
        Me.EmptySpaceItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.FacturasFijasLookUpEdit
        Me.LayoutControlItem8.CustomizationFormText = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 382)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(300, 26)
        Me.LayoutControlItem8.Text = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(212, 13)
        '
        'FormatOutputNameLayoutControlItem
        '
        Me.FormatOutputNameLayoutControlItem.Control = Me.txtFormatOutputName
        Me.FormatOutputNameLayoutControlItem.CustomizationFormText = "Nombre [Exportación Archivos]"
        Me.FormatOutputNameLayoutControlItem.Location = New System.Drawing.Point(236, 501)
        Me.FormatOutputNameLayoutControlItem.Name = "FormatOutputNameLayoutControlItem"
        Me.FormatOutputNameLayoutControlItem.Size = New System.Drawing.Size(263, 24)
        Me.FormatOutputNameLayoutControlItem.Text = "Formato [Nombre] archivos exportados:"
        Me.FormatOutputNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatOutputNameLayoutControlItem.TextVisible = False
        '
        'FormatNameLayoutControlItem
        '
        Me.FormatNameLayoutControlItem.Control = Me.chkFormatOutputName
        Me.FormatNameLayoutControlItem.CustomizationFormText = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Location = New System.Drawing.Point(0, 501)
        Me.FormatNameLayoutControlItem.Name = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Size = New System.Drawing.Size(236, 24)
        Me.FormatNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatNameLayoutControlItem.TextVisible = False
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.ChkIsAutoSendAcuse
        Me.LayoutControlItem16.CustomizationFormText = "LayoutControlItem16"
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 525)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(272, 23)
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextVisible = False
        '
        'CFDVersionLayoutControlItem
        '
        Me.CFDVersionLayoutControlItem.Control = Me.CFDVersionComboBoxEdit
        Me.CFDVersionLayoutControlItem.CustomizationFormText = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.Location = New System.Drawing.Point(0, 20)
        Me.CFDVersionLayoutControlItem.Name = "CFDVersionLayoutControlItem"
        Me.CFDVersionLayoutControlItem.Size = New System.Drawing.Size(445, 24)
        Me.CFDVersionLayoutControlItem.Text = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.CFDVersionLayoutControlItem.TextSize = New System.Drawing.Size(65, 13)
        Me.CFDVersionLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = False
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(321, 408)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(428, 24)
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem12
        '
        Me.EmptySpaceItem12.AllowHotTrack = False
        Me.EmptySpaceItem12.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Location = New System.Drawing.Point(668, 42)
        Me.EmptySpaceItem12.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Size = New System.Drawing.Size(235, 26)
        Me.EmptySpaceItem12.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(445, 20)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(64, 24)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.ModoAgenciaAutoCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 91)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(311, 23)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.FhaCFDsCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 68)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(314, 23)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.GuardarPDFCheckEdit
        Me.LayoutControlItem15.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(311, 91)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(330, 23)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = False
        '
        'LayoutControlItemNoDecimales
        '
        Me.LayoutControlItemNoDecimales.Control = Me.SpinEditNoDecimalesCFD
        Me.LayoutControlItemNoDecimales.CustomizationFormText = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.Location = New System.Drawing.Point(0, 114)
        Me.LayoutControlItemNoDecimales.Name = "LayoutControlItemNoDecimales"
        Me.LayoutControlItemNoDecimales.Size = New System.Drawing.Size(311, 24)
        Me.LayoutControlItemNoDecimales.Text = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CheckEditWebService
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(645, 68)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(258, 23)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        Me.LayoutControlItem6.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CxCContabilizaAutomaticaCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(314, 68)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(331, 23)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'HideExchangeRateLayoutControlItem
        '
        Me.HideExchangeRateLayoutControlItem.Control = Me.HideExchangeRateCheckEdit
        Me.HideExchangeRateLayoutControlItem.CustomizationFormText = "LayoutControlItem2"
        Me.HideExchangeRateLayoutControlItem.Location = New System.Drawing.Point(641, 91)
        Me.HideExchangeRateLayoutControlItem.Name = "HideExchangeRateLayoutControlItem"
        Me.HideExchangeRateLayoutControlItem.Size = New System.Drawing.Size(262, 23)
        Me.HideExchangeRateLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.HideExchangeRateLayoutControlItem.TextVisible = False
        Me.HideExchangeRateLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.SimpleButtonConfigPAC
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(400, 192)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(268, 48)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem11
        '
        Me.EmptySpaceItem11.AllowHotTrack = False
        Me.EmptySpaceItem11.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Location = New System.Drawing.Point(893, 290)
        Me.EmptySpaceItem11.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Size = New System.Drawing.Size(10, 24)
        Me.EmptySpaceItem11.TextSize = New System.Drawing.Size(0, 0)
        '
        'IdIntegradorLayoutControlItem
        '
        Me.IdIntegradorLayoutControlItem.Control = Me.IdIntegradorTextEdit
        Me.IdIntegradorLayoutControlItem.CustomizationFormText = "Id Integrador :"
        Me.IdIntegradorLayoutControlItem.Location = New System.Drawing.Point(226, 290)
        Me.IdIntegradorLayoutControlItem.Name = "IdIntegradorLayoutControlItem"
        Me.IdIntegradorLayoutControlItem.Size = New System.Drawing.Size(131, 24)
        Me.IdIntegradorLayoutControlItem.Text = "Id Integrador :"
        Me.IdIntegradorLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.IdIntegradorLayoutControlItem.TextSize = New System.Drawing.Size(72, 13)
        Me.IdIntegradorLayoutControlItem.TextToControlDistance = 5
        Me.IdIntegradorLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem13
        '
        Me.EmptySpaceItem13.AllowHotTrack = False
        Me.EmptySpaceItem13.CustomizationFormText = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Location = New System.Drawing.Point(713, 382)
        Me.EmptySpaceItem13.Name = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Size = New System.Drawing.Size(190, 26)
        Me.EmptySpaceItem13.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.Control = Me.chkEnviarAlGenerar
        Me.LayoutControlItem19.CustomizationFormText = "LayoutControlItem19"
        Me.LayoutControlItem19.Location = New System.Drawing.Point(499, 525)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(198, 23)
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem19.TextVisible = False
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.chkImprimirAlGenerar
        Me.LayoutControlItem20.CustomizationFormText = "LayoutControlItem20"
        Me.LayoutControlItem20.Location = New System.Drawing.Point(272, 525)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(227, 23)
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem20.TextVisible = False
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(749, 114)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(154, 24)
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.FieldsOperationTextEdit
        Me.LayoutControlItem14.CustomizationFormText = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.Location = New System.Drawing.Point(324, 114)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(425, 24)
        Me.LayoutControlItem14.Text = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(212, 13)
        '
        'EmptySpaceItem15
        '
        Me.EmptySpaceItem15.AllowHotTrack = False
        Me.EmptySpaceItem15.CustomizationFormText = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Location = New System.Drawing.Point(311, 114)
        Me.EmptySpaceItem15.Name = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Size = New System.Drawing.Size(13, 24)
        Me.EmptySpaceItem15.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.ConservarNombreCheckEdit
        Me.LayoutControlItem23.CustomizationFormText = "LayoutControlItem23"
        Me.LayoutControlItem23.Location = New System.Drawing.Point(499, 501)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(254, 24)
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem23.TextVisible = False
        '
        'EmptySpaceItem14
        '
        Me.EmptySpaceItem14.AllowHotTrack = False
        Me.EmptySpaceItem14.CustomizationFormText = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Location = New System.Drawing.Point(753, 501)
        Me.EmptySpaceItem14.Name = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Size = New System.Drawing.Size(150, 24)
        Me.EmptySpaceItem14.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem18
        '
        Me.EmptySpaceItem18.AllowHotTrack = False
        Me.EmptySpaceItem18.CustomizationFormText = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Location = New System.Drawing.Point(792, 525)
        Me.EmptySpaceItem18.Name = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Size = New System.Drawing.Size(111, 23)
        Me.EmptySpaceItem18.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem24
        '
        Me.LayoutControlItem24.Control = Me.SeEnviaCCCheckEdit
        Me.LayoutControlItem24.CustomizationFormText = "LayoutControlItem24"
        Me.LayoutControlItem24.Location = New System.Drawing.Point(697, 525)
        Me.LayoutControlItem24.Name = "LayoutControlItem24"
        Me.LayoutControlItem24.Size = New System.Drawing.Size(95, 23)
        Me.LayoutControlItem24.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem24.TextVisible = False
        '
        'LayoutControlItem25
        '
        Me.LayoutControlItem25.Control = Me.ValInternaTextEdit
        Me.LayoutControlItem25.CustomizationFormText = "Validación Interna: "
        Me.LayoutControlItem25.Location = New System.Drawing.Point(0, 548)
        Me.LayoutControlItem25.Name = "LayoutControlItem25"
        Me.LayoutControlItem25.Size = New System.Drawing.Size(903, 24)
        Me.LayoutControlItem25.Text = "Validación Interna: "
        Me.LayoutControlItem25.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem26
        '
        Me.LayoutControlItem26.Control = Me.ValidarSoloEnSATCheckEdit
        Me.LayoutControlItem26.CustomizationFormText = "LayoutControlItem26"
        Me.LayoutControlItem26.Location = New System.Drawing.Point(447, 478)
        Me.LayoutControlItem26.Name = "LayoutControlItem26"
        Me.LayoutControlItem26.Size = New System.Drawing.Size(456, 23)
        Me.LayoutControlItem26.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem26.TextVisible = False
        '
        'CuentaPagoDefaultLayoutControlItem
        '
        Me.CuentaPagoDefaultLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CuentaPagoDefaultLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.CuentaPagoDefaultLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.CuentaPagoDefaultLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.CuentaPagoDefaultLayoutControlItem.Control = Me.CuentaPagoDefaultLookUpEdit
        Me.CuentaPagoDefaultLayoutControlItem.CustomizationFormText = "Cuenta Pago Default:"
        Me.CuentaPagoDefaultLayoutControlItem.Location = New System.Drawing.Point(0, 240)
        Me.CuentaPagoDefaultLayoutControlItem.Name = "CuentaPagoDefaultLayoutControlItem"
        Me.CuentaPagoDefaultLayoutControlItem.Size = New System.Drawing.Size(400, 24)
        Me.CuentaPagoDefaultLayoutControlItem.Text = "Cuenta Pago Default:"
        Me.CuentaPagoDefaultLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        '
        'RegimenFiscalLayoutControlItem
        '
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.RegimenFiscalLayoutControlItem.Control = Me.RegimenFiscalTextEdit
        Me.RegimenFiscalLayoutControlItem.CustomizationFormText = "Regimen Fiscal:"
        Me.RegimenFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 138)
        Me.RegimenFiscalLayoutControlItem.Name = "RegimenFiscalLayoutControlItem"
        Me.RegimenFiscalLayoutControlItem.Size = New System.Drawing.Size(903, 24)
        Me.RegimenFiscalLayoutControlItem.Text = "Regimen Fiscal:"
        Me.RegimenFiscalLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem28
        '
        Me.LayoutControlItem28.Control = Me.ListaImportTextEdit
        Me.LayoutControlItem28.CustomizationFormText = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.Location = New System.Drawing.Point(0, 572)
        Me.LayoutControlItem28.Name = "LayoutControlItem28"
        Me.LayoutControlItem28.Size = New System.Drawing.Size(447, 24)
        Me.LayoutControlItem28.Text = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem29
        '
        Me.LayoutControlItem29.Control = Me.ComboRetroalimentacion
        Me.LayoutControlItem29.CustomizationFormText = "Proceso de retroalimentación"
        Me.LayoutControlItem29.Location = New System.Drawing.Point(300, 382)
        Me.LayoutControlItem29.MaxSize = New System.Drawing.Size(0, 24)
        Me.LayoutControlItem29.MinSize = New System.Drawing.Size(268, 24)
        Me.LayoutControlItem29.Name = "LayoutControlItem29"
        Me.LayoutControlItem29.Size = New System.Drawing.Size(332, 26)
        Me.LayoutControlItem29.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem29.Text = "Proceso de retroalimentación:"
        Me.LayoutControlItem29.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem30
        '
        Me.LayoutControlItem30.Control = Me.FeedBackProcessSimpleButton1
        Me.LayoutControlItem30.CustomizationFormText = "LayoutControlItem30"
        Me.LayoutControlItem30.Location = New System.Drawing.Point(632, 382)
        Me.LayoutControlItem30.Name = "LayoutControlItem30"
        Me.LayoutControlItem30.Size = New System.Drawing.Size(81, 26)
        Me.LayoutControlItem30.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem30.TextVisible = False
        '
        'LayoutControlItem31
        '
        Me.LayoutControlItem31.Control = Me.SerieNCAnticipoTextEdit
        Me.LayoutControlItem31.CustomizationFormText = "Serie NC Anticipo"
        Me.LayoutControlItem31.Location = New System.Drawing.Point(400, 240)
        Me.LayoutControlItem31.MinSize = New System.Drawing.Size(268, 24)
        Me.LayoutControlItem31.Name = "LayoutControlItem31"
        Me.LayoutControlItem31.Size = New System.Drawing.Size(268, 24)
        Me.LayoutControlItem31.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem31.Text = "Serie NC Anticipo"
        Me.LayoutControlItem31.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem31.TextSize = New System.Drawing.Size(100, 13)
        Me.LayoutControlItem31.TextToControlDistance = 5
        '
        'EmptySpaceItem21
        '
        Me.EmptySpaceItem21.AllowHotTrack = False
        Me.EmptySpaceItem21.CustomizationFormText = "EmptySpaceItem21"
        Me.EmptySpaceItem21.Location = New System.Drawing.Point(625, 266)
        Me.EmptySpaceItem21.Name = "EmptySpaceItem21"
        Me.EmptySpaceItem21.Size = New System.Drawing.Size(278, 24)
        Me.EmptySpaceItem21.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem22
        '
        Me.EmptySpaceItem22.AllowHotTrack = False
        Me.EmptySpaceItem22.CustomizationFormText = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Location = New System.Drawing.Point(267, 266)
        Me.EmptySpaceItem22.Name = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Size = New System.Drawing.Size(90, 24)
        Me.EmptySpaceItem22.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem32
        '
        Me.LayoutControlItem32.Control = Me.AppendTaxAlwaysCheckEdit
        Me.LayoutControlItem32.CustomizationFormText = "LayoutControlItem32"
        Me.LayoutControlItem32.Location = New System.Drawing.Point(0, 266)
        Me.LayoutControlItem32.Name = "LayoutControlItem32"
        Me.LayoutControlItem32.Size = New System.Drawing.Size(267, 24)
        Me.LayoutControlItem32.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem32.TextVisible = False
        '
        'PAGLayoutControlItem33
        '
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PAGLayoutControlItem33.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Options.UseFont = True
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Options.UseForeColor = True
        Me.PAGLayoutControlItem33.Control = Me.SeriesPAGComboBoxEdit
        Me.PAGLayoutControlItem33.CustomizationFormText = "Series Pago:"
        Me.PAGLayoutControlItem33.Location = New System.Drawing.Point(357, 266)
        Me.PAGLayoutControlItem33.Name = "PAGLayoutControlItem33"
        Me.PAGLayoutControlItem33.Size = New System.Drawing.Size(268, 24)
        Me.PAGLayoutControlItem33.Text = "Series Pago Default:"
        Me.PAGLayoutControlItem33.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItemTipoClientePago
        '
        Me.LayoutControlItemTipoClientePago.ContentVisible = False
        Me.LayoutControlItemTipoClientePago.Control = Me.TipoPagoComboBoxEdit
        Me.LayoutControlItemTipoClientePago.CustomizationFormText = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.Location = New System.Drawing.Point(357, 290)
        Me.LayoutControlItemTipoClientePago.Name = "LayoutControlItemTipoClientePago"
        Me.LayoutControlItemTipoClientePago.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItemTipoClientePago.Text = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem33
        '
        Me.LayoutControlItem33.Control = Me.CorreosPagoTextEdit
        Me.LayoutControlItem33.CustomizationFormText = "Correos CC Pago"
        Me.LayoutControlItem33.FillControlToClientArea = False
        Me.LayoutControlItem33.Location = New System.Drawing.Point(447, 572)
        Me.LayoutControlItem33.Name = "LayoutControlItem33"
        Me.LayoutControlItem33.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem33.Text = "Correos CC Pago"
        Me.LayoutControlItem33.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem34
        '
        Me.LayoutControlItem34.Control = Me.PSECFDIConsultasComboBoxEdit
        Me.LayoutControlItem34.Location = New System.Drawing.Point(0, 216)
        Me.LayoutControlItem34.Name = "LayoutControlItem34"
        Me.LayoutControlItem34.Size = New System.Drawing.Size(267, 24)
        Me.LayoutControlItem34.Text = "PSECFDI consultas:"
        Me.LayoutControlItem34.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem34.TextSize = New System.Drawing.Size(95, 20)
        Me.LayoutControlItem34.TextToControlDistance = 5
        '
        'SimpleLabelItem4
        '
        Me.SimpleLabelItem4.AllowHotTrack = False
        Me.SimpleLabelItem4.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem4.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem4.CustomizationFormText = "Importación de XML"
        Me.SimpleLabelItem4.Location = New System.Drawing.Point(0, 259)
        Me.SimpleLabelItem4.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem4.Size = New System.Drawing.Size(746, 20)
        Me.SimpleLabelItem4.Text = "Importación de XML"
        Me.SimpleLabelItem4.TextSize = New System.Drawing.Size(212, 16)
        '
        'XtraTabControl
        '
        Me.XtraTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl.Name = "XtraTabControl"
        Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral
        Me.XtraTabControl.Size = New System.Drawing.Size(946, 508)
        Me.XtraTabControl.TabIndex = 1
        Me.XtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPageGeneral, Me.XtraTabPageModulos})
        '
        'XtraTabPageGeneral
        '
        Me.XtraTabPageGeneral.Controls.Add(Me.LayoutControl1)
        Me.XtraTabPageGeneral.Name = "XtraTabPageGeneral"
        Me.XtraTabPageGeneral.Size = New System.Drawing.Size(940, 480)
        Me.XtraTabPageGeneral.Text = "General"
        '
        'XtraTabPageModulos
        '
        Me.XtraTabPageModulos.Controls.Add(Me.LayoutControl2)
        Me.XtraTabPageModulos.Name = "XtraTabPageModulos"
        Me.XtraTabPageModulos.Size = New System.Drawing.Size(772, 393)
        Me.XtraTabPageModulos.Text = "Módulos"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.IdProyectoHistrorialButtonEdit)
        Me.LayoutControl2.Controls.Add(Me.CierresDiariosCheckEdit)
        Me.LayoutControl2.Controls.Add(Me.chkAllowExtraData)
        Me.LayoutControl2.Controls.Add(Me.Send2ZalrevikCheckEdit)
        Me.LayoutControl2.Controls.Add(Me.chkDigitalizadorValidaNET)
        Me.LayoutControl2.Controls.Add(Me.chkDigitalizadorFacturak)
        Me.LayoutControl2.Controls.Add(Me.ProjectIdButtonEdit1)
        Me.LayoutControl2.Controls.Add(Me.SINFIdTextEdit)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(723, 246, 250, 350)
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'IdProyectoHistrorialButtonEdit
        '
        Me.IdProyectoHistrorialButtonEdit.Location = New System.Drawing.Point(361, 282)
        Me.IdProyectoHistrorialButtonEdit.MenuManager = Me.RibbonControl
        Me.IdProyectoHistrorialButtonEdit.Name = "IdProyectoHistrorialButtonEdit"
        Me.IdProyectoHistrorialButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.IdProyectoHistrorialButtonEdit.Size = New System.Drawing.Size(399, 20)
        Me.IdProyectoHistrorialButtonEdit.StyleController = Me.LayoutControl2
        Me.IdProyectoHistrorialButtonEdit.TabIndex = 10
        '
        'CierresDiariosCheckEdit
        '
        Me.CierresDiariosCheckEdit.Location = New System.Drawing.Point(12, 282)
        Me.CierresDiariosCheckEdit.MenuManager = Me.RibbonControl
        Me.CierresDiariosCheckEdit.Name = "CierresDiariosCheckEdit"
        Me.CierresDiariosCheckEdit.Properties.Caption = "Activar Cierres Diarios"
        Me.CierresDiariosCheckEdit.Size = New System.Drawing.Size(128, 19)
        Me.CierresDiariosCheckEdit.StyleController = Me.LayoutControl2
        Me.CierresDiariosCheckEdit.TabIndex = 9
        '
        'chkAllowExtraData
        '
        Me.chkAllowExtraData.Location = New System.Drawing.Point(12, 163)
        Me.chkAllowExtraData.MenuManager = Me.RibbonControl
        Me.chkAllowExtraData.Name = "chkAllowExtraData"
        Me.chkAllowExtraData.Properties.Caption = "CheckEdit1"
        Me.chkAllowExtraData.Size = New System.Drawing.Size(748, 19)
        Me.chkAllowExtraData.StyleController = Me.LayoutControl2
        Me.chkAllowExtraData.TabIndex = 8
        '
        'Send2ZalrevikCheckEdit
        '
        Me.Send2ZalrevikCheckEdit.Location = New System.Drawing.Point(12, 56)
        Me.Send2ZalrevikCheckEdit.MenuManager = Me.RibbonControl
        Me.Send2ZalrevikCheckEdit.Name = "Send2ZalrevikCheckEdit"
        Me.Send2ZalrevikCheckEdit.Properties.Caption = "Envío automatico a Zalrevik"
        Me.Send2ZalrevikCheckEdit.Size = New System.Drawing.Size(748, 19)
        Me.Send2ZalrevikCheckEdit.StyleController = Me.LayoutControl2
        Me.Send2ZalrevikCheckEdit.TabIndex = 7
        '
        'chkDigitalizadorValidaNET
        '
        Me.chkDigitalizadorValidaNET.Location = New System.Drawing.Point(12, 239)
        Me.chkDigitalizadorValidaNET.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorValidaNET.Name = "chkDigitalizadorValidaNET"
        Me.chkDigitalizadorValidaNET.Properties.Caption = "Activar Módulo Digitalizador [Valida.NET]"
        Me.chkDigitalizadorValidaNET.Size = New System.Drawing.Size(748, 19)
        Me.chkDigitalizadorValidaNET.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorValidaNET.TabIndex = 6
        '
        'chkDigitalizadorFacturak
        '
        Me.chkDigitalizadorFacturak.Location = New System.Drawing.Point(12, 216)
        Me.chkDigitalizadorFacturak.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorFacturak.Name = "chkDigitalizadorFacturak"
        Me.chkDigitalizadorFacturak.Properties.Caption = "Activar Módulo Digitalizador [Facturak]"
        Me.chkDigitalizadorFacturak.Size = New System.Drawing.Size(748, 19)
        Me.chkDigitalizadorFacturak.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorFacturak.TabIndex = 5
        '
        'ProjectIdButtonEdit1
        '
        Me.ProjectIdButtonEdit1.Location = New System.Drawing.Point(229, 32)
        Me.ProjectIdButtonEdit1.MenuManager = Me.RibbonControl
        Me.ProjectIdButtonEdit1.Name = "ProjectIdButtonEdit1"
        Me.ProjectIdButtonEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProjectIdButtonEdit1.Size = New System.Drawing.Size(531, 20)
        Me.ProjectIdButtonEdit1.StyleController = Me.LayoutControl2
        Me.ProjectIdButtonEdit1.TabIndex = 4
        '
        'SINFIdTextEdit
        '
        Me.SINFIdTextEdit.Location = New System.Drawing.Point(229, 110)
        Me.SINFIdTextEdit.MenuManager = Me.RibbonControl
        Me.SINFIdTextEdit.Name = "SINFIdTextEdit"
        Me.SINFIdTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SINFIdTextEdit.Size = New System.Drawing.Size(531, 20)
        Me.SINFIdTextEdit.StyleController = Me.LayoutControl2
        Me.SINFIdTextEdit.TabIndex = 11
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "Root"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SimpleLabelItem6, Me.EmptySpaceItem7, Me.ProjectIdLayoutControlItem1, Me.SimpleLabelItem7, Me.EmptySpaceItem8, Me.LayoutControlItem9, Me.LayoutControlItem11, Me.LayoutControlItem12, Me.SimpleLabelItem5, Me.LayoutControlItem13, Me.EmptySpaceItem9, Me.EmptySpaceItem16, Me.SimpleLabelItem8, Me.LayoutControlItem21, Me.LayoutControlItem22, Me.EmptySpaceItem20, Me.EmptySpaceItem17, Me.SimpleLabelItem9, Me.LayoutControlItem27})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'SimpleLabelItem6
        '
        Me.SimpleLabelItem6.AllowHotTrack = False
        Me.SimpleLabelItem6.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem6.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem6.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem6.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem6.CustomizationFormText = "Zalrevik"
        Me.SimpleLabelItem6.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem6.Name = "SimpleLabelItem6"
        Me.SimpleLabelItem6.Size = New System.Drawing.Size(752, 20)
        Me.SimpleLabelItem6.Text = "Zalrevik"
        Me.SimpleLabelItem6.TextSize = New System.Drawing.Size(214, 16)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(0, 332)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(752, 31)
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'ProjectIdLayoutControlItem1
        '
        Me.ProjectIdLayoutControlItem1.Control = Me.ProjectIdButtonEdit1
        Me.ProjectIdLayoutControlItem1.CustomizationFormText = "Proyecto Zalrevik:"
        Me.ProjectIdLayoutControlItem1.Location = New System.Drawing.Point(0, 20)
        Me.ProjectIdLayoutControlItem1.Name = "ProjectIdLayoutControlItem1"
        Me.ProjectIdLayoutControlItem1.Size = New System.Drawing.Size(752, 24)
        Me.ProjectIdLayoutControlItem1.Text = "Proyecto Zalrevik:"
        Me.ProjectIdLayoutControlItem1.TextSize = New System.Drawing.Size(214, 13)
        '
        'SimpleLabelItem7
        '
        Me.SimpleLabelItem7.AllowHotTrack = False
        Me.SimpleLabelItem7.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem7.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem7.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem7.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem7.CustomizationFormText = "Digitalizador"
        Me.SimpleLabelItem7.Location = New System.Drawing.Point(0, 184)
        Me.SimpleLabelItem7.Name = "SimpleLabelItem7"
        Me.SimpleLabelItem7.Size = New System.Drawing.Size(752, 20)
        Me.SimpleLabelItem7.Text = "Digitalizador"
        Me.SimpleLabelItem7.TextSize = New System.Drawing.Size(214, 16)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(0, 67)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(752, 11)
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.chkDigitalizadorFacturak
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 204)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(752, 23)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.chkDigitalizadorValidaNET
        Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 227)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(752, 23)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.Send2ZalrevikCheckEdit
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 44)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(752, 23)
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem12.TextVisible = False
        '
        'SimpleLabelItem5
        '
        Me.SimpleLabelItem5.AllowHotTrack = False
        Me.SimpleLabelItem5.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem5.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem5.CustomizationFormText = "Valida.NET"
        Me.SimpleLabelItem5.Location = New System.Drawing.Point(0, 133)
        Me.SimpleLabelItem5.Name = "SimpleLabelItem5"
        Me.SimpleLabelItem5.Size = New System.Drawing.Size(752, 18)
        Me.SimpleLabelItem5.Text = "Valida.NET"
        Me.SimpleLabelItem5.TextSize = New System.Drawing.Size(214, 14)
        Me.SimpleLabelItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.chkAllowExtraData
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 151)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(752, 23)
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextVisible = False
        Me.LayoutControlItem13.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = False
        Me.EmptySpaceItem9.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(0, 174)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(752, 10)
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.EmptySpaceItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem16
        '
        Me.EmptySpaceItem16.AllowHotTrack = False
        Me.EmptySpaceItem16.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Location = New System.Drawing.Point(0, 294)
        Me.EmptySpaceItem16.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Size = New System.Drawing.Size(752, 38)
        Me.EmptySpaceItem16.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem8
        '
        Me.SimpleLabelItem8.AllowHotTrack = False
        Me.SimpleLabelItem8.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem8.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem8.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem8.CustomizationFormText = "Cierres Diarios"
        Me.SimpleLabelItem8.Location = New System.Drawing.Point(0, 250)
        Me.SimpleLabelItem8.Name = "SimpleLabelItem8"
        Me.SimpleLabelItem8.Size = New System.Drawing.Size(752, 20)
        Me.SimpleLabelItem8.Text = "Cierres Diarios"
        Me.SimpleLabelItem8.TextSize = New System.Drawing.Size(214, 16)
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.CierresDiariosCheckEdit
        Me.LayoutControlItem21.CustomizationFormText = "LayoutControlItem21"
        Me.LayoutControlItem21.Location = New System.Drawing.Point(0, 270)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(132, 24)
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem21.TextVisible = False
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.IdProyectoHistrorialButtonEdit
        Me.LayoutControlItem22.CustomizationFormText = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.Location = New System.Drawing.Point(132, 270)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(620, 24)
        Me.LayoutControlItem22.Text = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(214, 13)
        '
        'EmptySpaceItem20
        '
        Me.EmptySpaceItem20.AllowHotTrack = False
        Me.EmptySpaceItem20.CustomizationFormText = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Location = New System.Drawing.Point(0, 363)
        Me.EmptySpaceItem20.Name = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Size = New System.Drawing.Size(752, 10)
        Me.EmptySpaceItem20.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem17
        '
        Me.EmptySpaceItem17.AllowHotTrack = False
        Me.EmptySpaceItem17.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Location = New System.Drawing.Point(0, 122)
        Me.EmptySpaceItem17.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Size = New System.Drawing.Size(752, 11)
        Me.EmptySpaceItem17.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem9
        '
        Me.SimpleLabelItem9.AllowHotTrack = False
        Me.SimpleLabelItem9.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem9.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem9.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem9.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem9.CustomizationFormText = "SINF"
        Me.SimpleLabelItem9.Location = New System.Drawing.Point(0, 78)
        Me.SimpleLabelItem9.Name = "SimpleLabelItem9"
        Me.SimpleLabelItem9.Size = New System.Drawing.Size(752, 20)
        Me.SimpleLabelItem9.Text = "SINF"
        Me.SimpleLabelItem9.TextSize = New System.Drawing.Size(214, 16)
        '
        'LayoutControlItem27
        '
        Me.LayoutControlItem27.Control = Me.SINFIdTextEdit
        Me.LayoutControlItem27.CustomizationFormText = "Proyecto SINF:"
        Me.LayoutControlItem27.Location = New System.Drawing.Point(0, 98)
        Me.LayoutControlItem27.Name = "LayoutControlItem27"
        Me.LayoutControlItem27.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem27.Text = "Proyecto SINF:"
        Me.LayoutControlItem27.TextSize = New System.Drawing.Size(214, 13)
        '
        'xFEC670011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(946, 669)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "xFEC670011"
        Me.Text = "Configuración General de Facturak"
        Me.UrlDocumentation = "http://www.minetra.example/Extranet/FindDocumentation.aspx?MN=Minetra&FN=eBookGeneralRibbonForm"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.PSECFDIConsultasComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CorreosPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoPagoComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeriesPAGComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AppendTaxAlwaysCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SerieNCAnticipoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboRetroalimentacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListaImportTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CuentaPagoDefaultLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidarSoloEnSATCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeEnviaCCCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConservarNombreCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkImprimirAlGenerar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkEnviarAlGenerar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChkIsAutoSendAcuse.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkFormatOutputName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFormatOutputName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsOperationTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GuardarPDFCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasFijasLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CxCContabilizaAutomaticaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateXMLCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HideExchangeRateCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdIntegradorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ModoAgenciaAutoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEditNoDecimalesCFD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FhaCFDsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditWebService.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValInternaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSECFDILayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDaysAllowedForImportLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormatOutputNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormatNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemNoDecimales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HideExchangeRateLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdIntegradorLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CuentaPagoDefaultLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PAGLayoutControlItem33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemTipoClientePago, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl.ResumeLayout(False)
        Me.XtraTabPageGeneral.ResumeLayout(False)
        Me.XtraTabPageModulos.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.IdProyectoHistrorialButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CierresDiariosCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllowExtraData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Send2ZalrevikCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDigitalizadorValidaNET.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDigitalizadorFacturak.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectIdButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SINFIdTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectIdLayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
