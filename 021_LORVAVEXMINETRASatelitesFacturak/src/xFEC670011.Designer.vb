Imports LORVAVEX.MINETRA.WinForms
Imports System.Xml
Imports System.Drawing.Drawing2D
Partial Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC670011))
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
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
        Me.VerifyPACSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CuentaPagoButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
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
        Me.LayoutControlItem35 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem36 = New DevExpress.XtraLayout.LayoutControlItem()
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
        CType(Me.RibbonControl,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ClientPanel,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ClientPanel.SuspendLayout
        CType(Me.GeneralSmallImageCollection,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.RepositoryItemProgressBar1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LargeImageCollection,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SmallImageCollection,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.GeneralLayoutControlGroup,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControl1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.LayoutControl1.SuspendLayout
        CType(Me.CuentaPagoButtonEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PSECFDIConsultasComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CorreosPagoTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.TipoPagoComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SeriesPAGComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.AppendTaxAlwaysCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SerieNCAnticipoTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ComboRetroalimentacion.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ListaImportTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.RegimenFiscalTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ValidarSoloEnSATCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SeEnviaCCCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ConservarNombreCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkImprimirAlGenerar.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkEnviarAlGenerar.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ChkIsAutoSendAcuse.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkFormatOutputName.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.txtFormatOutputName.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.FieldsOperationTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.GuardarPDFCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.FacturasFijasLookUpEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CxCContabilizaAutomaticaCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ValidateXMLCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportCFDIdentityCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.HideExchangeRateCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportedDirectoryButtonEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportInputDirectoryButtonEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.IdIntegradorTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PasswordTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.UserNameTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EnProduccionCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PSECFDIComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ModoAgenciaAutoCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CFDVersionComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SpinEditNoDecimalesCFD.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.FhaCFDsCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportProcessComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CheckEditWebService.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ValInternaTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlGroup1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportProcessLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem4,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleSeparator1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PSECFDILayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem10,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.UserNameLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PasswordLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem3,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportInputDirectoryLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ImportedDirectoryLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.OldDaysAllowedForImportLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem17,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem18,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem4,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem6,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem8,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.FormatOutputNameLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.FormatNameLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem16,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CFDVersionLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem10,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem12,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem3,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem7,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem5,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem15,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItemNoDecimales,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem6,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem3,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.HideExchangeRateLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem11,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.IdIntegradorLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem13,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem19,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem20,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem5,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem14,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem15,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem23,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem14,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem18,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem24,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem25,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem26,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.RegimenFiscalLayoutControlItem,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem28,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem29,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem30,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem31,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem21,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem22,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem32,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PAGLayoutControlItem33,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItemTipoClientePago,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem33,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem34,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem35,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem36,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem4,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.XtraTabControl,System.ComponentModel.ISupportInitialize).BeginInit
        Me.XtraTabControl.SuspendLayout
        Me.XtraTabPageGeneral.SuspendLayout
        Me.XtraTabPageModulos.SuspendLayout
        CType(Me.LayoutControl2,System.ComponentModel.ISupportInitialize).BeginInit
        Me.LayoutControl2.SuspendLayout
        CType(Me.IdProyectoHistrorialButtonEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.CierresDiariosCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkAllowExtraData.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Send2ZalrevikCheckEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkDigitalizadorValidaNET.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.chkDigitalizadorFacturak.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ProjectIdButtonEdit1.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SINFIdTextEdit.Properties,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlGroup2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem6,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem7,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.ProjectIdLayoutControlItem1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem7,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem8,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem9,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem11,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem12,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem5,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem13,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem9,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem16,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem8,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem21,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem22,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem20,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.EmptySpaceItem17,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SimpleLabelItem9,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.LayoutControlItem27,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"),System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarLargeButtonItem, Me.VerificarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1096, 160)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = false
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 160)
        Me.ClientPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.ClientPanel.Size = New System.Drawing.Size(1096, 626)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"),DevExpress.Utils.ImageCollectionStreamer)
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
        Me.VerificarBarButtonItem.ImageOptions.Image = CType(resources.GetObject("VerificarBarButtonItem.ImageOptions.Image"),System.Drawing.Image)
        Me.VerificarBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("VerificarBarButtonItem.ImageOptions.LargeImage"),System.Drawing.Image)
        Me.VerificarBarButtonItem.Name = "VerificarBarButtonItem"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"),DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Save.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"),DevExpress.Utils.ImageCollectionStreamer)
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
        Me.LayoutControl1.Controls.Add(Me.VerifyPACSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.CuentaPagoButtonEdit)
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
        Me.LayoutControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(1055, 251, 445, 500))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = false
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1089, 592)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'VerifyPACSimpleButton
        '
        Me.VerifyPACSimpleButton.Location = New System.Drawing.Point(799, 220)
        Me.VerifyPACSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.VerifyPACSimpleButton.Name = "VerifyPACSimpleButton"
        Me.VerifyPACSimpleButton.Size = New System.Drawing.Size(272, 27)
        Me.VerifyPACSimpleButton.StyleController = Me.LayoutControl1
        Me.VerifyPACSimpleButton.TabIndex = 50
        Me.VerifyPACSimpleButton.Text = "Verificar PAC"
        '
        'CuentaPagoButtonEdit
        '
        Me.CuentaPagoButtonEdit.Location = New System.Drawing.Point(269, 275)
        Me.CuentaPagoButtonEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CuentaPagoButtonEdit.MenuManager = Me.RibbonControl
        Me.CuentaPagoButtonEdit.Name = "CuentaPagoButtonEdit"
        Me.CuentaPagoButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.CuentaPagoButtonEdit.Size = New System.Drawing.Size(210, 22)
        Me.CuentaPagoButtonEdit.StyleController = Me.LayoutControl1
        Me.CuentaPagoButtonEdit.TabIndex = 49
        '
        'PSECFDIConsultasComboBoxEdit
        '
        Me.PSECFDIConsultasComboBoxEdit.Location = New System.Drawing.Point(128, 246)
        Me.PSECFDIConsultasComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PSECFDIConsultasComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIConsultasComboBoxEdit.Name = "PSECFDIConsultasComboBoxEdit"
        Me.PSECFDIConsultasComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIConsultasComboBoxEdit.Size = New System.Drawing.Size(194, 22)
        Me.PSECFDIConsultasComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Interne"& _ 
    "t"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se soli"& _ 
    "citarán las consultas, principalmente para la cancelación."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem5)
        SuperToolTip2.Items.Add(ToolTipItem5)
        SuperToolTip2.Items.Add(ToolTipTitleItem6)
        Me.PSECFDIConsultasComboBoxEdit.SuperTip = SuperToolTip2
        Me.PSECFDIConsultasComboBoxEdit.TabIndex = 48
        '
        'CorreosPagoTextEdit
        '
        Me.CorreosPagoTextEdit.Location = New System.Drawing.Point(796, 635)
        Me.CorreosPagoTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CorreosPagoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreosPagoTextEdit.Name = "CorreosPagoTextEdit"
        Me.CorreosPagoTextEdit.Size = New System.Drawing.Size(275, 22)
        Me.CorreosPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CorreosPagoTextEdit.TabIndex = 47
        '
        'TipoPagoComboBoxEdit
        '
        Me.TipoPagoComboBoxEdit.Location = New System.Drawing.Point(692, 329)
        Me.TipoPagoComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TipoPagoComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TipoPagoComboBoxEdit.Name = "TipoPagoComboBoxEdit"
        Me.TipoPagoComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoPagoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TipoPagoComboBoxEdit.Size = New System.Drawing.Size(367, 22)
        Me.TipoPagoComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TipoPagoComboBoxEdit.TabIndex = 46
        '
        'SeriesPAGComboBoxEdit
        '
        Me.SeriesPAGComboBoxEdit.Location = New System.Drawing.Point(689, 303)
        Me.SeriesPAGComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SeriesPAGComboBoxEdit.MenuManager = Me.RibbonControl
        Me.SeriesPAGComboBoxEdit.Name = "SeriesPAGComboBoxEdit"
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.SeriesPAGComboBoxEdit.Properties.Appearance.Options.UseForeColor = true
        Me.SeriesPAGComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SeriesPAGComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.SeriesPAGComboBoxEdit.Size = New System.Drawing.Size(62, 22)
        Me.SeriesPAGComboBoxEdit.StyleController = Me.LayoutControl1
        Me.SeriesPAGComboBoxEdit.TabIndex = 45
        '
        'AppendTaxAlwaysCheckEdit
        '
        Me.AppendTaxAlwaysCheckEdit.Location = New System.Drawing.Point(12, 303)
        Me.AppendTaxAlwaysCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AppendTaxAlwaysCheckEdit.MenuManager = Me.RibbonControl
        Me.AppendTaxAlwaysCheckEdit.Name = "AppendTaxAlwaysCheckEdit"
        Me.AppendTaxAlwaysCheckEdit.Properties.Caption = "Siempre incluir IVA traslado en XML"
        Me.AppendTaxAlwaysCheckEdit.Size = New System.Drawing.Size(311, 20)
        Me.AppendTaxAlwaysCheckEdit.StyleController = Me.LayoutControl1
        Me.AppendTaxAlwaysCheckEdit.TabIndex = 44
        '
        'SerieNCAnticipoTextEdit
        '
        Me.SerieNCAnticipoTextEdit.Location = New System.Drawing.Point(605, 251)
        Me.SerieNCAnticipoTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SerieNCAnticipoTextEdit.MenuManager = Me.RibbonControl
        Me.SerieNCAnticipoTextEdit.Name = "SerieNCAnticipoTextEdit"
        Me.SerieNCAnticipoTextEdit.Size = New System.Drawing.Size(190, 22)
        Me.SerieNCAnticipoTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Serie NC Anticipo"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Serie o lista se series a utilizar para la generación de notas de créditos para "& _ 
    "facturas relacionadas con anticipos."&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"Ejemplo: NCA o F1-NC1,F2-NC2"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Facturak"
        SuperToolTip3.Items.Add(ToolTipTitleItem7)
        SuperToolTip3.Items.Add(ToolTipItem6)
        SuperToolTip3.Items.Add(ToolTipTitleItem8)
        Me.SerieNCAnticipoTextEdit.SuperTip = SuperToolTip3
        Me.SerieNCAnticipoTextEdit.TabIndex = 43
        '
        'FeedBackProcessSimpleButton1
        '
        Me.FeedBackProcessSimpleButton1.Location = New System.Drawing.Point(756, 430)
        Me.FeedBackProcessSimpleButton1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.FeedBackProcessSimpleButton1.Name = "FeedBackProcessSimpleButton1"
        Me.FeedBackProcessSimpleButton1.Size = New System.Drawing.Size(91, 27)
        Me.FeedBackProcessSimpleButton1.StyleController = Me.LayoutControl1
        Me.FeedBackProcessSimpleButton1.TabIndex = 42
        Me.FeedBackProcessSimpleButton1.Text = "Configuración"
        '
        'ComboRetroalimentacion
        '
        Me.ComboRetroalimentacion.Location = New System.Drawing.Point(622, 430)
        Me.ComboRetroalimentacion.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboRetroalimentacion.MenuManager = Me.RibbonControl
        Me.ComboRetroalimentacion.Name = "ComboRetroalimentacion"
        Me.ComboRetroalimentacion.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboRetroalimentacion.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboRetroalimentacion.Size = New System.Drawing.Size(130, 22)
        Me.ComboRetroalimentacion.StyleController = Me.LayoutControl1
        Me.ComboRetroalimentacion.TabIndex = 41
        '
        'ListaImportTextEdit
        '
        Me.ListaImportTextEdit.Location = New System.Drawing.Point(269, 635)
        Me.ListaImportTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ListaImportTextEdit.MenuManager = Me.RibbonControl
        Me.ListaImportTextEdit.Name = "ListaImportTextEdit"
        Me.ListaImportTextEdit.Size = New System.Drawing.Size(266, 22)
        Me.ListaImportTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "Listas Negras"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "1 - Incumplidos"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"2 - Nolocalizados"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"3 - Presuntos"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"4 "& _ 
    "- Definitivos"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"5 - Desvirtuaron"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"(Ej.: 4,5)"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem9)
        SuperToolTip4.Items.Add(ToolTipItem7)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem10)
        Me.ListaImportTextEdit.SuperTip = SuperToolTip4
        Me.ListaImportTextEdit.TabIndex = 40
        '
        'RegimenFiscalTextEdit
        '
        Me.RegimenFiscalTextEdit.Location = New System.Drawing.Point(269, 161)
        Me.RegimenFiscalTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RegimenFiscalTextEdit.MenuManager = Me.RibbonControl
        Me.RegimenFiscalTextEdit.Name = "RegimenFiscalTextEdit"
        Me.RegimenFiscalTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RegimenFiscalTextEdit.Properties.MaxLength = 50
        Me.RegimenFiscalTextEdit.Size = New System.Drawing.Size(802, 22)
        Me.RegimenFiscalTextEdit.StyleController = Me.LayoutControl1
        Me.RegimenFiscalTextEdit.TabIndex = 39
        '
        'ValidarSoloEnSATCheckEdit
        '
        Me.ValidarSoloEnSATCheckEdit.Location = New System.Drawing.Point(539, 535)
        Me.ValidarSoloEnSATCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ValidarSoloEnSATCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidarSoloEnSATCheckEdit.Name = "ValidarSoloEnSATCheckEdit"
        Me.ValidarSoloEnSATCheckEdit.Properties.Caption = "Validar Solo En el SAT"
        Me.ValidarSoloEnSATCheckEdit.Size = New System.Drawing.Size(532, 20)
        Me.ValidarSoloEnSATCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "Validar Solo En El SAT"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Para que el servicio de validación de facturas sea más rápido puede validar solo"& _ 
    " que la factura esté en el SAT para considerarla válida y no realizar una valida"& _ 
    "ción detallada."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem11)
        SuperToolTip5.Items.Add(ToolTipItem8)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem12)
        Me.ValidarSoloEnSATCheckEdit.SuperTip = SuperToolTip5
        Me.ValidarSoloEnSATCheckEdit.TabIndex = 37
        '
        'SeEnviaCCCheckEdit
        '
        Me.SeEnviaCCCheckEdit.Location = New System.Drawing.Point(832, 585)
        Me.SeEnviaCCCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SeEnviaCCCheckEdit.MenuManager = Me.RibbonControl
        Me.SeEnviaCCCheckEdit.Name = "SeEnviaCCCheckEdit"
        Me.SeEnviaCCCheckEdit.Properties.Caption = "¿Se envía CC?"
        Me.SeEnviaCCCheckEdit.Size = New System.Drawing.Size(108, 20)
        Me.SeEnviaCCCheckEdit.StyleController = Me.LayoutControl1
        Me.SeEnviaCCCheckEdit.TabIndex = 35
        '
        'ConservarNombreCheckEdit
        '
        Me.ConservarNombreCheckEdit.Location = New System.Drawing.Point(600, 559)
        Me.ConservarNombreCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ConservarNombreCheckEdit.MenuManager = Me.RibbonControl
        Me.ConservarNombreCheckEdit.Name = "ConservarNombreCheckEdit"
        Me.ConservarNombreCheckEdit.Properties.Caption = "¿Conservar Nombre Original de XML importado?"
        Me.ConservarNombreCheckEdit.Size = New System.Drawing.Size(299, 20)
        Me.ConservarNombreCheckEdit.StyleController = Me.LayoutControl1
        Me.ConservarNombreCheckEdit.TabIndex = 34
        '
        'chkImprimirAlGenerar
        '
        Me.chkImprimirAlGenerar.Location = New System.Drawing.Point(331, 585)
        Me.chkImprimirAlGenerar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkImprimirAlGenerar.MenuManager = Me.RibbonControl
        Me.chkImprimirAlGenerar.Name = "chkImprimirAlGenerar"
        Me.chkImprimirAlGenerar.Properties.Caption = "Imprimir Factura Después de Generar"
        Me.chkImprimirAlGenerar.Size = New System.Drawing.Size(263, 20)
        Me.chkImprimirAlGenerar.StyleController = Me.LayoutControl1
        Me.chkImprimirAlGenerar.TabIndex = 33
        '
        'chkEnviarAlGenerar
        '
        Me.chkEnviarAlGenerar.Location = New System.Drawing.Point(598, 585)
        Me.chkEnviarAlGenerar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkEnviarAlGenerar.MenuManager = Me.RibbonControl
        Me.chkEnviarAlGenerar.Name = "chkEnviarAlGenerar"
        Me.chkEnviarAlGenerar.Properties.Caption = "Enviar Factura Después de Generar"
        Me.chkEnviarAlGenerar.Size = New System.Drawing.Size(230, 20)
        Me.chkEnviarAlGenerar.StyleController = Me.LayoutControl1
        Me.chkEnviarAlGenerar.TabIndex = 32
        '
        'ChkIsAutoSendAcuse
        '
        Me.ChkIsAutoSendAcuse.Location = New System.Drawing.Point(12, 585)
        Me.ChkIsAutoSendAcuse.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChkIsAutoSendAcuse.MenuManager = Me.RibbonControl
        Me.ChkIsAutoSendAcuse.Name = "ChkIsAutoSendAcuse"
        Me.ChkIsAutoSendAcuse.Properties.Caption = "Enviar Acuse de Cancelación de Forma Automática"
        Me.ChkIsAutoSendAcuse.Size = New System.Drawing.Size(315, 20)
        Me.ChkIsAutoSendAcuse.StyleController = Me.LayoutControl1
        Me.ChkIsAutoSendAcuse.TabIndex = 31
        '
        'chkFormatOutputName
        '
        Me.chkFormatOutputName.Location = New System.Drawing.Point(12, 559)
        Me.chkFormatOutputName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkFormatOutputName.MenuManager = Me.RibbonControl
        Me.chkFormatOutputName.Name = "chkFormatOutputName"
        Me.chkFormatOutputName.Properties.Caption = "Formato [Nombre] archivos exportados"
        Me.chkFormatOutputName.Size = New System.Drawing.Size(274, 20)
        Me.chkFormatOutputName.StyleController = Me.LayoutControl1
        Me.chkFormatOutputName.TabIndex = 24
        '
        'txtFormatOutputName
        '
        Me.txtFormatOutputName.Location = New System.Drawing.Point(290, 559)
        Me.txtFormatOutputName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtFormatOutputName.MenuManager = Me.RibbonControl
        Me.txtFormatOutputName.Name = "txtFormatOutputName"
        Me.txtFormatOutputName.Size = New System.Drawing.Size(306, 22)
        Me.txtFormatOutputName.StyleController = Me.LayoutControl1
        Me.txtFormatOutputName.TabIndex = 25
        '
        'FieldsOperationTextEdit
        '
        Me.FieldsOperationTextEdit.Location = New System.Drawing.Point(650, 135)
        Me.FieldsOperationTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.FieldsOperationTextEdit.MenuManager = Me.RibbonControl
        Me.FieldsOperationTextEdit.Name = "FieldsOperationTextEdit"
        Me.FieldsOperationTextEdit.Size = New System.Drawing.Size(240, 22)
        Me.FieldsOperationTextEdit.StyleController = Me.LayoutControl1
        Me.FieldsOperationTextEdit.TabIndex = 30
        '
        'GuardarPDFCheckEdit
        '
        Me.GuardarPDFCheckEdit.Location = New System.Drawing.Point(378, 111)
        Me.GuardarPDFCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GuardarPDFCheckEdit.MenuManager = Me.RibbonControl
        Me.GuardarPDFCheckEdit.Name = "GuardarPDFCheckEdit"
        Me.GuardarPDFCheckEdit.Properties.Caption = "Permitir Guardar PDF de Facturas emitidas"
        Me.GuardarPDFCheckEdit.Size = New System.Drawing.Size(384, 20)
        Me.GuardarPDFCheckEdit.StyleController = Me.LayoutControl1
        Me.GuardarPDFCheckEdit.TabIndex = 29
        '
        'FacturasFijasLookUpEdit
        '
        Me.FacturasFijasLookUpEdit.Location = New System.Drawing.Point(269, 430)
        Me.FacturasFijasLookUpEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.FacturasFijasLookUpEdit.MenuManager = Me.RibbonControl
        Me.FacturasFijasLookUpEdit.Name = "FacturasFijasLookUpEdit"
        Me.FacturasFijasLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FacturasFijasLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("cve_doc", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("desc_doc", "Nombre")})
        Me.FacturasFijasLookUpEdit.Properties.NullText = "[Seleccione una vista]"
        Me.FacturasFijasLookUpEdit.Size = New System.Drawing.Size(92, 22)
        Me.FacturasFijasLookUpEdit.StyleController = Me.LayoutControl1
        Me.FacturasFijasLookUpEdit.TabIndex = 27
        '
        'CxCContabilizaAutomaticaCheckEdit
        '
        Me.CxCContabilizaAutomaticaCheckEdit.Location = New System.Drawing.Point(386, 87)
        Me.CxCContabilizaAutomaticaCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CxCContabilizaAutomaticaCheckEdit.MenuManager = Me.RibbonControl
        Me.CxCContabilizaAutomaticaCheckEdit.Name = "CxCContabilizaAutomaticaCheckEdit"
        Me.CxCContabilizaAutomaticaCheckEdit.Properties.Caption = "CxC Contabilización Automática de Facturas y Notas de Crédito"
        Me.CxCContabilizaAutomaticaCheckEdit.Size = New System.Drawing.Size(382, 20)
        Me.CxCContabilizaAutomaticaCheckEdit.StyleController = Me.LayoutControl1
        Me.CxCContabilizaAutomaticaCheckEdit.TabIndex = 26
        '
        'SimpleButtonConfigPAC
        '
        Me.SimpleButtonConfigPAC.Location = New System.Drawing.Point(483, 220)
        Me.SimpleButtonConfigPAC.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButtonConfigPAC.Name = "SimpleButtonConfigPAC"
        Me.SimpleButtonConfigPAC.Size = New System.Drawing.Size(312, 27)
        Me.SimpleButtonConfigPAC.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfigPAC.TabIndex = 25
        Me.SimpleButtonConfigPAC.Text = "Configuración [PAC]..."
        '
        'ValidateXMLCheckEdit
        '
        Me.ValidateXMLCheckEdit.Location = New System.Drawing.Point(12, 535)
        Me.ValidateXMLCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ValidateXMLCheckEdit.MenuManager = Me.RibbonControl
        Me.ValidateXMLCheckEdit.Name = "ValidateXMLCheckEdit"
        Me.ValidateXMLCheckEdit.Properties.Caption = "Validar XML por WebService."
        Me.ValidateXMLCheckEdit.Size = New System.Drawing.Size(523, 20)
        Me.ValidateXMLCheckEdit.StyleController = Me.LayoutControl1
        Me.ValidateXMLCheckEdit.TabIndex = 23
        '
        'ImportCFDIdentityCheckEdit
        '
        Me.ImportCFDIdentityCheckEdit.Location = New System.Drawing.Point(12, 511)
        Me.ImportCFDIdentityCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImportCFDIdentityCheckEdit.MenuManager = Me.RibbonControl
        Me.ImportCFDIdentityCheckEdit.Name = "ImportCFDIdentityCheckEdit"
        Me.ImportCFDIdentityCheckEdit.Properties.Caption = "Importar el proveedor/cliente del documento importado."
        Me.ImportCFDIdentityCheckEdit.Size = New System.Drawing.Size(1059, 20)
        Me.ImportCFDIdentityCheckEdit.StyleController = Me.LayoutControl1
        Me.ImportCFDIdentityCheckEdit.TabIndex = 22
        '
        'AllowImportUnauthorizedCheckEdit
        '
        Me.AllowImportUnauthorizedCheckEdit.Location = New System.Drawing.Point(12, 487)
        Me.AllowImportUnauthorizedCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AllowImportUnauthorizedCheckEdit.MenuManager = Me.RibbonControl
        Me.AllowImportUnauthorizedCheckEdit.Name = "AllowImportUnauthorizedCheckEdit"
        Me.AllowImportUnauthorizedCheckEdit.Properties.Caption = "Permitir importar documentos de proveedores/clientes no registrados."
        Me.AllowImportUnauthorizedCheckEdit.Size = New System.Drawing.Size(1059, 20)
        Me.AllowImportUnauthorizedCheckEdit.StyleController = Me.LayoutControl1
        Me.AllowImportUnauthorizedCheckEdit.TabIndex = 21
        '
        'OldDaysAllowedForImportSpinEdit
        '
        Me.OldDaysAllowedForImportSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Location = New System.Drawing.Point(300, 461)
        Me.OldDaysAllowedForImportSpinEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OldDaysAllowedForImportSpinEdit.MenuManager = Me.RibbonControl
        Me.OldDaysAllowedForImportSpinEdit.Name = "OldDaysAllowedForImportSpinEdit"
        Me.OldDaysAllowedForImportSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OldDaysAllowedForImportSpinEdit.Properties.Mask.EditMask = "n0"
        Me.OldDaysAllowedForImportSpinEdit.Size = New System.Drawing.Size(86, 22)
        Me.OldDaysAllowedForImportSpinEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "Dias de antigüedad permitidos para importación."
        ToolTipItem9.LeftIndent = 6
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem13)
        SuperToolTip6.Items.Add(ToolTipItem9)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem14)
        Me.OldDaysAllowedForImportSpinEdit.SuperTip = SuperToolTip6
        Me.OldDaysAllowedForImportSpinEdit.TabIndex = 20
        '
        'HideExchangeRateCheckEdit
        '
        Me.HideExchangeRateCheckEdit.Location = New System.Drawing.Point(766, 111)
        Me.HideExchangeRateCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HideExchangeRateCheckEdit.MenuManager = Me.RibbonControl
        Me.HideExchangeRateCheckEdit.Name = "HideExchangeRateCheckEdit"
        Me.HideExchangeRateCheckEdit.Properties.Caption = "Omitir Paridad [XML]"
        Me.HideExchangeRateCheckEdit.Size = New System.Drawing.Size(305, 20)
        Me.HideExchangeRateCheckEdit.StyleController = Me.LayoutControl1
        Me.HideExchangeRateCheckEdit.TabIndex = 24
        Me.HideExchangeRateCheckEdit.Visible = false
        '
        'ImportedDirectoryButtonEdit
        '
        Me.ImportedDirectoryButtonEdit.Location = New System.Drawing.Point(221, 404)
        Me.ImportedDirectoryButtonEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImportedDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportedDirectoryButtonEdit.Name = "ImportedDirectoryButtonEdit"
        Me.ImportedDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportedDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportedDirectoryButtonEdit.Size = New System.Drawing.Size(850, 22)
        Me.ImportedDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportedDirectoryButtonEdit.TabIndex = 19
        '
        'ImportInputDirectoryButtonEdit
        '
        Me.ImportInputDirectoryButtonEdit.Location = New System.Drawing.Point(265, 378)
        Me.ImportInputDirectoryButtonEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImportInputDirectoryButtonEdit.MenuManager = Me.RibbonControl
        Me.ImportInputDirectoryButtonEdit.Name = "ImportInputDirectoryButtonEdit"
        Me.ImportInputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportInputDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportInputDirectoryButtonEdit.Size = New System.Drawing.Size(806, 22)
        Me.ImportInputDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportInputDirectoryButtonEdit.TabIndex = 18
        '
        'IdIntegradorTextEdit
        '
        Me.IdIntegradorTextEdit.Location = New System.Drawing.Point(369, 329)
        Me.IdIntegradorTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.IdIntegradorTextEdit.MenuManager = Me.RibbonControl
        Me.IdIntegradorTextEdit.Name = "IdIntegradorTextEdit"
        Me.IdIntegradorTextEdit.Size = New System.Drawing.Size(62, 22)
        Me.IdIntegradorTextEdit.StyleController = Me.LayoutControl1
        Me.IdIntegradorTextEdit.TabIndex = 17
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(214, 329)
        Me.PasswordTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PasswordTextEdit.MenuManager = Me.RibbonControl
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Size = New System.Drawing.Size(62, 22)
        Me.PasswordTextEdit.StyleController = Me.LayoutControl1
        Me.PasswordTextEdit.TabIndex = 16
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(69, 329)
        Me.UserNameTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.UserNameTextEdit.MenuManager = Me.RibbonControl
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Size = New System.Drawing.Size(72, 22)
        Me.UserNameTextEdit.StyleController = Me.LayoutControl1
        Me.UserNameTextEdit.TabIndex = 15
        '
        'EnProduccionCheckEdit
        '
        Me.EnProduccionCheckEdit.Location = New System.Drawing.Point(326, 220)
        Me.EnProduccionCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.EnProduccionCheckEdit.MenuManager = Me.RibbonControl
        Me.EnProduccionCheckEdit.Name = "EnProduccionCheckEdit"
        Me.EnProduccionCheckEdit.Properties.Caption = "En Producción"
        Me.EnProduccionCheckEdit.Size = New System.Drawing.Size(153, 20)
        Me.EnProduccionCheckEdit.StyleController = Me.LayoutControl1
        Me.EnProduccionCheckEdit.TabIndex = 14
        '
        'PSECFDIComboBoxEdit
        '
        Me.PSECFDIComboBoxEdit.Location = New System.Drawing.Point(128, 220)
        Me.PSECFDIComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PSECFDIComboBoxEdit.MenuManager = Me.RibbonControl
        Me.PSECFDIComboBoxEdit.Name = "PSECFDIComboBoxEdit"
        Me.PSECFDIComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.PSECFDIComboBoxEdit.Size = New System.Drawing.Size(194, 22)
        Me.PSECFDIComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Interne"& _ 
    "t"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se soli"& _ 
    "citará el Timbre Fiscal."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Rallenia"
        SuperToolTip7.Items.Add(ToolTipTitleItem15)
        SuperToolTip7.Items.Add(ToolTipItem10)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem16)
        Me.PSECFDIComboBoxEdit.SuperTip = SuperToolTip7
        Me.PSECFDIComboBoxEdit.TabIndex = 13
        '
        'ModoAgenciaAutoCheckEdit
        '
        Me.ModoAgenciaAutoCheckEdit.Location = New System.Drawing.Point(12, 111)
        Me.ModoAgenciaAutoCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ModoAgenciaAutoCheckEdit.MenuManager = Me.RibbonControl
        Me.ModoAgenciaAutoCheckEdit.Name = "ModoAgenciaAutoCheckEdit"
        Me.ModoAgenciaAutoCheckEdit.Properties.Caption = "Activar Validaciones ""Modo Agencia Automotriz""."
        Me.ModoAgenciaAutoCheckEdit.Size = New System.Drawing.Size(362, 20)
        Me.ModoAgenciaAutoCheckEdit.StyleController = Me.LayoutControl1
        Me.ModoAgenciaAutoCheckEdit.TabIndex = 10
        '
        'CFDVersionComboBoxEdit
        '
        Me.CFDVersionComboBoxEdit.Location = New System.Drawing.Point(96, 35)
        Me.CFDVersionComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CFDVersionComboBoxEdit.MenuManager = Me.RibbonControl
        Me.CFDVersionComboBoxEdit.Name = "CFDVersionComboBoxEdit"
        Me.CFDVersionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CFDVersionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CFDVersionComboBoxEdit.Size = New System.Drawing.Size(436, 22)
        Me.CFDVersionComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Versión CFD"
        ToolTipItem11.LeftIndent = 6
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Rallenia"
        SuperToolTip8.Items.Add(ToolTipTitleItem17)
        SuperToolTip8.Items.Add(ToolTipItem11)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem18)
        Me.CFDVersionComboBoxEdit.SuperTip = SuperToolTip8
        Me.CFDVersionComboBoxEdit.TabIndex = 5
        '
        'SpinEditNoDecimalesCFD
        '
        Me.SpinEditNoDecimalesCFD.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Location = New System.Drawing.Point(269, 135)
        Me.SpinEditNoDecimalesCFD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SpinEditNoDecimalesCFD.MenuManager = Me.RibbonControl
        Me.SpinEditNoDecimalesCFD.Name = "SpinEditNoDecimalesCFD"
        Me.SpinEditNoDecimalesCFD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEditNoDecimalesCFD.Properties.Mask.EditMask = "n0"
        Me.SpinEditNoDecimalesCFD.Properties.MaxLength = 1
        Me.SpinEditNoDecimalesCFD.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Size = New System.Drawing.Size(105, 22)
        Me.SpinEditNoDecimalesCFD.StyleController = Me.LayoutControl1
        ToolTipTitleItem19.Text = "Número de decimales"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Seleccione el número de decimales que contendrá el archivo XML al momento de gene"& _ 
    "rar su CFD."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Rallenia"
        SuperToolTip9.Items.Add(ToolTipTitleItem19)
        SuperToolTip9.Items.Add(ToolTipItem12)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem20)
        Me.SpinEditNoDecimalesCFD.SuperTip = SuperToolTip9
        Me.SpinEditNoDecimalesCFD.TabIndex = 11
        '
        'FhaCFDsCheckEdit
        '
        Me.FhaCFDsCheckEdit.Location = New System.Drawing.Point(12, 87)
        Me.FhaCFDsCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.FhaCFDsCheckEdit.MenuManager = Me.RibbonControl
        Me.FhaCFDsCheckEdit.Name = "FhaCFDsCheckEdit"
        Me.FhaCFDsCheckEdit.Properties.Caption = "Mostrar y permitir elegir Fecha de Facturacion al Emitir CFD."
        Me.FhaCFDsCheckEdit.Size = New System.Drawing.Size(370, 20)
        Me.FhaCFDsCheckEdit.StyleController = Me.LayoutControl1
        Me.FhaCFDsCheckEdit.TabIndex = 8
        '
        'ImportProcessComboBoxEdit
        '
        Me.ImportProcessComboBoxEdit.Location = New System.Drawing.Point(269, 61)
        Me.ImportProcessComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImportProcessComboBoxEdit.MenuManager = Me.RibbonControl
        Me.ImportProcessComboBoxEdit.Name = "ImportProcessComboBoxEdit"
        Me.ImportProcessComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ImportProcessComboBoxEdit.Size = New System.Drawing.Size(338, 22)
        Me.ImportProcessComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem21.Text = "Proceso de importación de prefacturas"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Con esta opción usted elige cual de los procesos de importación estándar desea i"& _ 
    "mportar las prefacturas. Esto le facilitaría el proceso de captura de la informa"& _ 
    "ción."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Rallenia"
        SuperToolTip10.Items.Add(ToolTipTitleItem21)
        SuperToolTip10.Items.Add(ToolTipItem13)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem22)
        Me.ImportProcessComboBoxEdit.SuperTip = SuperToolTip10
        Me.ImportProcessComboBoxEdit.TabIndex = 6
        '
        'CheckEditWebService
        '
        Me.CheckEditWebService.Enabled = false
        Me.CheckEditWebService.Location = New System.Drawing.Point(772, 87)
        Me.CheckEditWebService.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckEditWebService.MenuManager = Me.RibbonControl
        Me.CheckEditWebService.Name = "CheckEditWebService"
        Me.CheckEditWebService.Properties.Caption = "Validar Sellos Digitales y Folios por WebService."
        Me.CheckEditWebService.Size = New System.Drawing.Size(299, 20)
        Me.CheckEditWebService.StyleController = Me.LayoutControl1
        Me.CheckEditWebService.TabIndex = 9
        Me.CheckEditWebService.Visible = false
        '
        'SimpleButtonConfig
        '
        Me.SimpleButtonConfig.Location = New System.Drawing.Point(611, 56)
        Me.SimpleButtonConfig.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButtonConfig.Name = "SimpleButtonConfig"
        Me.SimpleButtonConfig.Size = New System.Drawing.Size(183, 27)
        Me.SimpleButtonConfig.StyleController = Me.LayoutControl1
        Me.SimpleButtonConfig.TabIndex = 7
        Me.SimpleButtonConfig.Text = "Configuración..."
        '
        'ValInternaTextEdit
        '
        Me.ValInternaTextEdit.Location = New System.Drawing.Point(269, 609)
        Me.ValInternaTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ValInternaTextEdit.MaximumSize = New System.Drawing.Size(332, 0)
        Me.ValInternaTextEdit.MenuManager = Me.RibbonControl
        Me.ValInternaTextEdit.Name = "ValInternaTextEdit"
        Me.ValInternaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ValInternaTextEdit.Size = New System.Drawing.Size(332, 22)
        Me.ValInternaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem23.Text = "Validacion Interna"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Selección de vaidación interna adicional en importación de facturas"
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "RalleNia"
        SuperToolTip11.Items.Add(ToolTipTitleItem23)
        SuperToolTip11.Items.Add(ToolTipItem14)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem24)
        Me.ValInternaTextEdit.SuperTip = SuperToolTip11
        Me.ValInternaTextEdit.TabIndex = 36
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = false
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportProcessLayoutControlItem, Me.LayoutControlItem4, Me.EmptySpaceItem1, Me.SimpleSeparator1, Me.SimpleLabelItem1, Me.SimpleLabelItem2, Me.PSECFDILayoutControlItem, Me.LayoutControlItem10, Me.UserNameLayoutControlItem, Me.PasswordLayoutControlItem, Me.SimpleLabelItem3, Me.ImportInputDirectoryLayoutControlItem, Me.ImportedDirectoryLayoutControlItem, Me.OldDaysAllowedForImportLayoutControlItem, Me.EmptySpaceItem2, Me.LayoutControlItem17, Me.LayoutControlItem18, Me.EmptySpaceItem4, Me.LayoutControlItem1, Me.EmptySpaceItem6, Me.LayoutControlItem8, Me.FormatOutputNameLayoutControlItem, Me.FormatNameLayoutControlItem, Me.LayoutControlItem16, Me.CFDVersionLayoutControlItem, Me.EmptySpaceItem10, Me.EmptySpaceItem12, Me.EmptySpaceItem3, Me.LayoutControlItem7, Me.LayoutControlItem5, Me.LayoutControlItem15, Me.LayoutControlItemNoDecimales, Me.LayoutControlItem6, Me.LayoutControlItem3, Me.HideExchangeRateLayoutControlItem, Me.LayoutControlItem2, Me.EmptySpaceItem11, Me.IdIntegradorLayoutControlItem, Me.EmptySpaceItem13, Me.LayoutControlItem19, Me.LayoutControlItem20, Me.EmptySpaceItem5, Me.LayoutControlItem14, Me.EmptySpaceItem15, Me.LayoutControlItem23, Me.EmptySpaceItem14, Me.EmptySpaceItem18, Me.LayoutControlItem24, Me.LayoutControlItem25, Me.LayoutControlItem26, Me.RegimenFiscalLayoutControlItem, Me.LayoutControlItem28, Me.LayoutControlItem29, Me.LayoutControlItem30, Me.LayoutControlItem31, Me.EmptySpaceItem21, Me.EmptySpaceItem22, Me.LayoutControlItem32, Me.PAGLayoutControlItem33, Me.LayoutControlItemTipoClientePago, Me.LayoutControlItem33, Me.LayoutControlItem34, Me.LayoutControlItem35, Me.LayoutControlItem36})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1083, 669)
        Me.LayoutControlGroup1.TextVisible = false
        '
        'ImportProcessLayoutControlItem
        '
        Me.ImportProcessLayoutControlItem.Control = Me.ImportProcessComboBoxEdit
        Me.ImportProcessLayoutControlItem.CustomizationFormText = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.Location = New System.Drawing.Point(0, 49)
        Me.ImportProcessLayoutControlItem.Name = "ImportProcessLayoutControlItem"
        Me.ImportProcessLayoutControlItem.Size = New System.Drawing.Size(599, 26)
        Me.ImportProcessLayoutControlItem.Text = "Proceso de importación de prefacturas :"
        Me.ImportProcessLayoutControlItem.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SimpleButtonConfig
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(599, 44)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(187, 31)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = false
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = false
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 175)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(1063, 10)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = false
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 289)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(1063, 2)
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = false
        Me.SimpleLabelItem1.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem1.CustomizationFormText = "General"
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(1063, 23)
        Me.SimpleLabelItem1.Text = "General"
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(255, 19)
        '
        'SimpleLabelItem2
        '
        Me.SimpleLabelItem2.AllowHotTrack = false
        Me.SimpleLabelItem2.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem2.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem2.CustomizationFormText = "CFDI"
        Me.SimpleLabelItem2.Location = New System.Drawing.Point(0, 185)
        Me.SimpleLabelItem2.Name = "SimpleLabelItem2"
        Me.SimpleLabelItem2.Size = New System.Drawing.Size(1063, 23)
        Me.SimpleLabelItem2.Text = "CFDI"
        Me.SimpleLabelItem2.TextSize = New System.Drawing.Size(255, 19)
        '
        'PSECFDILayoutControlItem
        '
        Me.PSECFDILayoutControlItem.Control = Me.PSECFDIComboBoxEdit
        Me.PSECFDILayoutControlItem.CustomizationFormText = "PSECFDI :"
        Me.PSECFDILayoutControlItem.Location = New System.Drawing.Point(0, 208)
        Me.PSECFDILayoutControlItem.Name = "PSECFDILayoutControlItem"
        Me.PSECFDILayoutControlItem.Size = New System.Drawing.Size(314, 26)
        Me.PSECFDILayoutControlItem.Text = "PSECFDI :"
        Me.PSECFDILayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PSECFDILayoutControlItem.TextSize = New System.Drawing.Size(111, 16)
        Me.PSECFDILayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.EnProduccionCheckEdit
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(314, 208)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(157, 55)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = false
        '
        'UserNameLayoutControlItem
        '
        Me.UserNameLayoutControlItem.Control = Me.UserNameTextEdit
        Me.UserNameLayoutControlItem.CustomizationFormText = "Usuario :"
        Me.UserNameLayoutControlItem.Location = New System.Drawing.Point(0, 317)
        Me.UserNameLayoutControlItem.Name = "UserNameLayoutControlItem"
        Me.UserNameLayoutControlItem.Size = New System.Drawing.Size(133, 26)
        Me.UserNameLayoutControlItem.Text = "Usuario :"
        Me.UserNameLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.UserNameLayoutControlItem.TextSize = New System.Drawing.Size(52, 16)
        Me.UserNameLayoutControlItem.TextToControlDistance = 5
        Me.UserNameLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'PasswordLayoutControlItem
        '
        Me.PasswordLayoutControlItem.Control = Me.PasswordTextEdit
        Me.PasswordLayoutControlItem.CustomizationFormText = "Password :"
        Me.PasswordLayoutControlItem.Location = New System.Drawing.Point(133, 317)
        Me.PasswordLayoutControlItem.Name = "PasswordLayoutControlItem"
        Me.PasswordLayoutControlItem.Size = New System.Drawing.Size(135, 26)
        Me.PasswordLayoutControlItem.Text = "Password :"
        Me.PasswordLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.PasswordLayoutControlItem.TextSize = New System.Drawing.Size(64, 16)
        Me.PasswordLayoutControlItem.TextToControlDistance = 5
        Me.PasswordLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'SimpleLabelItem3
        '
        Me.SimpleLabelItem3.AllowHotTrack = false
        Me.SimpleLabelItem3.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem3.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem3.CustomizationFormText = "Importación de XML"
        Me.SimpleLabelItem3.Location = New System.Drawing.Point(0, 343)
        Me.SimpleLabelItem3.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem3.Size = New System.Drawing.Size(1063, 23)
        Me.SimpleLabelItem3.Text = "Importación de XML"
        Me.SimpleLabelItem3.TextSize = New System.Drawing.Size(255, 19)
        '
        'ImportInputDirectoryLayoutControlItem
        '
        Me.ImportInputDirectoryLayoutControlItem.Control = Me.ImportInputDirectoryButtonEdit
        Me.ImportInputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 366)
        Me.ImportInputDirectoryLayoutControlItem.Name = "ImportInputDirectoryLayoutControlItem"
        Me.ImportInputDirectoryLayoutControlItem.Size = New System.Drawing.Size(1063, 26)
        Me.ImportInputDirectoryLayoutControlItem.Text = "Directorio de Entrada Facturas a Importar :"
        Me.ImportInputDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportInputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(248, 16)
        Me.ImportInputDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'ImportedDirectoryLayoutControlItem
        '
        Me.ImportedDirectoryLayoutControlItem.Control = Me.ImportedDirectoryButtonEdit
        Me.ImportedDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 392)
        Me.ImportedDirectoryLayoutControlItem.Name = "ImportedDirectoryLayoutControlItem"
        Me.ImportedDirectoryLayoutControlItem.Size = New System.Drawing.Size(1063, 26)
        Me.ImportedDirectoryLayoutControlItem.Text = "Directorio de Facturas Importadas :"
        Me.ImportedDirectoryLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportedDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(204, 16)
        Me.ImportedDirectoryLayoutControlItem.TextToControlDistance = 5
        '
        'OldDaysAllowedForImportLayoutControlItem
        '
        Me.OldDaysAllowedForImportLayoutControlItem.Control = Me.OldDaysAllowedForImportSpinEdit
        Me.OldDaysAllowedForImportLayoutControlItem.CustomizationFormText = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.Location = New System.Drawing.Point(0, 449)
        Me.OldDaysAllowedForImportLayoutControlItem.Name = "OldDaysAllowedForImportLayoutControlItem"
        Me.OldDaysAllowedForImportLayoutControlItem.Size = New System.Drawing.Size(378, 26)
        Me.OldDaysAllowedForImportLayoutControlItem.Text = "Días de antigüedad permitidos para importación :"
        Me.OldDaysAllowedForImportLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.OldDaysAllowedForImportLayoutControlItem.TextSize = New System.Drawing.Size(283, 16)
        Me.OldDaysAllowedForImportLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = false
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(882, 449)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(181, 26)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.AllowImportUnauthorizedCheckEdit
        Me.LayoutControlItem17.CustomizationFormText = "LayoutControlItem17"
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 475)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(1063, 24)
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem17.TextVisible = false
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.ImportCFDIdentityCheckEdit
        Me.LayoutControlItem18.CustomizationFormText = "LayoutControlItem18"
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 499)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(1063, 24)
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem18.TextVisible = false
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = false
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(599, 23)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(464, 21)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ValidateXMLCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 523)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(527, 24)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = false
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = false
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(787, 239)
        Me.EmptySpaceItem6.MinSize = New System.Drawing.Size(121, 30)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(276, 50)
        Me.EmptySpaceItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.[Custom]
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.FacturasFijasLookUpEdit
        Me.LayoutControlItem8.CustomizationFormText = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 418)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(353, 31)
        Me.LayoutControlItem8.Text = "Configurar vista en facturas fijas:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(255, 16)
        '
        'FormatOutputNameLayoutControlItem
        '
        Me.FormatOutputNameLayoutControlItem.Control = Me.txtFormatOutputName
        Me.FormatOutputNameLayoutControlItem.CustomizationFormText = "Nombre [Exportación Archivos]"
        Me.FormatOutputNameLayoutControlItem.Location = New System.Drawing.Point(278, 547)
        Me.FormatOutputNameLayoutControlItem.Name = "FormatOutputNameLayoutControlItem"
        Me.FormatOutputNameLayoutControlItem.Size = New System.Drawing.Size(310, 26)
        Me.FormatOutputNameLayoutControlItem.Text = "Formato [Nombre] archivos exportados:"
        Me.FormatOutputNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatOutputNameLayoutControlItem.TextVisible = false
        '
        'FormatNameLayoutControlItem
        '
        Me.FormatNameLayoutControlItem.Control = Me.chkFormatOutputName
        Me.FormatNameLayoutControlItem.CustomizationFormText = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Location = New System.Drawing.Point(0, 547)
        Me.FormatNameLayoutControlItem.Name = "FormatNameLayoutControlItem"
        Me.FormatNameLayoutControlItem.Size = New System.Drawing.Size(278, 26)
        Me.FormatNameLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.FormatNameLayoutControlItem.TextVisible = false
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.ChkIsAutoSendAcuse
        Me.LayoutControlItem16.CustomizationFormText = "LayoutControlItem16"
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 573)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(319, 24)
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextVisible = false
        '
        'CFDVersionLayoutControlItem
        '
        Me.CFDVersionLayoutControlItem.Control = Me.CFDVersionComboBoxEdit
        Me.CFDVersionLayoutControlItem.CustomizationFormText = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.Location = New System.Drawing.Point(0, 23)
        Me.CFDVersionLayoutControlItem.Name = "CFDVersionLayoutControlItem"
        Me.CFDVersionLayoutControlItem.Size = New System.Drawing.Size(524, 26)
        Me.CFDVersionLayoutControlItem.Text = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.CFDVersionLayoutControlItem.TextSize = New System.Drawing.Size(79, 16)
        Me.CFDVersionLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = false
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(378, 449)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(504, 26)
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem12
        '
        Me.EmptySpaceItem12.AllowHotTrack = false
        Me.EmptySpaceItem12.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Location = New System.Drawing.Point(786, 44)
        Me.EmptySpaceItem12.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Size = New System.Drawing.Size(277, 31)
        Me.EmptySpaceItem12.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = false
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(524, 23)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(75, 26)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.ModoAgenciaAutoCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 99)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(366, 24)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = false
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.FhaCFDsCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 75)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(374, 24)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = false
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.GuardarPDFCheckEdit
        Me.LayoutControlItem15.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(366, 99)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(388, 24)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = false
        '
        'LayoutControlItemNoDecimales
        '
        Me.LayoutControlItemNoDecimales.Control = Me.SpinEditNoDecimalesCFD
        Me.LayoutControlItemNoDecimales.CustomizationFormText = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.Location = New System.Drawing.Point(0, 123)
        Me.LayoutControlItemNoDecimales.Name = "LayoutControlItemNoDecimales"
        Me.LayoutControlItemNoDecimales.Size = New System.Drawing.Size(366, 26)
        Me.LayoutControlItemNoDecimales.Text = "No. de decimales para CFD (Min. 2 Max. 6) :"
        Me.LayoutControlItemNoDecimales.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CheckEditWebService
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(760, 75)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(303, 24)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = false
        Me.LayoutControlItem6.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CxCContabilizaAutomaticaCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(374, 75)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(386, 24)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = false
        '
        'HideExchangeRateLayoutControlItem
        '
        Me.HideExchangeRateLayoutControlItem.Control = Me.HideExchangeRateCheckEdit
        Me.HideExchangeRateLayoutControlItem.CustomizationFormText = "LayoutControlItem2"
        Me.HideExchangeRateLayoutControlItem.Location = New System.Drawing.Point(754, 99)
        Me.HideExchangeRateLayoutControlItem.Name = "HideExchangeRateLayoutControlItem"
        Me.HideExchangeRateLayoutControlItem.Size = New System.Drawing.Size(309, 24)
        Me.HideExchangeRateLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.HideExchangeRateLayoutControlItem.TextVisible = false
        Me.HideExchangeRateLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.SimpleButtonConfigPAC
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(471, 208)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(316, 31)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = false
        '
        'EmptySpaceItem11
        '
        Me.EmptySpaceItem11.AllowHotTrack = false
        Me.EmptySpaceItem11.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Location = New System.Drawing.Point(1051, 317)
        Me.EmptySpaceItem11.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Size = New System.Drawing.Size(12, 26)
        Me.EmptySpaceItem11.TextSize = New System.Drawing.Size(0, 0)
        '
        'IdIntegradorLayoutControlItem
        '
        Me.IdIntegradorLayoutControlItem.Control = Me.IdIntegradorTextEdit
        Me.IdIntegradorLayoutControlItem.CustomizationFormText = "Id Integrador :"
        Me.IdIntegradorLayoutControlItem.Location = New System.Drawing.Point(268, 317)
        Me.IdIntegradorLayoutControlItem.Name = "IdIntegradorLayoutControlItem"
        Me.IdIntegradorLayoutControlItem.Size = New System.Drawing.Size(155, 26)
        Me.IdIntegradorLayoutControlItem.Text = "Id Integrador :"
        Me.IdIntegradorLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.IdIntegradorLayoutControlItem.TextSize = New System.Drawing.Size(84, 16)
        Me.IdIntegradorLayoutControlItem.TextToControlDistance = 5
        Me.IdIntegradorLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem13
        '
        Me.EmptySpaceItem13.AllowHotTrack = false
        Me.EmptySpaceItem13.CustomizationFormText = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Location = New System.Drawing.Point(839, 418)
        Me.EmptySpaceItem13.Name = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Size = New System.Drawing.Size(224, 31)
        Me.EmptySpaceItem13.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.Control = Me.chkEnviarAlGenerar
        Me.LayoutControlItem19.CustomizationFormText = "LayoutControlItem19"
        Me.LayoutControlItem19.Location = New System.Drawing.Point(586, 573)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(234, 24)
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem19.TextVisible = false
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.chkImprimirAlGenerar
        Me.LayoutControlItem20.CustomizationFormText = "LayoutControlItem20"
        Me.LayoutControlItem20.Location = New System.Drawing.Point(319, 573)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(267, 24)
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem20.TextVisible = false
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = false
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(882, 123)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(181, 26)
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.FieldsOperationTextEdit
        Me.LayoutControlItem14.CustomizationFormText = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.Location = New System.Drawing.Point(381, 123)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(501, 26)
        Me.LayoutControlItem14.Text = "Campos de Prefactura en Emitidas"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(255, 16)
        '
        'EmptySpaceItem15
        '
        Me.EmptySpaceItem15.AllowHotTrack = false
        Me.EmptySpaceItem15.CustomizationFormText = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Location = New System.Drawing.Point(366, 123)
        Me.EmptySpaceItem15.Name = "EmptySpaceItem15"
        Me.EmptySpaceItem15.Size = New System.Drawing.Size(15, 26)
        Me.EmptySpaceItem15.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.ConservarNombreCheckEdit
        Me.LayoutControlItem23.CustomizationFormText = "LayoutControlItem23"
        Me.LayoutControlItem23.Location = New System.Drawing.Point(588, 547)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(303, 26)
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem23.TextVisible = false
        '
        'EmptySpaceItem14
        '
        Me.EmptySpaceItem14.AllowHotTrack = false
        Me.EmptySpaceItem14.CustomizationFormText = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Location = New System.Drawing.Point(891, 547)
        Me.EmptySpaceItem14.Name = "EmptySpaceItem14"
        Me.EmptySpaceItem14.Size = New System.Drawing.Size(172, 26)
        Me.EmptySpaceItem14.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem18
        '
        Me.EmptySpaceItem18.AllowHotTrack = false
        Me.EmptySpaceItem18.CustomizationFormText = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Location = New System.Drawing.Point(932, 573)
        Me.EmptySpaceItem18.Name = "EmptySpaceItem18"
        Me.EmptySpaceItem18.Size = New System.Drawing.Size(131, 24)
        Me.EmptySpaceItem18.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem24
        '
        Me.LayoutControlItem24.Control = Me.SeEnviaCCCheckEdit
        Me.LayoutControlItem24.CustomizationFormText = "LayoutControlItem24"
        Me.LayoutControlItem24.Location = New System.Drawing.Point(820, 573)
        Me.LayoutControlItem24.Name = "LayoutControlItem24"
        Me.LayoutControlItem24.Size = New System.Drawing.Size(112, 24)
        Me.LayoutControlItem24.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem24.TextVisible = false
        '
        'LayoutControlItem25
        '
        Me.LayoutControlItem25.Control = Me.ValInternaTextEdit
        Me.LayoutControlItem25.CustomizationFormText = "Validación Interna: "
        Me.LayoutControlItem25.Location = New System.Drawing.Point(0, 597)
        Me.LayoutControlItem25.Name = "LayoutControlItem25"
        Me.LayoutControlItem25.Size = New System.Drawing.Size(1063, 26)
        Me.LayoutControlItem25.Text = "Validación Interna: "
        Me.LayoutControlItem25.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem26
        '
        Me.LayoutControlItem26.Control = Me.ValidarSoloEnSATCheckEdit
        Me.LayoutControlItem26.CustomizationFormText = "LayoutControlItem26"
        Me.LayoutControlItem26.Location = New System.Drawing.Point(527, 523)
        Me.LayoutControlItem26.Name = "LayoutControlItem26"
        Me.LayoutControlItem26.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem26.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem26.TextVisible = false
        '
        'RegimenFiscalLayoutControlItem
        '
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Options.UseFont = true
        Me.RegimenFiscalLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true
        Me.RegimenFiscalLayoutControlItem.Control = Me.RegimenFiscalTextEdit
        Me.RegimenFiscalLayoutControlItem.CustomizationFormText = "Regimen Fiscal:"
        Me.RegimenFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 149)
        Me.RegimenFiscalLayoutControlItem.Name = "RegimenFiscalLayoutControlItem"
        Me.RegimenFiscalLayoutControlItem.Size = New System.Drawing.Size(1063, 26)
        Me.RegimenFiscalLayoutControlItem.Text = "Regimen Fiscal:"
        Me.RegimenFiscalLayoutControlItem.TextSize = New System.Drawing.Size(255, 17)
        '
        'LayoutControlItem28
        '
        Me.LayoutControlItem28.Control = Me.ListaImportTextEdit
        Me.LayoutControlItem28.CustomizationFormText = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.Location = New System.Drawing.Point(0, 623)
        Me.LayoutControlItem28.Name = "LayoutControlItem28"
        Me.LayoutControlItem28.Size = New System.Drawing.Size(527, 26)
        Me.LayoutControlItem28.Text = "No importar documentos de Listas negras: "
        Me.LayoutControlItem28.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem29
        '
        Me.LayoutControlItem29.Control = Me.ComboRetroalimentacion
        Me.LayoutControlItem29.CustomizationFormText = "Proceso de retroalimentación"
        Me.LayoutControlItem29.Location = New System.Drawing.Point(353, 418)
        Me.LayoutControlItem29.MaxSize = New System.Drawing.Size(0, 30)
        Me.LayoutControlItem29.MinSize = New System.Drawing.Size(313, 30)
        Me.LayoutControlItem29.Name = "LayoutControlItem29"
        Me.LayoutControlItem29.Size = New System.Drawing.Size(391, 31)
        Me.LayoutControlItem29.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.[Custom]
        Me.LayoutControlItem29.Text = "Proceso de retroalimentación:"
        Me.LayoutControlItem29.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem30
        '
        Me.LayoutControlItem30.Control = Me.FeedBackProcessSimpleButton1
        Me.LayoutControlItem30.CustomizationFormText = "LayoutControlItem30"
        Me.LayoutControlItem30.Location = New System.Drawing.Point(744, 418)
        Me.LayoutControlItem30.Name = "LayoutControlItem30"
        Me.LayoutControlItem30.Size = New System.Drawing.Size(95, 31)
        Me.LayoutControlItem30.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem30.TextVisible = false
        '
        'LayoutControlItem31
        '
        Me.LayoutControlItem31.Control = Me.SerieNCAnticipoTextEdit
        Me.LayoutControlItem31.CustomizationFormText = "Serie NC Anticipo"
        Me.LayoutControlItem31.Location = New System.Drawing.Point(471, 239)
        Me.LayoutControlItem31.MinSize = New System.Drawing.Size(313, 30)
        Me.LayoutControlItem31.Name = "LayoutControlItem31"
        Me.LayoutControlItem31.Size = New System.Drawing.Size(316, 50)
        Me.LayoutControlItem31.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.[Custom]
        Me.LayoutControlItem31.Text = "Serie NC Anticipo"
        Me.LayoutControlItem31.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem31.TextSize = New System.Drawing.Size(117, 16)
        Me.LayoutControlItem31.TextToControlDistance = 5
        '
        'EmptySpaceItem21
        '
        Me.EmptySpaceItem21.AllowHotTrack = false
        Me.EmptySpaceItem21.CustomizationFormText = "EmptySpaceItem21"
        Me.EmptySpaceItem21.Location = New System.Drawing.Point(743, 291)
        Me.EmptySpaceItem21.Name = "EmptySpaceItem21"
        Me.EmptySpaceItem21.Size = New System.Drawing.Size(320, 26)
        Me.EmptySpaceItem21.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem22
        '
        Me.EmptySpaceItem22.AllowHotTrack = false
        Me.EmptySpaceItem22.CustomizationFormText = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Location = New System.Drawing.Point(315, 291)
        Me.EmptySpaceItem22.Name = "EmptySpaceItem22"
        Me.EmptySpaceItem22.Size = New System.Drawing.Size(105, 26)
        Me.EmptySpaceItem22.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem32
        '
        Me.LayoutControlItem32.Control = Me.AppendTaxAlwaysCheckEdit
        Me.LayoutControlItem32.CustomizationFormText = "LayoutControlItem32"
        Me.LayoutControlItem32.Location = New System.Drawing.Point(0, 291)
        Me.LayoutControlItem32.Name = "LayoutControlItem32"
        Me.LayoutControlItem32.Size = New System.Drawing.Size(315, 26)
        Me.LayoutControlItem32.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem32.TextVisible = false
        '
        'PAGLayoutControlItem33
        '
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.PAGLayoutControlItem33.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Options.UseFont = true
        Me.PAGLayoutControlItem33.AppearanceItemCaption.Options.UseForeColor = true
        Me.PAGLayoutControlItem33.Control = Me.SeriesPAGComboBoxEdit
        Me.PAGLayoutControlItem33.CustomizationFormText = "Series Pago:"
        Me.PAGLayoutControlItem33.Location = New System.Drawing.Point(420, 291)
        Me.PAGLayoutControlItem33.Name = "PAGLayoutControlItem33"
        Me.PAGLayoutControlItem33.Size = New System.Drawing.Size(323, 26)
        Me.PAGLayoutControlItem33.Text = "Series Pago Default:"
        Me.PAGLayoutControlItem33.TextSize = New System.Drawing.Size(255, 17)
        '
        'LayoutControlItemTipoClientePago
        '
        Me.LayoutControlItemTipoClientePago.ContentVisible = false
        Me.LayoutControlItemTipoClientePago.Control = Me.TipoPagoComboBoxEdit
        Me.LayoutControlItemTipoClientePago.CustomizationFormText = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.Location = New System.Drawing.Point(423, 317)
        Me.LayoutControlItemTipoClientePago.Name = "LayoutControlItemTipoClientePago"
        Me.LayoutControlItemTipoClientePago.Size = New System.Drawing.Size(628, 26)
        Me.LayoutControlItemTipoClientePago.Text = "Tipo de Pago Clientes"
        Me.LayoutControlItemTipoClientePago.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem33
        '
        Me.LayoutControlItem33.Control = Me.CorreosPagoTextEdit
        Me.LayoutControlItem33.CustomizationFormText = "Correos CC Pago"
        Me.LayoutControlItem33.FillControlToClientArea = false
        Me.LayoutControlItem33.Location = New System.Drawing.Point(527, 623)
        Me.LayoutControlItem33.Name = "LayoutControlItem33"
        Me.LayoutControlItem33.Size = New System.Drawing.Size(536, 26)
        Me.LayoutControlItem33.Text = "Correos CC Pago"
        Me.LayoutControlItem33.TextSize = New System.Drawing.Size(255, 16)
        '
        'LayoutControlItem34
        '
        Me.LayoutControlItem34.Control = Me.PSECFDIConsultasComboBoxEdit
        Me.LayoutControlItem34.Location = New System.Drawing.Point(0, 234)
        Me.LayoutControlItem34.Name = "LayoutControlItem34"
        Me.LayoutControlItem34.Size = New System.Drawing.Size(314, 29)
        Me.LayoutControlItem34.Text = "PSECFDI consultas:"
        Me.LayoutControlItem34.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem34.TextSize = New System.Drawing.Size(111, 25)
        Me.LayoutControlItem34.TextToControlDistance = 5
        '
        'LayoutControlItem35
        '
        Me.LayoutControlItem35.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LayoutControlItem35.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem35.AppearanceItemCaption.Options.UseFont = true
        Me.LayoutControlItem35.AppearanceItemCaption.Options.UseForeColor = true
        Me.LayoutControlItem35.Control = Me.CuentaPagoButtonEdit
        Me.LayoutControlItem35.Location = New System.Drawing.Point(0, 263)
        Me.LayoutControlItem35.Name = "LayoutControlItem35"
        Me.LayoutControlItem35.Size = New System.Drawing.Size(471, 26)
        Me.LayoutControlItem35.Text = "Cuenta Pago Default:"
        Me.LayoutControlItem35.TextSize = New System.Drawing.Size(255, 17)
        '
        'LayoutControlItem36
        '
        Me.LayoutControlItem36.Control = Me.VerifyPACSimpleButton
        Me.LayoutControlItem36.Location = New System.Drawing.Point(787, 208)
        Me.LayoutControlItem36.Name = "LayoutControlItem36"
        Me.LayoutControlItem36.Size = New System.Drawing.Size(276, 31)
        Me.LayoutControlItem36.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem36.TextVisible = false
        '
        'SimpleLabelItem4
        '
        Me.SimpleLabelItem4.AllowHotTrack = false
        Me.SimpleLabelItem4.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem4.AppearanceItemCaption.Options.UseTextOptions = true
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
        Me.XtraTabControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabControl.Name = "XtraTabControl"
        Me.XtraTabControl.SelectedTabPage = Me.XtraTabPageGeneral
        Me.XtraTabControl.Size = New System.Drawing.Size(1096, 626)
        Me.XtraTabControl.TabIndex = 1
        Me.XtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPageGeneral, Me.XtraTabPageModulos})
        '
        'XtraTabPageGeneral
        '
        Me.XtraTabPageGeneral.Controls.Add(Me.LayoutControl1)
        Me.XtraTabPageGeneral.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabPageGeneral.Name = "XtraTabPageGeneral"
        Me.XtraTabPageGeneral.Size = New System.Drawing.Size(1089, 592)
        Me.XtraTabPageGeneral.Text = "General"
        '
        'XtraTabPageModulos
        '
        Me.XtraTabPageModulos.Controls.Add(Me.LayoutControl2)
        Me.XtraTabPageModulos.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabPageModulos.Name = "XtraTabPageModulos"
        Me.XtraTabPageModulos.Size = New System.Drawing.Size(903, 482)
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
        Me.LayoutControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(723, 246, 250, 350))
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(903, 482)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'IdProyectoHistrorialButtonEdit
        '
        Me.IdProyectoHistrorialButtonEdit.Location = New System.Drawing.Point(456, 316)
        Me.IdProyectoHistrorialButtonEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.IdProyectoHistrorialButtonEdit.MenuManager = Me.RibbonControl
        Me.IdProyectoHistrorialButtonEdit.Name = "IdProyectoHistrorialButtonEdit"
        Me.IdProyectoHistrorialButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.IdProyectoHistrorialButtonEdit.Size = New System.Drawing.Size(435, 22)
        Me.IdProyectoHistrorialButtonEdit.StyleController = Me.LayoutControl2
        Me.IdProyectoHistrorialButtonEdit.TabIndex = 10
        '
        'CierresDiariosCheckEdit
        '
        Me.CierresDiariosCheckEdit.Location = New System.Drawing.Point(12, 316)
        Me.CierresDiariosCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CierresDiariosCheckEdit.MenuManager = Me.RibbonControl
        Me.CierresDiariosCheckEdit.Name = "CierresDiariosCheckEdit"
        Me.CierresDiariosCheckEdit.Properties.Caption = "Activar Cierres Diarios"
        Me.CierresDiariosCheckEdit.Size = New System.Drawing.Size(182, 20)
        Me.CierresDiariosCheckEdit.StyleController = Me.LayoutControl2
        Me.CierresDiariosCheckEdit.TabIndex = 9
        '
        'chkAllowExtraData
        '
        Me.chkAllowExtraData.Location = New System.Drawing.Point(12, 184)
        Me.chkAllowExtraData.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAllowExtraData.MenuManager = Me.RibbonControl
        Me.chkAllowExtraData.Name = "chkAllowExtraData"
        Me.chkAllowExtraData.Properties.Caption = "CheckEdit1"
        Me.chkAllowExtraData.Size = New System.Drawing.Size(879, 20)
        Me.chkAllowExtraData.StyleController = Me.LayoutControl2
        Me.chkAllowExtraData.TabIndex = 8
        '
        'Send2ZalrevikCheckEdit
        '
        Me.Send2ZalrevikCheckEdit.Location = New System.Drawing.Point(12, 61)
        Me.Send2ZalrevikCheckEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Send2ZalrevikCheckEdit.MenuManager = Me.RibbonControl
        Me.Send2ZalrevikCheckEdit.Name = "Send2ZalrevikCheckEdit"
        Me.Send2ZalrevikCheckEdit.Properties.Caption = "Envío automatico a Zalrevik"
        Me.Send2ZalrevikCheckEdit.Size = New System.Drawing.Size(879, 20)
        Me.Send2ZalrevikCheckEdit.StyleController = Me.LayoutControl2
        Me.Send2ZalrevikCheckEdit.TabIndex = 7
        '
        'chkDigitalizadorValidaNET
        '
        Me.chkDigitalizadorValidaNET.Location = New System.Drawing.Point(12, 269)
        Me.chkDigitalizadorValidaNET.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkDigitalizadorValidaNET.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorValidaNET.Name = "chkDigitalizadorValidaNET"
        Me.chkDigitalizadorValidaNET.Properties.Caption = "Activar Módulo Digitalizador [Valida.NET]"
        Me.chkDigitalizadorValidaNET.Size = New System.Drawing.Size(879, 20)
        Me.chkDigitalizadorValidaNET.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorValidaNET.TabIndex = 6
        '
        'chkDigitalizadorFacturak
        '
        Me.chkDigitalizadorFacturak.Location = New System.Drawing.Point(12, 245)
        Me.chkDigitalizadorFacturak.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkDigitalizadorFacturak.MenuManager = Me.RibbonControl
        Me.chkDigitalizadorFacturak.Name = "chkDigitalizadorFacturak"
        Me.chkDigitalizadorFacturak.Properties.Caption = "Activar Módulo Digitalizador [Facturak]"
        Me.chkDigitalizadorFacturak.Size = New System.Drawing.Size(879, 20)
        Me.chkDigitalizadorFacturak.StyleController = Me.LayoutControl2
        Me.chkDigitalizadorFacturak.TabIndex = 5
        '
        'ProjectIdButtonEdit1
        '
        Me.ProjectIdButtonEdit1.Location = New System.Drawing.Point(270, 35)
        Me.ProjectIdButtonEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProjectIdButtonEdit1.MenuManager = Me.RibbonControl
        Me.ProjectIdButtonEdit1.Name = "ProjectIdButtonEdit1"
        Me.ProjectIdButtonEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProjectIdButtonEdit1.Size = New System.Drawing.Size(621, 22)
        Me.ProjectIdButtonEdit1.StyleController = Me.LayoutControl2
        Me.ProjectIdButtonEdit1.TabIndex = 4
        '
        'SINFIdTextEdit
        '
        Me.SINFIdTextEdit.Location = New System.Drawing.Point(270, 122)
        Me.SINFIdTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SINFIdTextEdit.MenuManager = Me.RibbonControl
        Me.SINFIdTextEdit.Name = "SINFIdTextEdit"
        Me.SINFIdTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SINFIdTextEdit.Size = New System.Drawing.Size(621, 22)
        Me.SINFIdTextEdit.StyleController = Me.LayoutControl2
        Me.SINFIdTextEdit.TabIndex = 11
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "Root"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = false
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SimpleLabelItem6, Me.EmptySpaceItem7, Me.ProjectIdLayoutControlItem1, Me.SimpleLabelItem7, Me.EmptySpaceItem8, Me.LayoutControlItem9, Me.LayoutControlItem11, Me.LayoutControlItem12, Me.SimpleLabelItem5, Me.LayoutControlItem13, Me.EmptySpaceItem9, Me.EmptySpaceItem16, Me.SimpleLabelItem8, Me.LayoutControlItem21, Me.LayoutControlItem22, Me.EmptySpaceItem20, Me.EmptySpaceItem17, Me.SimpleLabelItem9, Me.LayoutControlItem27})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(903, 482)
        Me.LayoutControlGroup2.TextVisible = false
        '
        'SimpleLabelItem6
        '
        Me.SimpleLabelItem6.AllowHotTrack = false
        Me.SimpleLabelItem6.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem6.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem6.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem6.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem6.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem6.CustomizationFormText = "Zalrevik"
        Me.SimpleLabelItem6.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem6.Name = "SimpleLabelItem6"
        Me.SimpleLabelItem6.Size = New System.Drawing.Size(883, 23)
        Me.SimpleLabelItem6.Text = "Zalrevik"
        Me.SimpleLabelItem6.TextSize = New System.Drawing.Size(255, 19)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = false
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(0, 397)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(883, 47)
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'ProjectIdLayoutControlItem1
        '
        Me.ProjectIdLayoutControlItem1.Control = Me.ProjectIdButtonEdit1
        Me.ProjectIdLayoutControlItem1.CustomizationFormText = "Proyecto Zalrevik:"
        Me.ProjectIdLayoutControlItem1.Location = New System.Drawing.Point(0, 23)
        Me.ProjectIdLayoutControlItem1.Name = "ProjectIdLayoutControlItem1"
        Me.ProjectIdLayoutControlItem1.Size = New System.Drawing.Size(883, 26)
        Me.ProjectIdLayoutControlItem1.Text = "Proyecto Zalrevik:"
        Me.ProjectIdLayoutControlItem1.TextSize = New System.Drawing.Size(255, 16)
        '
        'SimpleLabelItem7
        '
        Me.SimpleLabelItem7.AllowHotTrack = false
        Me.SimpleLabelItem7.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem7.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem7.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem7.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem7.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem7.CustomizationFormText = "Digitalizador"
        Me.SimpleLabelItem7.Location = New System.Drawing.Point(0, 210)
        Me.SimpleLabelItem7.Name = "SimpleLabelItem7"
        Me.SimpleLabelItem7.Size = New System.Drawing.Size(883, 23)
        Me.SimpleLabelItem7.Text = "Digitalizador"
        Me.SimpleLabelItem7.TextSize = New System.Drawing.Size(255, 19)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = false
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(0, 73)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(883, 14)
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.chkDigitalizadorFacturak
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 233)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(883, 24)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = false
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.chkDigitalizadorValidaNET
        Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 257)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(883, 24)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = false
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.Send2ZalrevikCheckEdit
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 49)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(883, 24)
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem12.TextVisible = false
        '
        'SimpleLabelItem5
        '
        Me.SimpleLabelItem5.AllowHotTrack = false
        Me.SimpleLabelItem5.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem5.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem5.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem5.CustomizationFormText = "Valida.NET"
        Me.SimpleLabelItem5.Location = New System.Drawing.Point(0, 150)
        Me.SimpleLabelItem5.Name = "SimpleLabelItem5"
        Me.SimpleLabelItem5.Size = New System.Drawing.Size(883, 22)
        Me.SimpleLabelItem5.Text = "Valida.NET"
        Me.SimpleLabelItem5.TextSize = New System.Drawing.Size(255, 18)
        Me.SimpleLabelItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.chkAllowExtraData
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 172)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(883, 24)
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextVisible = false
        Me.LayoutControlItem13.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = false
        Me.EmptySpaceItem9.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(0, 196)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(883, 14)
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.EmptySpaceItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem16
        '
        Me.EmptySpaceItem16.AllowHotTrack = false
        Me.EmptySpaceItem16.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Location = New System.Drawing.Point(0, 330)
        Me.EmptySpaceItem16.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Size = New System.Drawing.Size(883, 67)
        Me.EmptySpaceItem16.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem8
        '
        Me.SimpleLabelItem8.AllowHotTrack = false
        Me.SimpleLabelItem8.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem8.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem8.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem8.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem8.CustomizationFormText = "Cierres Diarios"
        Me.SimpleLabelItem8.Location = New System.Drawing.Point(0, 281)
        Me.SimpleLabelItem8.Name = "SimpleLabelItem8"
        Me.SimpleLabelItem8.Size = New System.Drawing.Size(883, 23)
        Me.SimpleLabelItem8.Text = "Cierres Diarios"
        Me.SimpleLabelItem8.TextSize = New System.Drawing.Size(255, 19)
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.CierresDiariosCheckEdit
        Me.LayoutControlItem21.CustomizationFormText = "LayoutControlItem21"
        Me.LayoutControlItem21.Location = New System.Drawing.Point(0, 304)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(186, 26)
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem21.TextVisible = false
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.IdProyectoHistrorialButtonEdit
        Me.LayoutControlItem22.CustomizationFormText = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.Location = New System.Drawing.Point(186, 304)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(697, 26)
        Me.LayoutControlItem22.Text = "Proyecto Datos Históricos de Cierres Diarios:"
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(255, 16)
        '
        'EmptySpaceItem20
        '
        Me.EmptySpaceItem20.AllowHotTrack = false
        Me.EmptySpaceItem20.CustomizationFormText = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Location = New System.Drawing.Point(0, 444)
        Me.EmptySpaceItem20.Name = "EmptySpaceItem20"
        Me.EmptySpaceItem20.Size = New System.Drawing.Size(883, 18)
        Me.EmptySpaceItem20.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem17
        '
        Me.EmptySpaceItem17.AllowHotTrack = false
        Me.EmptySpaceItem17.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Location = New System.Drawing.Point(0, 136)
        Me.EmptySpaceItem17.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Size = New System.Drawing.Size(883, 14)
        Me.EmptySpaceItem17.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem9
        '
        Me.SimpleLabelItem9.AllowHotTrack = false
        Me.SimpleLabelItem9.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem9.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseBackColor = true
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseFont = true
        Me.SimpleLabelItem9.AppearanceItemCaption.Options.UseTextOptions = true
        Me.SimpleLabelItem9.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem9.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem9.CustomizationFormText = "SINF"
        Me.SimpleLabelItem9.Location = New System.Drawing.Point(0, 87)
        Me.SimpleLabelItem9.Name = "SimpleLabelItem9"
        Me.SimpleLabelItem9.Size = New System.Drawing.Size(883, 23)
        Me.SimpleLabelItem9.Text = "SINF"
        Me.SimpleLabelItem9.TextSize = New System.Drawing.Size(255, 19)
        '
        'LayoutControlItem27
        '
        Me.LayoutControlItem27.Control = Me.SINFIdTextEdit
        Me.LayoutControlItem27.CustomizationFormText = "Proyecto SINF:"
        Me.LayoutControlItem27.Location = New System.Drawing.Point(0, 110)
        Me.LayoutControlItem27.Name = "LayoutControlItem27"
        Me.LayoutControlItem27.Size = New System.Drawing.Size(883, 26)
        Me.LayoutControlItem27.Text = "Proyecto SINF:"
        Me.LayoutControlItem27.TextSize = New System.Drawing.Size(255, 16)
        '
        'xFEC670011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 16!)
        Me.ClientSize = New System.Drawing.Size(1096, 823)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC670011.IconOptions.Icon"),System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Name = "xFEC670011"
        Me.Text = "Configuración General de Facturak"
        Me.UrlDocumentation = "http://www.minetra.example/Extranet/FindDocumentation.aspx?MN=Minetra&FN=eBookGene"& _ 
    "ralRibbonForm"
        CType(Me.RibbonControl,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ClientPanel,System.ComponentModel.ISupportInitialize).EndInit
        Me.ClientPanel.ResumeLayout(false)
        CType(Me.GeneralSmallImageCollection,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.RepositoryItemProgressBar1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LargeImageCollection,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SmallImageCollection,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.GeneralLayoutControlGroup,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControl1,System.ComponentModel.ISupportInitialize).EndInit
        Me.LayoutControl1.ResumeLayout(false)
        CType(Me.CuentaPagoButtonEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PSECFDIConsultasComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CorreosPagoTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.TipoPagoComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SeriesPAGComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.AppendTaxAlwaysCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SerieNCAnticipoTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ComboRetroalimentacion.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ListaImportTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.RegimenFiscalTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ValidarSoloEnSATCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SeEnviaCCCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ConservarNombreCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkImprimirAlGenerar.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkEnviarAlGenerar.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ChkIsAutoSendAcuse.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkFormatOutputName.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.txtFormatOutputName.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.FieldsOperationTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.GuardarPDFCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.FacturasFijasLookUpEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CxCContabilizaAutomaticaCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ValidateXMLCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportCFDIdentityCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.HideExchangeRateCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportedDirectoryButtonEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportInputDirectoryButtonEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.IdIntegradorTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PasswordTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.UserNameTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EnProduccionCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PSECFDIComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ModoAgenciaAutoCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CFDVersionComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SpinEditNoDecimalesCFD.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.FhaCFDsCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportProcessComboBoxEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CheckEditWebService.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ValInternaTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlGroup1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportProcessLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem4,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleSeparator1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PSECFDILayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem10,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.UserNameLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PasswordLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem3,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportInputDirectoryLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ImportedDirectoryLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.OldDaysAllowedForImportLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem17,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem18,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem4,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem6,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem8,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.FormatOutputNameLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.FormatNameLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem16,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CFDVersionLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem10,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem12,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem3,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem7,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem5,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem15,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItemNoDecimales,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem6,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem3,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.HideExchangeRateLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem11,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.IdIntegradorLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem13,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem19,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem20,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem5,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem14,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem15,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem23,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem14,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem18,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem24,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem25,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem26,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.RegimenFiscalLayoutControlItem,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem28,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem29,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem30,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem31,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem21,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem22,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem32,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PAGLayoutControlItem33,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItemTipoClientePago,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem33,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem34,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem35,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem36,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem4,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.XtraTabControl,System.ComponentModel.ISupportInitialize).EndInit
        Me.XtraTabControl.ResumeLayout(false)
        Me.XtraTabPageGeneral.ResumeLayout(false)
        Me.XtraTabPageModulos.ResumeLayout(false)
        CType(Me.LayoutControl2,System.ComponentModel.ISupportInitialize).EndInit
        Me.LayoutControl2.ResumeLayout(false)
        CType(Me.IdProyectoHistrorialButtonEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.CierresDiariosCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkAllowExtraData.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Send2ZalrevikCheckEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkDigitalizadorValidaNET.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.chkDigitalizadorFacturak.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ProjectIdButtonEdit1.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SINFIdTextEdit.Properties,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlGroup2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem6,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem7,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.ProjectIdLayoutControlItem1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem7,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem8,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem9,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem11,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem12,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem5,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem13,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem9,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem16,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem8,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem21,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem22,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem20,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.EmptySpaceItem17,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SimpleLabelItem9,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.LayoutControlItem27,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
End Class
