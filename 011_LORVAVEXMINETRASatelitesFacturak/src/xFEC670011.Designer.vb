Partial Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC670011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PrincipalRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.VerificarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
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
        Me.CachedRpt_Fctrk_Retencion1 = New Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion()
        Me.CachedRpt_Fctrk_Retencion2 = New Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion()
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
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarLargeButtonItem, Me.VerificarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True
        Me.RibbonControl.Size = New System.Drawing.Size(946, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(946, 504)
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
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PrincipalRibbonPageGroup, Me.RibbonPageGroup1})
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
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.VerificarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Procesos"
        '
        'VerificarBarButtonItem
        '
        Me.VerificarBarButtonItem.Caption = "Verificar Catalogos SAT"
        Me.VerificarBarButtonItem.Id = 11
        Me.VerificarBarButtonItem.ImageOptions.Image = CType(resources.GetObject("VerificarBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.VerificarBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("VerificarBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.VerificarBarButtonItem.Name = "VerificarBarButtonItem"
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
        Me.LayoutControl1.Size = New System.Drawing.Size(944, 479)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PSECFDIConsultasComboBoxEdit
        '
        Me.PSECFDIConsultasComboBoxEdit.Location = New System.Drawing.Point(112, 230)
        Me.PSECFDIConsultasComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIConsultasComboBoxEdit.Name = "PSECFDIConsultasComboBoxEdit"
        Me.PSECFDIConsultasComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIConsultasComboBoxEdit.Size = New System.Drawing.Size(164, 20)
        Me.PSECFDIConsultasComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Internet"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se solicitarán las consultas, principalmente para la cancelación."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soporte Técnico"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.PSECFDIConsultasComboBoxEdit.SuperTip = SuperToolTip1
        Me.PSECFDIConsultasComboBoxEdit.TabIndex = 48
        '
        'CorreosPagoTextEdit
        '
        Me.CorreosPagoTextEdit.Location = New System.Drawing.Point(675, 589)
        Me.CorreosPagoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreosPagoTextEdit.Name = "CorreosPagoTextEdit"
        Me.CorreosPagoTextEdit.Size = New System.Drawing.Size(240, 20)
        Me.CorreosPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CorreosPagoTextEdit.TabIndex = 47
        '
        'TipoPagoComboBoxEdit
        '
        Me.TipoPagoComboBoxEdit.Location = New System.Drawing.Point(585, 303)
        Me.TipoPagoComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TipoPagoComboBoxEdit.Name = "TipoPagoComboBoxEdit"
        Me.TipoPagoComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoPagoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TipoPagoComboBoxEdit.Size = New System.Drawing.Size(320, 20)
        Me.TipoPagoComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TipoPagoComboBoxEdit.TabIndex = 46
        '
        'SeriesPAGComboBoxEdit
        '
        Me.SeriesPAGComboBoxEdit.Location = New System.Drawing.Point(584, 279)
        Me.SeriesPAGComboBoxEdit.MenuManager = Me.RibbonControl
        Me.SeriesPAGComboBoxEdit.Name = "SeriesPAGComboBoxEdit"
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.Options.UseForeColor = True
        Me.SeriesPAGComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SeriesPAGComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.SeriesPAGComboBoxEdit.Size = New System.Drawing.Size(51, 20)
        Me.SeriesPAGComboBoxEdit.StyleController = Me.LayoutControl1
        Me.SeriesPAGComboBoxEdit.TabIndex = 45
        '
        'AppendTaxAlwaysCheckEdit
        '
        Me.AppendTaxAlwaysCheckEdit.Location = New System.Drawing.Point(12, 279)
        Me.AppendTaxAlwaysCheckEdit.MenuManager = Me.RibbonControl
        Me.AppendTaxAlwaysCheckEdit.Name = "AppendTaxAlwaysCheckEdit"
        Me.AppendTaxAlwaysCheckEdit.Properties.Caption = "Siempre incluir IVA traslado en XML"
        Me.AppendTaxAlwaysCheckEdit.Size = New System.Drawing.Size(264, 20)
        Me.AppendTaxAlwaysCheckEdit.StyleController = Me.LayoutControl1
        Me.AppendTaxAlwaysCheckEdit.TabIndex = 44
        '
        'SerieNCAnticipoTextEdit
        '
        Me.SerieNCAnticipoTextEdit.Location = New System.Drawing.Point(519, 254)
        Me.SerieNCAnticipoTextEdit.MenuManager = Me.RibbonControl
        Me.SerieNCAnticipoTextEdit.Name = "SerieNCAnticipoTextEdit"
        Me.SerieNCAnticipoTextEdit.Size = New System.Drawing.Size(160, 20)
        Me.SerieNCAnticipoTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Serie NC Anticipo"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Serie o lista se series a utilizar para la generación de notas de créditos para facturas relacionadas con anticipos." & vbCrLf & vbCrLf & "Ejemplo: NCA o F1-NC1,F2-NC2"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Facturak"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SerieNCAnticipoTextEdit.SuperTip = SuperToolTip2
        Me.SerieNCAnticipoTextEdit.TabIndex = 43
        '
        'FeedBackProcessSimpleButton1
        '
        Me.FeedBackProcessSimpleButton1.Location = New System.Drawing.Point(647, 395)
        Me.FeedBackProcessSimpleButton1.Name = "FeedBackProcessSimpleButton1"
        Me.FeedBackProcessSimpleButton1.Size = New System.Drawing.Size(77, 22)
        Me.FeedBackProcessSimpleButton1.StyleController = Me.LayoutControl1
        Me.FeedBackProcessSimpleButton1.TabIndex = 42
        Me.FeedBackProcessSimpleButton1.Text = "Configuración"
        '
        'ComboRetroalimentacion
        '
        Me.ComboRetroalimentacion.Location = New System.Drawing.Point(527, 395)
        Me.ComboRetroalimentacion.MenuManager = Me.RibbonControl
        Me.ComboRetroalimentacion.Name = "ComboRetroalimentacion"
        Me.ComboRetroalimentacion.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboRetroalimentacion.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboRetroalimentacion.Size = New System.Drawing.Size(116, 20)
        Me.ComboRetroalimentacion.StyleController = Me.LayoutControl1
        Me.ComboRetroalimentacion.TabIndex = 41
        '
        'ListaImportTextEdit
        '
        Me.ListaImportTextEdit.Location = New System.Drawing.Point(226, 589)
        Me.ListaImportTextEdit.MenuManager = Me.RibbonControl
        Me.ListaImportTextEdit.Name = "ListaImportTextEdit"
        Me.ListaImportTextEdit.Size = New System.Drawing.Size(231, 20)
        Me.ListaImportTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Listas Negras"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "1 - Incumplidos" & vbCrLf & "2 - Nolocalizados" & vbCrLf & "3 - Presuntos" & vbCrLf & "4 - Definitivos" & vbCrLf & "5 - Desvirtuaron" & vbCrLf & "(Ej.: 4,5)"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Soporte Técnico"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ListaImportTextEdit.SuperTip = SuperToolTip3
        Me.ListaImportTextEdit.TabIndex = 40
        '
        'RegimenFiscalTextEdit
        '
        Me.RegimenFiscalTextEdit.Location = New System.Drawing.Point(226, 152)
        Me.RegimenFiscalTextEdit.MenuManager = Me.RibbonControl
        Me.RegimenFiscalTextEdit.Name = "RegimenFiscalTextEdit"
        Me.RegimenFiscalTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RegimenFiscalTextEdit.Properties.MaxLength = 50
        Me.RegimenFiscalTextEdit.Size = New System.Drawing.Size(689, 20)
        Me.RegimenFiscalTextEdit.StyleController = Me.LayoutControl1
        Me.RegimenFiscalTextEdit.TabIndex = 39
        '
        'CuentaPagoDefaultLookUpEdit
        '
        Me.CuentaPagoDefaultLookUpEdit.Location = New System.Drawing.Point(226, 254)
        Me.CuentaPagoDefaultLookUpEdit.MenuManager = Me.RibbonControl
        Me.CuentaPagoDefaultLookUpEdit.Name = "CuentaPagoDefaultLookUpEdit"
        Me.CuentaPagoDefaultLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CuentaPagoDefaultLookUpEdit.Properties.NullText = "[Selecciona una cuenta de pago default]"
        Me.CuentaPagoDefaultLookUpEdit.Size = New System.Drawing.Size(184, 20)
        Me.CuentaPagoDefaultLookUpEdit.StyleController = Me.LayoutControl1
        Me.CuentaPagoDefaultLookUpEdit.TabIndex = 38
        '
        'ValidarSoloEnSATCheckEdit
        '
        Me.ValidarSoloEnSATCheckEdit.Location = New System.Drawing.Point(461, 493)
        Me.ValidarSoloEnSATCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidarSoloEnSATCheckEdit.Name = "ValidarSoloEnSATCheckEdit"
        Me.ValidarSoloEnSATCheckEdit.Properties.Caption = "Validar Solo En el SAT"
        Me.ValidarSoloEnSATCheckEdit.Size = New System.Drawing.Size(454, 20)
        Me.ValidarSoloEnSATCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Validar Solo En El SAT"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Para que el servicio de validación de facturas sea más rápido puede validar solo que la factura esté en el SAT para considerarla válida y no realizar una validación detallada."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Soporte Técnico"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.ValidarSoloEnSATCheckEdit.SuperTip = SuperToolTip4
        Me.ValidarSoloEnSATCheckEdit.TabIndex = 37
        '
        'SeEnviaCCCheckEdit
        '
        Me.SeEnviaCCCheckEdit.Location = New System.Drawing.Point(712, 541)
        Me.SeEnviaCCCheckEdit.MenuManager = Me.RibbonControl
        Me.SeEnviaCCCheckEdit.Name = "SeEnviaCCCheckEdit"
        Me.SeEnviaCCCheckEdit.Properties.Caption = "¿Se envía CC?"
        Me.SeEnviaCCCheckEdit.Size = New System.Drawing.Size(91, 20)
        Me.SeEnviaCCCheckEdit.StyleController = Me.LayoutControl1
        Me.SeEnviaCCCheckEdit.TabIndex = 35
        '
        'ConservarNombreCheckEdit
        '
        Me.ConservarNombreCheckEdit.Location = New System.Drawing.Point(513, 517)
        Me.ConservarNombreCheckEdit.MenuManager = Me.RibbonControl
        Me.ConservarNombreCheckEdit.Name = "ConservarNombreCheckEdit"
        Me.ConservarNombreCheckEdit.Properties.Caption = "¿Conservar Nombre Original de XML importado?"
        Me.ConservarNombreCheckEdit.Size = New System.Drawing.Size(251, 20)
        Me.ConservarNombreCheckEdit.StyleController = Me.LayoutControl1
        Me.ConservarNombreCheckEdit.TabIndex = 34
        '
        'chkImprimirAlGenerar
        '
        Me.chkImprimirAlGenerar.Location = New System.Drawing.Point(285, 541)
        Me.chkImprimirAlGenerar.MenuManager = Me.RibbonControl
        Me.chkImprimirAlGenerar.Name = "chkImprimirAlGenerar"
        Me.chkImprimirAlGenerar.Properties.Caption = "Imprimir Factura Después de Generar"
        Me.chkImprimirAlGenerar.Size = New System.Drawing.Size(224, 20)
        Me.chkImprimirAlGenerar.StyleController = Me.LayoutControl1
        Me.chkImprimirAlGenerar.TabIndex = 33
        '
        'chkEnviarAlGenerar
        '
        Me.chkEnviarAlGenerar.Location = New System.Drawing.Point(513, 541)
        Me.chkEnviarAlGenerar.MenuManager = Me.RibbonControl
        Me.chkEnviarAlGenerar.Name = "chkEnviarAlGenerar"
        Me.chkEnviarAlGenerar.Properties.Caption = "Enviar Factura Después de Generar"
        Me.chkEnviarAlGenerar.Size = New System.Drawing.Size(195, 20)
        Me.chkEnviarAlGenerar.StyleController = Me.LayoutControl1
        Me.chkEnviarAlGenerar.TabIndex = 32
        '
        'ChkIsAutoSendAcuse
        '
        Me.ChkIsAutoSendAcuse.Location = New System.Drawing.Point(12, 541)
        Me.ChkIsAutoSendAcuse.MenuManager = Me.RibbonControl
        Me.ChkIsAutoSendAcuse.Name = "ChkIsAutoSendAcuse"
        Me.ChkIsAutoSendAcuse.Properties.Caption = "Enviar Acuse de Cancelación de Forma Automática"
        Me.ChkIsAutoSendAcuse.Size = New System.Drawing.Size(269, 20)
        Me.ChkIsAutoSendAcuse.StyleController = Me.LayoutControl1
        Me.ChkIsAutoSendAcuse.TabIndex = 31
        '
        'chkFormatOutputName
        '
        Me.chkFormatOutputName.Location = New System.Drawing.Point(12, 517)
        Me.chkFormatOutputName.MenuManager = Me.RibbonControl
        Me.chkFormatOutputName.Name = "chkFormatOutputName"
        Me.chkFormatOutputName.Properties.Caption = "Formato [Nombre] archivos exportados"
        Me.chkFormatOutputName.Size = New System.Drawing.Size(233, 20)
        Me.chkFormatOutputName.StyleController = Me.LayoutControl1
        Me.chkFormatOutputName.TabIndex = 24
        '
        'txtFormatOutputName
        '
        Me.txtFormatOutputName.Location = New System.Drawing.Point(249, 517)
        Me.txtFormatOutputName.MenuManager = Me.RibbonControl
        Me.txtFormatOutputName.Name = "txtFormatOutputName"
        Me.txtFormatOutputName.Size = New System.Drawing.Size(260, 20)
        Me.txtFormatOutputName.StyleController = Me.LayoutControl1
        Me.txtFormatOutputName.TabIndex = 25
        '
        'FieldsOperationTextEdit
        '
        Me.FieldsOperationTextEdit.Location = New System.Drawing.Point(551, 128)
        Me.FieldsOperationTextEdit.MenuManager = Me.RibbonControl
        Me.FieldsOperationTextEdit.Name = "FieldsOperationTextEdit"
        Me.FieldsOperationTextEdit.Size = New System.Drawing.Size(209, 20)
        Me.FieldsOperationTextEdit.StyleController = Me.LayoutControl1
        Me.FieldsOperationTextEdit.TabIndex = 30
        '
        'GuardarPDFCheckEdit
        '
        Me.GuardarPDFCheckEdit.Location = New System.Drawing.Point(324, 104)
        Me.GuardarPDFCheckEdit.MenuManager = Me.RibbonControl
        Me.GuardarPDFCheckEdit.Name = "GuardarPDFCheckEdit"
        Me.GuardarPDFCheckEdit.Properties.Caption = "Permitir Guardar PDF de Facturas emitidas"
        Me.GuardarPDFCheckEdit.Size = New System.Drawing.Size(328, 20)
        Me.GuardarPDFCheckEdit.StyleController = Me.LayoutControl1
        Me.GuardarPDFCheckEdit.TabIndex = 29
        '
        'FacturasFijasLookUpEdit
        '
        Me.FacturasFijasLookUpEdit.Location = New System.Drawing.Point(226, 395)
        Me.FacturasFijasLookUpEdit.MenuManager = Me.RibbonControl
        Me.FacturasFijasLookUpEdit.Name = "FacturasFijasLookUpEdit"
        Me.FacturasFijasLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FacturasFijasLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("cve_doc", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("desc_doc", "Nombre")})
        Me.FacturasFijasLookUpEdit.Properties.NullText = "[Seleccione una vista]"
        Me.FacturasFijasLookUpEdit.Size = New System.Drawing.Size(83, 20)
        Me.FacturasFijasLookUpEdit.StyleController = Me.LayoutControl1
        Me.FacturasFijasLookUpEdit.TabIndex = 27
        '
        'CxCContabilizaAutomaticaCheckEdit
        '
        Me.CxCContabilizaAutomaticaCheckEdit.Location = New System.Drawing.Point(327, 80)
        Me.CxCContabilizaAutomaticaCheckEdit.MenuManager = Me.RibbonControl
        Me.CxCContabilizaAutomaticaCheckEdit.Name = "CxCContabilizaAutomaticaCheckEdit"
        Me.CxCContabilizaAutomaticaCheckEdit.Properties.Caption = "CxC Contabilización Automática de Facturas y Notas de Crédito"
        Me.CxCContabilizaAutomaticaCheckEdit.Size = New System.Drawing.Size(329, 20)
        Me.CxCContabilizaAutomaticaCheckEdit.StyleController = Me.LayoutControl1
        Me.CxCContabilizaAutomaticaCheckEdit.TabIndex = 26
        '
        'SimpleButtonConfigPAC
        '
        Me.SimpleButtonConfigPAC.Location = New System.Drawing.Point(414, 206)
        Me.SimpleButtonConfigPAC.Name = "SimpleButtonConfigPAC"
        Me.SimpleButtonConfigPAC.Size = New System.Drawing.Size(265, 22)
        Me.SimpleButtonConfigPAC.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfigPAC.TabIndex = 25
        Me.SimpleButtonConfigPAC.Text = "Configuración [PAC]..."
        '
        'ValidateXMLCheckEdit
        '
        Me.ValidateXMLCheckEdit.Location = New System.Drawing.Point(12, 493)
        Me.ValidateXMLCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidateXMLCheckEdit.Name = "ValidateXMLCheckEdit"
        Me.ValidateXMLCheckEdit.Properties.Caption = "Validar XML por WebService."
        Me.ValidateXMLCheckEdit.Size = New System.Drawing.Size(445, 20)
        Me.ValidateXMLCheckEdit.StyleController = Me.LayoutControl1
        Me.ValidateXMLCheckEdit.TabIndex = 23
        '
        'ImportCFDIdentityCheckEdit
        '
        Me.ImportCFDIdentityCheckEdit.Location = New System.Drawing.Point(12, 469)
        Me.ImportCFDIdentityCheckEdit.MenuManager = Me.RibbonControl
        Me.ImportCFDIdentityCheckEdit.Name = "ImportCFDIdentityCheckEdit"
        Me.ImportCFDIdentityCheckEdit.Properties.Caption = "Importar el proveedor/cliente del documento importado."
        Me.ImportCFDIdentityCheckEdit.Size = New System.Drawing.Size(903, 20)
        Me.ImportCFDIdentityCheckEdit.StyleController = Me.LayoutControl1
        Me.ImportCFDIdentityCheckEdit.TabIndex = 22
        '
        'AllowImportUnauthorizedCheckEdit
        '
        Me.AllowImportUnauthorizedCheckEdit.Location = New System.Drawing.Point(12, 445)
        Me.AllowImportUnauthorizedCheckEdit.MenuManager = Me.RibbonControl
        Me.AllowImportUnauthorizedCheckEdit.Name = "AllowImportUnauthorizedCheckEdit"
        Me.AllowImportUnauthorizedCheckEdit.Properties.Caption = "Permitir importar documentos de proveedores/clientes no registrados."
        Me.AllowImportUnauthorizedCheckEdit.Size = New System.Drawing.Size(903, 20)
        Me.AllowImportUnauthorizedCheckEdit.StyleController = Me.LayoutControl1
        Me.AllowImportUnauthorizedCheckEdit.TabIndex = 21
        '
        'OldDaysAllowedForImportSpinEdit
        '
        Me.OldDaysAllowedForImportSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Location = New System.Drawing.Point(251, 421)
        Me.OldDaysAllowedForImportSpinEdit.MenuManager = Me.RibbonControl
        Me.OldDaysAllowedForImportSpinEdit.Name = "OldDaysAllowedForImportSpinEdit"
        Me.OldDaysAllowedForImportSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OldDaysAllowedForImportSpinEdit.Properties.Mask.EditMask = "n0"
        Me.OldDaysAllowedForImportSpinEdit.Size = New System.Drawing.Size(79, 20)
        Me.OldDaysAllowedForImportSpinEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "Dias de antigüedad permitidos para importación."
        ToolTipItem5.LeftIndent = 6
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Soporte Técnico"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.OldDaysAllowedForImportSpinEdit.SuperTip = SuperToolTip5
        Me.OldDaysAllowedForImportSpinEdit.TabIndex = 20
        '
        'HideExchangeRateCheckEdit
        '
        Me.HideExchangeRateCheckEdit.Location = New System.Drawing.Point(656, 104)
        Me.HideExchangeRateCheckEdit.MenuManager = Me.RibbonControl
        Me.HideExchangeRateCheckEdit.Name = "HideExchangeRateCheckEdit"
        Me.HideExchangeRateCheckEdit.Properties.Caption = "Omitir Paridad [XML]"
        Me.HideExchangeRateCheckEdit.Size = New System.Drawing.Size(259, 20)
        Me.HideExchangeRateCheckEdit.StyleController = Me.LayoutControl1
        Me.HideExchangeRateCheckEdit.TabIndex = 24
        Me.HideExchangeRateCheckEdit.Visible = False
        '
        'ImportedDirectoryButtonEdit
        '
        Me.ImportedDirectoryButtonEdit.Location = New System.Drawing.Point(188, 371)
        Me.ImportedDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportedDirectoryButtonEdit.Name = "ImportedDirectoryButtonEdit"
        Me.ImportedDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportedDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportedDirectoryButtonEdit.Size = New System.Drawing.Size(727, 20)
        Me.ImportedDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportedDirectoryButtonEdit.TabIndex = 19
        '
        'ImportInputDirectoryButtonEdit
        '
        Me.ImportInputDirectoryButtonEdit.Location = New System.Drawing.Point(225, 347)
        Me.ImportInputDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportInputDirectoryButtonEdit.Name = "ImportInputDirectoryButtonEdit"
        Me.ImportInputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportInputDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportInputDirectoryButtonEdit.Size = New System.Drawing.Size(690, 20)
        Me.ImportInputDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportInputDirectoryButtonEdit.TabIndex = 18
        '
        'IdIntegradorTextEdit
        '
        Me.IdIntegradorTextEdit.Location = New System.Drawing.Point(316, 303)
        Me.IdIntegradorTextEdit.MenuManager = Me.RibbonControl
        Me.IdIntegradorTextEdit.Name = "IdIntegradorTextEdit"
        Me.IdIntegradorTextEdit.Size = New System.Drawing.Size(51, 20)
        Me.IdIntegradorTextEdit.StyleController = Me.LayoutControl1
        Me.IdIntegradorTextEdit.TabIndex = 17
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(184, 303)
        Me.PasswordTextEdit.MenuManager = Me.RibbonControl
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Size = New System.Drawing.Size(51, 20)
        Me.PasswordTextEdit.StyleController = Me.LayoutControl1
        Me.PasswordTextEdit.TabIndex = 16
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(60, 303)
        Me.UserNameTextEdit.MenuManager = Me.RibbonControl
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Size = New System.Drawing.Size(62, 20)
        Me.UserNameTextEdit.StyleController = Me.LayoutControl1
        Me.UserNameTextEdit.TabIndex = 15
        '
        'EnProduccionCheckEdit
        '
        Me.EnProduccionCheckEdit.Location = New System.Drawing.Point(280, 206)
        Me.EnProduccionCheckEdit.MenuManager = Me.RibbonControl
        Me.EnProduccionCheckEdit.Name = "EnProduccionCheckEdit"
        Me.EnProduccionCheckEdit.Properties.Caption = "En Producción"
        Me.EnProduccionCheckEdit.Size = New System.Drawing.Size(130, 20)
        Me.EnProduccionCheckEdit.StyleController = Me.LayoutControl1
        Me.EnProduccionCheckEdit.TabIndex = 14
        '
        'PSECFDIComboBoxEdit
        '
        Me.PSECFDIComboBoxEdit.Location = New System.Drawing.Point(112, 206)
        Me.PSECFDIComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIComboBoxEdit.Name = "PSECFDIComboBoxEdit"
        Me.PSECFDIComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.PSECFDIComboBoxEdit.Size = New System.Drawing.Size(164, 20)
        Me.PSECFDIComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Internet"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se solicitará el Timbre Fiscal."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Soporte Técnico"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.PSECFDIComboBoxEdit.SuperTip = SuperToolTip6
        Me.PSECFDIComboBoxEdit.TabIndex = 13
        '
        'ModoAgenciaAutoCheckEdit
        '
        Me.ModoAgenciaAutoCheckEdit.Location = New System.Drawing.Point(12, 104)
        Me.ModoAgenciaAutoCheckEdit.MenuManager = Me.RibbonControl
        Me.ModoAgenciaAutoCheckEdit.Name = "ModoAgenciaAutoCheckEdit"
        Me.ModoAgenciaAutoCheckEdit.Properties.Caption = "Activar Validaciones ""Modo Agencia Automotriz""."
        Me.ModoAgenciaAutoCheckEdit.Size = New System.Drawing.Size(308, 20)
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
        Me.CFDVersionComboBoxEdit.Size = New System.Drawing.Size(373, 20)
        Me.CFDVersionComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "Versión CFD"
        ToolTipItem7.LeftIndent = 6
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Soporte Técnico"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.CFDVersionComboBoxEdit.SuperTip = SuperToolTip7
        Me.CFDVersionComboBoxEdit.TabIndex = 5
        '
        'SpinEditNoDecimalesCFD
        '
        Me.SpinEditNoDecimalesCFD.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Location = New System.Drawing.Point(226, 128)
        Me.SpinEditNoDecimalesCFD.MenuManager = Me.RibbonControl
        Me.SpinEditNoDecimalesCFD.Name = "SpinEditNoDecimalesCFD"
        Me.SpinEditNoDecimalesCFD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEditNoDecimalesCFD.Properties.Mask.EditMask = "n0"
        Me.SpinEditNoDecimalesCFD.Properties.MaxLength = 1
        Me.SpinEditNoDecimalesCFD.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Size = New System.Drawing.Size(94, 20)
        Me.SpinEditNoDecimalesCFD.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "Número de decimales"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Seleccione el número de decimales que contendrá el archivo XML al momento de generar su CFD."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Soporte Técnico"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.SpinEditNoDecimalesCFD.SuperTip = SuperToolTip8
        Me.SpinEditNoDecimalesCFD.TabIndex = 11
        '
        'FhaCFDsCheckEdit
        '
        Me.FhaCFDsCheckEdit.Location = New System.Drawing.Point(12, 80)
        Me.FhaCFDsCheckEdit.MenuManager = Me.RibbonControl
        Me.FhaCFDsCheckEdit.Name = "FhaCFDsCheckEdit"
        Me.FhaCFDsCheckEdit.Properties.Caption = "Mostrar y permitir elegir Fecha de Facturacion al Emitir CFD."
        Me.FhaCFDsCheckEdit.Size = New System.Drawing.Size(311, 20)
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
        Me.ImportProcessComboBoxEdit.Size = New System.Drawing.Size(293, 20)
        Me.ImportProcessComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Proceso de importación de prefacturas"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Con esta opción usted elige cual de los procesos de importación estándar desea importar las prefacturas. Esto le facilitaría el proceso de captura de la información."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Soporte Técnico"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ImportProcessComboBoxEdit.SuperTip = SuperToolTip9
        Me.ImportProcessComboBoxEdit.TabIndex = 6
        '
        'CheckEditWebService
        '
        Me.CheckEditWebService.Enabled = False
        Me.CheckEditWebService.Location = New System.Drawing.Point(660, 80)
        Me.CheckEditWebService.MenuManager = Me.RibbonControl
        Me.CheckEditWebService.Name = "CheckEditWebService"
        Me.CheckEditWebService.Properties.Caption = "Validar Sellos Digitales y Folios por WebService."
        Me.CheckEditWebService.Size = New System.Drawing.Size(255, 20)
        Me.CheckEditWebService.StyleController = Me.LayoutControl1
        Me.CheckEditWebService.TabIndex = 9
        Me.CheckEditWebService.Visible = False
        '
        'SimpleButtonConfig
        '
        Me.SimpleButtonConfig.Location = New System.Drawing.Point(523, 54)
        Me.SimpleButtonConfig.Name = "SimpleButtonConfig"
        Me.SimpleButtonConfig.Size = New System.Drawing.Size(156, 22)
        Me.SimpleButtonConfig.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfig.TabIndex = 7
        Me.SimpleButtonConfig.Text = "Configuración..."
        '
        'ValInternaTextEdit
        '
        Me.ValInternaTextEdit.Location = New System.Drawing.Point(226, 565)
        Me.ValInternaTextEdit.MaximumSize = New System.Drawing.Size(285, 0)
        Me.ValInternaTextEdit.MenuManager = Me.RibbonControl
        Me.ValInternaTextEdit.Name = "ValInternaTextEdit"
        Me.ValInternaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ValInternaTextEdit.Size = New System.Drawing.Size(285, 20)
        Me.ValInternaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem19.Text = "Validacion Interna"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Selección de vaidación interna adicional en importación de facturas"
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Soporte Técnico"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.ValInternaTextEdit.SuperTip = SuperToolTip10
        Me.ValInternaTextEdit.TabIndex = 36
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportProcessLayoutControlItem, Me.LayoutControlItem4, Me.EmptySpaceItem1, Me.SimpleSeparator1, Me.SimpleLabelItem1, Me.SimpleLabelItem2, Me.PSECFDILayoutControlItem, Me.LayoutControlItem10, Me.UserNameLayoutControlItem, Me.PasswordLayoutControlItem, Me.SimpleLabelItem3, Me.ImportInputDirectoryLayoutControlItem, Me.ImportedDirectoryLayoutControlItem, Me.OldDaysAllowedForImportLayoutControlItem, Me.EmptySpaceItem2, Me.LayoutControlItem17, Me.LayoutControlItem18, Me.EmptySpaceItem4, Me.LayoutControlItem1, Me.EmptySpaceItem6, Me.LayoutControlItem8, Me.FormatOutputNameLayoutControlItem, Me.FormatNameLayoutControlItem, Me.LayoutControlItem16, Me.CFDVersionLayoutControlItem, Me.EmptySpaceItem10, Me.EmptySpaceItem12, Me.EmptySpaceItem3, Me.LayoutControlItem7, Me.LayoutControlItem5, Me.LayoutControlItem15, Me.LayoutControlItemNoDecimales, Me.LayoutControlItem6, Me.LayoutControlItem3, Me.HideExchangeRateLayoutControlItem, Me.LayoutControlItem2, Me.EmptySpaceItem11, Me.IdIntegradorLayoutControlItem, Me.EmptySpaceItem13, Me.LayoutControlItem19, Me.LayoutControlItem20, Me.EmptySpaceItem5, Me.LayoutControlItem14, Me.EmptySpaceItem15, Me.LayoutControlItem23, Me.EmptySpaceItem14, Me.EmptySpaceItem18, Me.LayoutControlItem24, Me.LayoutControlItem25, Me.LayoutControlItem26, Me.CuentaPagoDefaultLayoutControlItem, Me.RegimenFiscalLayoutControlItem, Me.LayoutControlItem28, Me.LayoutControlItem29, Me.LayoutControlItem30, Me.LayoutControlItem31, Me.EmptySpaceItem21, Me.EmptySpaceItem22, Me.LayoutControlItem32, Me.PAGLayoutControlItem33, Me.LayoutControlItemTipoClientePago, Me.LayoutControlItem33, Me.LayoutControlItem34})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(927, 621)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportProcessLayoutControlItem
        '
        Me.ImportProcessLayoutControlItem.Control = Me.ImportProcessComboBoxEdit
        Me.ImportProcessLayoutControlItem.CustomizationFormText = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.Location = New System.Drawing.Point(0, 44)
        Me.ImportProcessLayoutControlItem.Name = "ImportProcessLayoutControlItem"
        Me.ImportProcessLayoutControlItem.Size = New System.Drawing.Size(511, 24)
        Me.ImportProcessLayoutControlItem.Text = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SimpleButtonConfig
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(511, 42)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(160, 26)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 164)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(907, 10)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 266)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(907, 1)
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
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(907, 20)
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
        Me.SimpleLabelItem2.Location = New System.Drawing.Point(0, 174)
        Me.SimpleLabelItem2.Name = "SimpleLabelItem2"
        Me.SimpleLabelItem2.Size = New System.Drawing.Size(907, 20)
        Me.SimpleLabelItem2.Text = "CFDI"
        Me.SimpleLabelItem2.TextSize = New System.Drawing.Size(212, 16)
        '
        'PSECFDILayoutControlItem
        '
        Me.PSECFDILayoutControlItem.Control = Me.PSECFDIComboBoxEdit
        Me.PSECFDILayoutControlItem.CustomizationFormText = "PSECFDI :"
        Me.PSECFDILayoutControlItem.Location = New System.Drawing.Point(0, 194)
        Me.PSECFDILayoutControlItem.Name = "PSECFDILayoutControlItem"
        Me.PSECFDILayoutControlItem.Size = New System.Drawing.Size(268, 24)
        Me.PSECFDILayoutControlItem.Text = "PSECFDI :"
        Me.PSECFDILayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PSECFDILayoutControlItem.TextSize = New System.Drawing.Size(95, 13)
        Me.PSECFDILayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.EnProduccionCheckEdit
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(268, 194)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(134, 48)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        '
        'UserNameLayoutControlItem
        '
        Me.UserNameLayoutControlItem.Control = Me.UserNameTextEdit
        Me.UserNameLayoutControlItem.CustomizationFormText = "Usuario :"
        Me.UserNameLayoutControlItem.Location = New System.Drawing.Point(0, 291)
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
        Me.PasswordLayoutControlItem.Location = New System.Drawing.Point(114, 291)
        Me.PasswordLayoutControlItem.Name = "PasswordLayoutControlItem"
        Me.PasswordLayoutControlItem.Size = New System.Drawing.Size(113, 24)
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
        Me.SimpleLabelItem3.Location = New System.Drawing.Point(0, 315)
        Me.SimpleLabelItem3.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem3.Size = New System.Drawing.Size(907, 20)
        Me.SimpleLabelItem3.Text = "Importación de XML"
        Me.SimpleLabelItem3.TextSize = New System.Drawing.Size(212, 16)
        '
        'ImportInputDirectoryLayoutControlItem
        '
        Me.ImportInputDirectoryLayoutControlItem.Control = Me.ImportInputDirectoryButtonEdit
        Me.ImportInputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 335)
        Me.ImportInputDirectoryLayoutControlItem.Name = "ImportInputDirectoryLayoutControlItem"
        Me.ImportInputDirectoryLayoutControlItem.Size = New System.Drawing.Size(907, 24)
        Me.ImportInputDirectoryLayoutControlItem.Text = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportInputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(208, 13)
        Me.ImportInputDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'ImportedDirectoryLayoutControlItem
        '
        Me.ImportedDirectoryLayoutControlItem.Control = Me.ImportedDirectoryButtonEdit
        Me.ImportedDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 359)
        Me.ImportedDirectoryLayoutControlItem.Name = "ImportedDirectoryLayoutControlItem"
        Me.ImportedDirectoryLayoutControlItem.Size = New System.Drawing.Size(907, 24)
        Me.ImportedDirectoryLayoutControlItem.Text = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportedDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(171, 13)
        Me.ImportedDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'OldDaysAllowedForImportLayoutControlItem
        '
        Me.OldDaysAllowedForImportLayoutControlItem.Control = Me.OldDaysAllowedForImportSpinEdit
        Me.OldDaysAllowedForImportLayoutControlItem.CustomizationFormText = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.Location = New System.Drawing.Point(0, 409)
        Me.OldDaysAllowedForImportLayoutControlItem.Name = "OldDaysAllowedForImportLayoutControlItem"
        Me.OldDaysAllowedForImportLayoutControlItem.Size = New System.Drawing.Size(322, 24)
        Me.OldDaysAllowedForImportLayoutControlItem.Text = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.OldDaysAllowedForImportLayoutControlItem.TextSize = New System.Drawing.Size(234, 13)
        Me.OldDaysAllowedForImportLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(752, 409)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(155, 24)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.AllowImportUnauthorizedCheckEdit
        Me.LayoutControlItem17.CustomizationFormText = "LayoutControlItem17"
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 433)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(907, 24)
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem17.TextVisible = False
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.ImportCFDIdentityCheckEdit
        Me.LayoutControlItem18.CustomizationFormText = "LayoutControlItem18"
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 457)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(907, 24)
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem18.TextVisible = False
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(511, 20)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(396, 22)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ValidateXMLCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 481)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(449, 24)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(671, 194)
        Me.EmptySpaceItem6.MinSize = New System.Drawing.Size(104, 24)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(236, 72)
        Me.EmptySpaceItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.FacturasFijasLookUpEdit
        Me.LayoutControlItem8.CustomizationFormText = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 383)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(301, 26)
        Me.LayoutControlItem8.Text = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(212, 13)
        '
        'FormatOutputNameLayoutControlItem
        '
        Me.FormatOutputNameLayoutControlItem.Control = Me.txtFormatOutputName
        Me.FormatOutputNameLayoutControlItem.CustomizationFormText = "Nombre [Exportación Archivos]"
        Me.FormatOutputNameLayoutControlItem.Location = New System.Drawing.Point(237, 505)
        Me.FormatOutputNameLayoutControlItem.Name = "FormatOutputNameLayoutControlItem"
        Me.FormatOutputNameLayoutControlItem.Size = New System.Drawing.Size(264, 24)
        Me.FormatOutputNameLayoutControlItem.Text = "Formato [Nombre] archivos exportados:"
        Me.FormatOutputNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatOutputNameLayoutControlItem.TextVisible = False
        '
        'FormatNameLayoutControlItem
        '
        Me.FormatNameLayoutControlItem.Control = Me.chkFormatOutputName
        Me.FormatNameLayoutControlItem.CustomizationFormText = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Location = New System.Drawing.Point(0, 505)
        Me.FormatNameLayoutControlItem.Name = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Size = New System.Drawing.Size(237, 24)
        Me.FormatNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatNameLayoutControlItem.TextVisible = False
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.ChkIsAutoSendAcuse
        Me.LayoutControlItem16.CustomizationFormText = "LayoutControlItem16"
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 529)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(273, 24)
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextVisible = False
        '
        'CFDVersionLayoutControlItem
        '
        Me.CFDVersionLayoutControlItem.Control = Me.CFDVersionComboBoxEdit
        Me.CFDVersionLayoutControlItem.CustomizationFormText = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.Location = New System.Drawing.Point(0, 20)
        Me.CFDVersionLayoutControlItem.Name = "CFDVersionLayoutControlItem"
        Me.CFDVersionLayoutControlItem.Size = New System.Drawing.Size(447, 24)
        Me.CFDVersionLayoutControlItem.Text = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.CFDVersionLayoutControlItem.TextSize = New System.Drawing.Size(65, 13)
        Me.CFDVersionLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = False
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(322, 409)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(430, 24)
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem12
        '
        Me.EmptySpaceItem12.AllowHotTrack = False
        Me.EmptySpaceItem12.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Location = New System.Drawing.Point(671, 42)
        Me.EmptySpaceItem12.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Size = New System.Drawing.Size(236, 26)
        Me.EmptySpaceItem12.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(447, 20)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(64, 24)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.ModoAgenciaAutoCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 92)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(312, 24)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.FhaCFDsCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 68)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(315, 24)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.GuardarPDFCheckEdit
        Me.LayoutControlItem15.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(312, 92)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(332, 24)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = False
        '
        'LayoutControlItemNoDecimales
        '
        Me.LayoutControlItemNoDecimales.Control = Me.SpinEditNoDecimalesCFD
        Me.LayoutControlItemNoDecimales.CustomizationFormText = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.Location = New System.Drawing.Point(0, 116)
        Me.LayoutControlItemNoDecimales.Name = "LayoutControlItemNoDecimales"
        Me.LayoutControlItemNoDecimales.Size = New System.Drawing.Size(312, 24)
        Me.LayoutControlItemNoDecimales.Text = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CheckEditWebService
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(648, 68)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(259, 24)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        Me.LayoutControlItem6.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CxCContabilizaAutomaticaCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(315, 68)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(333, 24)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'HideExchangeRateLayoutControlItem
        '
        Me.HideExchangeRateLayoutControlItem.Control = Me.HideExchangeRateCheckEdit
        Me.HideExchangeRateLayoutControlItem.CustomizationFormText = "LayoutControlItem2"
        Me.HideExchangeRateLayoutControlItem.Location = New System.Drawing.Point(644, 92)
        Me.HideExchangeRateLayoutControlItem.Name = "HideExchangeRateLayoutControlItem"
        Me.HideExchangeRateLayoutControlItem.Size = New System.Drawing.Size(263, 24)
        Me.HideExchangeRateLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.HideExchangeRateLayoutControlItem.TextVisible = False
        Me.HideExchangeRateLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.SimpleButtonConfigPAC
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(402, 194)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(269, 48)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem11
        '
        Me.EmptySpaceItem11.AllowHotTrack = False
        Me.EmptySpaceItem11.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Location = New System.Drawing.Point(897, 291)
        Me.EmptySpaceItem11.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Size = New System.Drawing.Size(10, 24)
        Me.EmptySpaceItem11.TextSize = New System.Drawing.Size(0, 0)
        '
        'IdIntegradorLayoutControlItem
        '
        Me.IdIntegradorLayoutControlItem.Control = Me.IdIntegradorTextEdit
        Me.IdIntegradorLayoutControlItem.CustomizationFormText = "Id Integrador :"
        Me.IdIntegradorLayoutControlItem.Location = New System.Drawing.Point(227, 291)
        Me.IdIntegradorLayoutControlItem.Name = "IdIntegradorLayoutControlItem"
        Me.IdIntegradorLayoutControlItem.Size = New System.Drawing.Size(132, 24)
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
        Me.EmptySpaceItem13.Location = New System.Drawing.Point(716, 383)
        Me.EmptySpaceItem13.Name = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Size = New System.Drawing.Size(191, 26)
        Me.EmptySpaceItem13.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.Control = Me.chkEnviarAlGenerar
        Me.LayoutControlItem19.CustomizationFormText = "LayoutControlItem19"
        Me.LayoutControlItem19.Location = New System.Drawing.Point(501, 529)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(199, 24)
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem19.TextVisible = False
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.chkImprimirAlGenerar
        Me.LayoutControlItem20.CustomizationFormText = "LayoutControlItem20"
        Me.LayoutControlItem20.Location = New System.Drawing.Point(273, 529)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(228, 24)
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem20.TextVisible = False
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(752, 116)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(155, 24)
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.FieldsOperationTextEdit
        Me.LayoutControlItem14.CustomizationFormText = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.Location = New System.Drawing.Point(325, 116)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(427, 24)
        Me.LayoutControlItem14.Text = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(212, 13)
        '
        'EmptySpaceItem15
        '
        Me.EmptySpaceItem15.AllowHotTrack = False
        Me.EmptySpaceItem15.CustomizationFormText = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Location = New System.Drawing.Point(312, 116)
        Me.EmptySpaceItem15.Name = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Size = New System.Drawing.Size(13, 24)
        Me.EmptySpaceItem15.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.ConservarNombreCheckEdit
        Me.LayoutControlItem23.CustomizationFormText = "LayoutControlItem23"
        Me.LayoutControlItem23.Location = New System.Drawing.Point(501, 505)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(255, 24)
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem23.TextVisible = False
        '
        'EmptySpaceItem14
        '
        Me.EmptySpaceItem14.AllowHotTrack = False
        Me.EmptySpaceItem14.CustomizationFormText = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Location = New System.Drawing.Point(756, 505)
        Me.EmptySpaceItem14.Name = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Size = New System.Drawing.Size(151, 24)
        Me.EmptySpaceItem14.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem18
        '
        Me.EmptySpaceItem18.AllowHotTrack = False
        Me.EmptySpaceItem18.CustomizationFormText = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Location = New System.Drawing.Point(795, 529)
        Me.EmptySpaceItem18.Name = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Size = New System.Drawing.Size(112, 24)
        Me.EmptySpaceItem18.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem24
        '
        Me.LayoutControlItem24.Control = Me.SeEnviaCCCheckEdit
        Me.LayoutControlItem24.CustomizationFormText = "LayoutControlItem24"
        Me.LayoutControlItem24.Location = New System.Drawing.Point(700, 529)
        Me.LayoutControlItem24.Name = "LayoutControlItem24"
        Me.LayoutControlItem24.Size = New System.Drawing.Size(95, 24)
        Me.LayoutControlItem24.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem24.TextVisible = False
        '
        'LayoutControlItem25
        '
        Me.LayoutControlItem25.Control = Me.ValInternaTextEdit
        Me.LayoutControlItem25.CustomizationFormText = "Validación Interna: "
        Me.LayoutControlItem25.Location = New System.Drawing.Point(0, 553)
        Me.LayoutControlItem25.Name = "LayoutControlItem25"
        Me.LayoutControlItem25.Size = New System.Drawing.Size(907, 24)
        Me.LayoutControlItem25.Text = "Validación Interna: "
        Me.LayoutControlItem25.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem26
        '
        Me.LayoutControlItem26.Control = Me.ValidarSoloEnSATCheckEdit
        Me.LayoutControlItem26.CustomizationFormText = "LayoutControlItem26"
        Me.LayoutControlItem26.Location = New System.Drawing.Point(449, 481)
        Me.LayoutControlItem26.Name = "LayoutControlItem26"
        Me.LayoutControlItem26.Size = New System.Drawing.Size(458, 24)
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
        Me.CuentaPagoDefaultLayoutControlItem.Location = New System.Drawing.Point(0, 242)
        Me.CuentaPagoDefaultLayoutControlItem.Name = "CuentaPagoDefaultLayoutControlItem"
        Me.CuentaPagoDefaultLayoutControlItem.Size = New System.Drawing.Size(402, 24)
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
        Me.RegimenFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 140)
        Me.RegimenFiscalLayoutControlItem.Name = "RegimenFiscalLayoutControlItem"
        Me.RegimenFiscalLayoutControlItem.Size = New System.Drawing.Size(907, 24)
        Me.RegimenFiscalLayoutControlItem.Text = "Regimen Fiscal:"
        Me.RegimenFiscalLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem28
        '
        Me.LayoutControlItem28.Control = Me.ListaImportTextEdit
        Me.LayoutControlItem28.CustomizationFormText = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.Location = New System.Drawing.Point(0, 577)
        Me.LayoutControlItem28.Name = "LayoutControlItem28"
        Me.LayoutControlItem28.Size = New System.Drawing.Size(449, 24)
        Me.LayoutControlItem28.Text = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem29
        '
        Me.LayoutControlItem29.Control = Me.ComboRetroalimentacion
        Me.LayoutControlItem29.CustomizationFormText = "Proceso de retroalimentación"
        Me.LayoutControlItem29.Location = New System.Drawing.Point(301, 383)
        Me.LayoutControlItem29.MaxSize = New System.Drawing.Size(0, 24)
        Me.LayoutControlItem29.MinSize = New System.Drawing.Size(268, 24)
        Me.LayoutControlItem29.Name = "LayoutControlItem29"
        Me.LayoutControlItem29.Size = New System.Drawing.Size(334, 26)
        Me.LayoutControlItem29.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem29.Text = "Proceso de retroalimentación:"
        Me.LayoutControlItem29.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem30
        '
        Me.LayoutControlItem30.Control = Me.FeedBackProcessSimpleButton1
        Me.LayoutControlItem30.CustomizationFormText = "LayoutControlItem30"
        Me.LayoutControlItem30.Location = New System.Drawing.Point(635, 383)
        Me.LayoutControlItem30.Name = "LayoutControlItem30"
        Me.LayoutControlItem30.Size = New System.Drawing.Size(81, 26)
        Me.LayoutControlItem30.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem30.TextVisible = False
        '
        'LayoutControlItem31
        '
        Me.LayoutControlItem31.Control = Me.SerieNCAnticipoTextEdit
        Me.LayoutControlItem31.CustomizationFormText = "Serie NC Anticipo"
        Me.LayoutControlItem31.Location = New System.Drawing.Point(402, 242)
        Me.LayoutControlItem31.MinSize = New System.Drawing.Size(268, 24)
        Me.LayoutControlItem31.Name = "LayoutControlItem31"
        Me.LayoutControlItem31.Size = New System.Drawing.Size(269, 24)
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
        Me.EmptySpaceItem21.Location = New System.Drawing.Point(627, 267)
        Me.EmptySpaceItem21.Name = "EmptySpaceItem21"
        Me.EmptySpaceItem21.Size = New System.Drawing.Size(280, 24)
        Me.EmptySpaceItem21.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem22
        '
        Me.EmptySpaceItem22.AllowHotTrack = False
        Me.EmptySpaceItem22.CustomizationFormText = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Location = New System.Drawing.Point(268, 267)
        Me.EmptySpaceItem22.Name = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Size = New System.Drawing.Size(90, 24)
        Me.EmptySpaceItem22.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem32
        '
        Me.LayoutControlItem32.Control = Me.AppendTaxAlwaysCheckEdit
        Me.LayoutControlItem32.CustomizationFormText = "LayoutControlItem32"
        Me.LayoutControlItem32.Location = New System.Drawing.Point(0, 267)
        Me.LayoutControlItem32.Name = "LayoutControlItem32"
        Me.LayoutControlItem32.Size = New System.Drawing.Size(268, 24)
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
        Me.PAGLayoutControlItem33.Location = New System.Drawing.Point(358, 267)
        Me.PAGLayoutControlItem33.Name = "PAGLayoutControlItem33"
        Me.PAGLayoutControlItem33.Size = New System.Drawing.Size(269, 24)
        Me.PAGLayoutControlItem33.Text = "Series Pago Default:"
        Me.PAGLayoutControlItem33.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItemTipoClientePago
        '
        Me.LayoutControlItemTipoClientePago.ContentVisible = False
        Me.LayoutControlItemTipoClientePago.Control = Me.TipoPagoComboBoxEdit
        Me.LayoutControlItemTipoClientePago.CustomizationFormText = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.Location = New System.Drawing.Point(359, 291)
        Me.LayoutControlItemTipoClientePago.Name = "LayoutControlItemTipoClientePago"
        Me.LayoutControlItemTipoClientePago.Size = New System.Drawing.Size(538, 24)
        Me.LayoutControlItemTipoClientePago.Text = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem33
        '
        Me.LayoutControlItem33.Control = Me.CorreosPagoTextEdit
        Me.LayoutControlItem33.CustomizationFormText = "Correos CC Pago"
        Me.LayoutControlItem33.FillControlToClientArea = False
        Me.LayoutControlItem33.Location = New System.Drawing.Point(449, 577)
        Me.LayoutControlItem33.Name = "LayoutControlItem33"
        Me.LayoutControlItem33.Size = New System.Drawing.Size(458, 24)
        Me.LayoutControlItem33.Text = "Correos CC Pago"
        Me.LayoutControlItem33.TextSize = New System.Drawing.Size(212, 13)
        '
        'LayoutControlItem34
        '
        Me.LayoutControlItem34.Control = Me.PSECFDIConsultasComboBoxEdit
        Me.LayoutControlItem34.Location = New System.Drawing.Point(0, 218)
        Me.LayoutControlItem34.Name = "LayoutControlItem34"
        Me.LayoutControlItem34.Size = New System.Drawing.Size(268, 24)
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
        Me.XtraTabControl.Size = New System.Drawing.Size(946, 504)
        Me.XtraTabControl.TabIndex = 1
        Me.XtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPageGeneral, Me.XtraTabPageModulos})
        '
        'XtraTabPageGeneral
        '
        Me.XtraTabPageGeneral.Controls.Add(Me.LayoutControl1)
        Me.XtraTabPageGeneral.Name = "XtraTabPageGeneral"
        Me.XtraTabPageGeneral.Size = New System.Drawing.Size(944, 479)
        Me.XtraTabPageGeneral.Text = "General"
        '
        'XtraTabPageModulos
        '
        Me.XtraTabPageModulos.Controls.Add(Me.LayoutControl2)
        Me.XtraTabPageModulos.Name = "XtraTabPageModulos"
        Me.XtraTabPageModulos.Size = New System.Drawing.Size(778, 389)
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
        Me.LayoutControl2.Size = New System.Drawing.Size(778, 389)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'IdProyectoHistrorialButtonEdit
        '
        Me.IdProyectoHistrorialButtonEdit.Location = New System.Drawing.Point(362, 286)
        Me.IdProyectoHistrorialButtonEdit.MenuManager = Me.RibbonControl
        Me.IdProyectoHistrorialButtonEdit.Name = "IdProyectoHistrorialButtonEdit"
        Me.IdProyectoHistrorialButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.IdProyectoHistrorialButtonEdit.Size = New System.Drawing.Size(404, 20)
        Me.IdProyectoHistrorialButtonEdit.StyleController = Me.LayoutControl2
        Me.IdProyectoHistrorialButtonEdit.TabIndex = 10
        '
        'CierresDiariosCheckEdit
        '
        Me.CierresDiariosCheckEdit.Location = New System.Drawing.Point(12, 286)
        Me.CierresDiariosCheckEdit.MenuManager = Me.RibbonControl
        Me.CierresDiariosCheckEdit.Name = "CierresDiariosCheckEdit"
        Me.CierresDiariosCheckEdit.Properties.Caption = "Activar Cierres Diarios"
        Me.CierresDiariosCheckEdit.Size = New System.Drawing.Size(129, 20)
        Me.CierresDiariosCheckEdit.StyleController = Me.LayoutControl2
        Me.CierresDiariosCheckEdit.TabIndex = 9
        '
        'chkAllowExtraData
        '
        Me.chkAllowExtraData.Location = New System.Drawing.Point(12, 164)
        Me.chkAllowExtraData.MenuManager = Me.RibbonControl
        Me.chkAllowExtraData.Name = "chkAllowExtraData"
        Me.chkAllowExtraData.Properties.Caption = "CheckEdit1"
        Me.chkAllowExtraData.Size = New System.Drawing.Size(754, 20)
        Me.chkAllowExtraData.StyleController = Me.LayoutControl2
        Me.chkAllowExtraData.TabIndex = 8
        '
        'Send2ZalrevikCheckEdit
        '
        Me.Send2ZalrevikCheckEdit.Location = New System.Drawing.Point(12, 56)
        Me.Send2ZalrevikCheckEdit.MenuManager = Me.RibbonControl
        Me.Send2ZalrevikCheckEdit.Name = "Send2ZalrevikCheckEdit"
        Me.Send2ZalrevikCheckEdit.Properties.Caption = "Envío automatico a Zalrevik"
        Me.Send2ZalrevikCheckEdit.Size = New System.Drawing.Size(754, 20)
        Me.Send2ZalrevikCheckEdit.StyleController = Me.LayoutControl2
        Me.Send2ZalrevikCheckEdit.TabIndex = 7
        '
        'chkDigitalizadorValidaNET
        '
        Me.chkDigitalizadorValidaNET.Location = New System.Drawing.Point(12, 242)
        Me.chkDigitalizadorValidaNET.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorValidaNET.Name = "chkDigitalizadorValidaNET"
        Me.chkDigitalizadorValidaNET.Properties.Caption = "Activar Módulo Digitalizador [Valida.NET]"
        Me.chkDigitalizadorValidaNET.Size = New System.Drawing.Size(754, 20)
        Me.chkDigitalizadorValidaNET.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorValidaNET.TabIndex = 6
        '
        'chkDigitalizadorFacturak
        '
        Me.chkDigitalizadorFacturak.Location = New System.Drawing.Point(12, 218)
        Me.chkDigitalizadorFacturak.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorFacturak.Name = "chkDigitalizadorFacturak"
        Me.chkDigitalizadorFacturak.Properties.Caption = "Activar Módulo Digitalizador [Facturak]"
        Me.chkDigitalizadorFacturak.Size = New System.Drawing.Size(754, 20)
        Me.chkDigitalizadorFacturak.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorFacturak.TabIndex = 5
        '
        'ProjectIdButtonEdit1
        '
        Me.ProjectIdButtonEdit1.Location = New System.Drawing.Point(229, 32)
        Me.ProjectIdButtonEdit1.MenuManager = Me.RibbonControl
        Me.ProjectIdButtonEdit1.Name = "ProjectIdButtonEdit1"
        Me.ProjectIdButtonEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProjectIdButtonEdit1.Size = New System.Drawing.Size(537, 20)
        Me.ProjectIdButtonEdit1.StyleController = Me.LayoutControl2
        Me.ProjectIdButtonEdit1.TabIndex = 4
        '
        'SINFIdTextEdit
        '
        Me.SINFIdTextEdit.Location = New System.Drawing.Point(229, 111)
        Me.SINFIdTextEdit.MenuManager = Me.RibbonControl
        Me.SINFIdTextEdit.Name = "SINFIdTextEdit"
        Me.SINFIdTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SINFIdTextEdit.Size = New System.Drawing.Size(537, 20)
        Me.SINFIdTextEdit.StyleController = Me.LayoutControl2
        Me.SINFIdTextEdit.TabIndex = 11
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "Root"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SimpleLabelItem6, Me.EmptySpaceItem7, Me.ProjectIdLayoutControlItem1, Me.SimpleLabelItem7, Me.EmptySpaceItem8, Me.LayoutControlItem9, Me.LayoutControlItem11, Me.LayoutControlItem12, Me.SimpleLabelItem5, Me.LayoutControlItem13, Me.EmptySpaceItem9, Me.EmptySpaceItem16, Me.SimpleLabelItem8, Me.LayoutControlItem21, Me.LayoutControlItem22, Me.EmptySpaceItem20, Me.EmptySpaceItem17, Me.SimpleLabelItem9, Me.LayoutControlItem27})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(778, 389)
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
        Me.SimpleLabelItem6.Size = New System.Drawing.Size(758, 20)
        Me.SimpleLabelItem6.Text = "Zalrevik"
        Me.SimpleLabelItem6.TextSize = New System.Drawing.Size(214, 16)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(0, 331)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(758, 28)
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'ProjectIdLayoutControlItem1
        '
        Me.ProjectIdLayoutControlItem1.Control = Me.ProjectIdButtonEdit1
        Me.ProjectIdLayoutControlItem1.CustomizationFormText = "Proyecto Zalrevik:"
        Me.ProjectIdLayoutControlItem1.Location = New System.Drawing.Point(0, 20)
        Me.ProjectIdLayoutControlItem1.Name = "ProjectIdLayoutControlItem1"
        Me.ProjectIdLayoutControlItem1.Size = New System.Drawing.Size(758, 24)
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
        Me.SimpleLabelItem7.Location = New System.Drawing.Point(0, 186)
        Me.SimpleLabelItem7.Name = "SimpleLabelItem7"
        Me.SimpleLabelItem7.Size = New System.Drawing.Size(758, 20)
        Me.SimpleLabelItem7.Text = "Digitalizador"
        Me.SimpleLabelItem7.TextSize = New System.Drawing.Size(214, 16)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(0, 68)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(758, 11)
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.chkDigitalizadorFacturak
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 206)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(758, 24)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.chkDigitalizadorValidaNET
        Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 230)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(758, 24)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.Send2ZalrevikCheckEdit
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 44)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(758, 24)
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
        Me.SimpleLabelItem5.Location = New System.Drawing.Point(0, 134)
        Me.SimpleLabelItem5.Name = "SimpleLabelItem5"
        Me.SimpleLabelItem5.Size = New System.Drawing.Size(758, 18)
        Me.SimpleLabelItem5.Text = "Valida.NET"
        Me.SimpleLabelItem5.TextSize = New System.Drawing.Size(214, 14)
        Me.SimpleLabelItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.chkAllowExtraData
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 152)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(758, 24)
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextVisible = False
        Me.LayoutControlItem13.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = False
        Me.EmptySpaceItem9.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(0, 176)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(758, 10)
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.EmptySpaceItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem16
        '
        Me.EmptySpaceItem16.AllowHotTrack = False
        Me.EmptySpaceItem16.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Location = New System.Drawing.Point(0, 298)
        Me.EmptySpaceItem16.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Size = New System.Drawing.Size(758, 33)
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
        Me.SimpleLabelItem8.Location = New System.Drawing.Point(0, 254)
        Me.SimpleLabelItem8.Name = "SimpleLabelItem8"
        Me.SimpleLabelItem8.Size = New System.Drawing.Size(758, 20)
        Me.SimpleLabelItem8.Text = "Cierres Diarios"
        Me.SimpleLabelItem8.TextSize = New System.Drawing.Size(214, 16)
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.CierresDiariosCheckEdit
        Me.LayoutControlItem21.CustomizationFormText = "LayoutControlItem21"
        Me.LayoutControlItem21.Location = New System.Drawing.Point(0, 274)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(133, 24)
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem21.TextVisible = False
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.IdProyectoHistrorialButtonEdit
        Me.LayoutControlItem22.CustomizationFormText = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.Location = New System.Drawing.Point(133, 274)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(625, 24)
        Me.LayoutControlItem22.Text = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(214, 13)
        '
        'EmptySpaceItem20
        '
        Me.EmptySpaceItem20.AllowHotTrack = False
        Me.EmptySpaceItem20.CustomizationFormText = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Location = New System.Drawing.Point(0, 359)
        Me.EmptySpaceItem20.Name = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Size = New System.Drawing.Size(758, 10)
        Me.EmptySpaceItem20.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem17
        '
        Me.EmptySpaceItem17.AllowHotTrack = False
        Me.EmptySpaceItem17.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Location = New System.Drawing.Point(0, 123)
        Me.EmptySpaceItem17.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Size = New System.Drawing.Size(758, 11)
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
        Me.SimpleLabelItem9.Location = New System.Drawing.Point(0, 79)
        Me.SimpleLabelItem9.Name = "SimpleLabelItem9"
        Me.SimpleLabelItem9.Size = New System.Drawing.Size(758, 20)
        Me.SimpleLabelItem9.Text = "SINF"
        Me.SimpleLabelItem9.TextSize = New System.Drawing.Size(214, 16)
        '
        'LayoutControlItem27
        '
        Me.LayoutControlItem27.Control = Me.SINFIdTextEdit
        Me.LayoutControlItem27.CustomizationFormText = "Proyecto SINF:"
        Me.LayoutControlItem27.Location = New System.Drawing.Point(0, 99)
        Me.LayoutControlItem27.Name = "LayoutControlItem27"
        Me.LayoutControlItem27.Size = New System.Drawing.Size(758, 24)
        Me.LayoutControlItem27.Text = "Proyecto SINF:"
        Me.LayoutControlItem27.TextSize = New System.Drawing.Size(214, 13)
        '
        'xFEC670011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(946, 669)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC670011.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC670011"
        Me.Text = "Configuración General de Facturak"
        Me.UrlDocumentation = "http://docs.example/Extranet/FindDocumentation.aspx?MN=Vendor&FN=eBookGeneralRibbonForm"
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

    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Private WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Private WithEvents GeneralLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Private WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Private WithEvents CFDVersionComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents ModoAgenciaAutoCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents PSECFDIComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents EnProduccionCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents IdIntegradorTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents ImportInputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents ImportedDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents HideExchangeRateCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents OldDaysAllowedForImportSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private WithEvents AllowImportUnauthorizedCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents ImportCFDIdentityCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents ValidateXMLCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SimpleButtonConfigPAC As DevExpress.XtraEditors.SimpleButton
    Private WithEvents CxCContabilizaAutomaticaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents FacturasFijasLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Private WithEvents GuardarPDFCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents FieldsOperationTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents txtFormatOutputName As DevExpress.XtraEditors.TextEdit
    Private WithEvents chkFormatOutputName As DevExpress.XtraEditors.CheckEdit
    Private WithEvents ChkIsAutoSendAcuse As DevExpress.XtraEditors.CheckEdit
    Private WithEvents chkEnviarAlGenerar As DevExpress.XtraEditors.CheckEdit
    Private WithEvents chkImprimirAlGenerar As DevExpress.XtraEditors.CheckEdit
    Private WithEvents ConservarNombreCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SeEnviaCCCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents ValidarSoloEnSATCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents CuentaPagoDefaultLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Private WithEvents RegimenFiscalTextEdit As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents ListaImportTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents ComboRetroalimentacion As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents FeedBackProcessSimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Private WithEvents SerieNCAnticipoTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents AppendTaxAlwaysCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SeriesPAGComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents TipoPagoComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents CorreosPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Private WithEvents PSECFDIConsultasComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit

#Region "Controles Layout Conf. General"
    Private WithEvents ImportProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Private WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents SimpleLabelItem2 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents PSECFDILayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents UserNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents PasswordLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents SimpleLabelItem3 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents ImportInputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents ImportedDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents OldDaysAllowedForImportLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents FormatOutputNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents FormatNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents CFDVersionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem10 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem12 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItemNoDecimales As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents HideExchangeRateLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem11 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents IdIntegradorLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem13 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem19 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem20 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem15 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem23 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem14 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem18 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem24 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem25 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem26 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents CuentaPagoDefaultLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents RegimenFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem28 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem29 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem30 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem31 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem21 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem22 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem32 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents PAGLayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItemTipoClientePago As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem33 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem34 As DevExpress.XtraLayout.LayoutControlItem
#End Region

    Private WithEvents XtraTabControl As DevExpress.XtraTab.XtraTabControl
    Private WithEvents XtraTabPageGeneral As DevExpress.XtraTab.XtraTabPage
    Private WithEvents XtraTabPageModulos As DevExpress.XtraTab.XtraTabPage
    Private WithEvents VerificarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Private WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents ProjectIdButtonEdit1 As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents chkDigitalizadorFacturak As DevExpress.XtraEditors.CheckEdit
    Private WithEvents chkDigitalizadorValidaNET As DevExpress.XtraEditors.CheckEdit
    Private WithEvents Send2ZalrevikCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Private WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
#Region "Controles Layout Conf. Módulos"
    Private WithEvents SimpleLabelItem6 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents ProjectIdLayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents SimpleLabelItem7 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents SimpleLabelItem5 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem9 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem16 As DevExpress.XtraLayout.EmptySpaceItem
#End Region
    Private WithEvents CachedRpt_Fctrk_Retencion1 As Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion
    Private WithEvents CachedRpt_Fctrk_Retencion2 As Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion
    Private WithEvents ProjectIdLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents ImportProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents CheckEditWebService As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SimpleButtonConfig As DevExpress.XtraEditors.SimpleButton
    Private WithEvents FhaCFDsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SpinEditNoDecimalesCFD As DevExpress.XtraEditors.SpinEdit
    Private WithEvents IdProyectoHistrorialButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents SimpleLabelItem4 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents ValInternaTextEdit As DevExpress.XtraEditors.ComboBoxEdit
#Region "controles layout conf modulos"
    Private WithEvents SimpleLabelItem8 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents LayoutControlItem21 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem22 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents EmptySpaceItem20 As DevExpress.XtraLayout.EmptySpaceItem
#End Region
    Private WithEvents chkAllowExtraData As DevExpress.XtraEditors.CheckEdit
    Private WithEvents EmptySpaceItem17 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents CierresDiariosCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private WithEvents SimpleLabelItem9 As DevExpress.XtraLayout.SimpleLabelItem
    Private WithEvents SINFIdTextEdit As DevExpress.XtraEditors.ButtonEdit
    Private WithEvents LayoutControlItem27 As DevExpress.XtraLayout.LayoutControlItem
End Class
