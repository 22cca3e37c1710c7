Partial Public Class xFEC640010 ' CFG Configuracion de la Interfase General

    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim componentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC640010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip15 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem12 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip16 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim INTEgCTRL_SQLDatabaseConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo()
        Dim SuperToolTip17 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem14 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem34 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip18 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem35 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem36 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection()
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager()
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExitBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.YearBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.YearRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.MonthBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.MonthRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GeneralXtraTabControl = New DevExpress.XtraTab.XtraTabControl()
        Me.GeneralXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.AutoSaveClientsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OutputDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.InputDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.TempDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.AutomaticSendToPrinterNotaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutomaticSendToPrinterFacturaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutomaticSendToMailFacturaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutoStartCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.NumberOfCopiesNotasSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.PrinterNameNotasTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NumberOfCopiesFacturaSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.PrinterNameFacturaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DefaultMailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.InterfaseTypeComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SucursalPrefixTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SucursalPrefixLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.InterfaseTypeLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DefaultMailLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PrinterNameFacturaLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PrinterNameNotasLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumberOfCopiesFacturaLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumberOfCopiesNotasLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TempDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.InputDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OutputDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.GenericSQLXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.InterfaseGenericSQLLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.FeedBackProcessSimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.FeedBackProcessComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ImportProcessConfigSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportProcessComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.AdditionalConfigurationsLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportProcessButtonLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportProcessLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FeedBackProcessLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl = New LORVAVEX.MINETRA.WinForms.CTRL_SQLDatabaseConnectionXtraUserControl()
        Me.GenericSQLPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.CreateDatabaseSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.ValidateDatabaseSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralXtraTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralXtraTabControl.SuspendLayout()
        Me.GeneralXtraTabPage.SuspendLayout()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralLayoutControl.SuspendLayout()
        CType(Me.AutoSaveClientsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TempDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutomaticSendToPrinterNotaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutomaticSendToPrinterFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutomaticSendToMailFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberOfCopiesNotasSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrinterNameNotasTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberOfCopiesFacturaSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrinterNameFacturaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultMailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InterfaseTypeComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SucursalPrefixTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SucursalPrefixLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InterfaseTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultMailLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrinterNameFacturaLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrinterNameNotasLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberOfCopiesFacturaLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberOfCopiesNotasLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TempDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GenericSQLXtraTabPage.SuspendLayout()
        CType(Me.InterfaseGenericSQLLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InterfaseGenericSQLLayoutControl.SuspendLayout()
        CType(Me.FeedBackProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdditionalConfigurationsLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessButtonLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FeedBackProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GenericSQLPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GenericSQLPanelControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.ProgramMessage = ""
        Me.StatusMinetraXtraStatusBar.Version = "8.0.50727.42"
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(componentResourceManager.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(componentResourceManager.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png")
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TitleBar, Me.ToolsBar})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.SaveBarLargeButtonItem})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TitleBar
        Me.GeneralBarManager.MaxItemId = 27
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ReportNameRepositoryItemTextEdit, Me.YearRepositoryItemSpinEdit, Me.MonthRepositoryItemComboBox})
        '
        'TitleBar
        '
        Me.TitleBar.BarName = "Main menu"
        Me.TitleBar.DockCol = 0
        Me.TitleBar.DockRow = 0
        Me.TitleBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TitleBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormTitleBarStaticItem)})
        Me.TitleBar.OptionsBar.AllowQuickCustomization = False
        Me.TitleBar.OptionsBar.DrawDragBorder = False
        Me.TitleBar.OptionsBar.MultiLine = True
        Me.TitleBar.OptionsBar.UseWholeRow = True
        Me.TitleBar.Text = "Main menu"
        '
        'FormTitleBarStaticItem
        '
        Me.FormTitleBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.FormTitleBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.FormTitleBarStaticItem.Caption = "CONFIGURACION DE LA INTERFAZ"
        Me.FormTitleBarStaticItem.Id = 2
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.FormTitleBarStaticItem.Name = "FormTitleBarStaticItem"
        Me.FormTitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        Me.FormTitleBarStaticItem.Width = 32
        '
        'ToolsBar
        '
        Me.ToolsBar.BarName = "Tools"
        Me.ToolsBar.DockCol = 0
        Me.ToolsBar.DockRow = 1
        Me.ToolsBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SaveBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
        Me.ToolsBar.OptionsBar.AllowQuickCustomization = False
        Me.ToolsBar.OptionsBar.DrawDragBorder = False
        Me.ToolsBar.OptionsBar.UseWholeRow = True
        Me.ToolsBar.Text = "Tools"
        '
        'SaveBarLargeButtonItem
        '
        Me.SaveBarLargeButtonItem.Caption = "Guardar"
        Me.SaveBarLargeButtonItem.Id = 26
        Me.SaveBarLargeButtonItem.LargeImageIndex = 1
        Me.SaveBarLargeButtonItem.Name = "SaveBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Guardar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Guarda la configuracion actual en la base de datos"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Servicios Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 16
        Me.ExitBarLargeButtonItem.LargeImageIndex = 3
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        ToolTipTitleItem3.Text = "Salir"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Salir de esta pantalla y regresar a la pantalla anterior."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Servicios Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ExitBarLargeButtonItem.SuperTip = SuperToolTip2
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 89)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 544)
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 89)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 455)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 89)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 455)
        '
        'TitleBarStaticItem
        '
        Me.TitleBarStaticItem.Caption = "CONFIGURACION AVANZADA DE REPORTES"
        Me.TitleBarStaticItem.Id = 0
        Me.TitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.TitleBarStaticItem.LargeImageIndex = 0
        Me.TitleBarStaticItem.Name = "TitleBarStaticItem"
        Me.TitleBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.TitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 1
        Me.BarLargeButtonItem1.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'YearBarEditItem
        '
        Me.YearBarEditItem.Caption = "Año:"
        Me.YearBarEditItem.Edit = Me.YearRepositoryItemSpinEdit
        Me.YearBarEditItem.Id = 21
        Me.YearBarEditItem.Name = "YearBarEditItem"
        Me.YearBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.YearBarEditItem.Width = 75
        '
        'YearRepositoryItemSpinEdit
        '
        Me.YearRepositoryItemSpinEdit.AutoHeight = False
        Me.YearRepositoryItemSpinEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearRepositoryItemSpinEdit.Name = "YearRepositoryItemSpinEdit"
        '
        'MonthBarEditItem
        '
        Me.MonthBarEditItem.Caption = "Mes:"
        Me.MonthBarEditItem.Edit = Me.MonthRepositoryItemComboBox
        Me.MonthBarEditItem.Id = 22
        Me.MonthBarEditItem.Name = "MonthBarEditItem"
        Me.MonthBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.MonthBarEditItem.Width = 100
        '
        'MonthRepositoryItemComboBox
        '
        Me.MonthRepositoryItemComboBox.AutoHeight = False
        Me.MonthRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthRepositoryItemComboBox.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthRepositoryItemComboBox.Name = "MonthRepositoryItemComboBox"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar:"
        Me.SearchBarButtonItem.Id = 23
        Me.SearchBarButtonItem.ImageIndex = 0
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GeneralXtraTabControl
        '
        Me.GeneralXtraTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralXtraTabControl.Location = New System.Drawing.Point(0, 89)
        Me.GeneralXtraTabControl.Name = "GeneralXtraTabControl"
        Me.GeneralXtraTabControl.SelectedTabPage = Me.GeneralXtraTabPage
        Me.GeneralXtraTabControl.Size = New System.Drawing.Size(774, 428)
        Me.GeneralXtraTabControl.TabIndex = 5
        Me.GeneralXtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.GeneralXtraTabPage, Me.GenericSQLXtraTabPage})
        '
        'GeneralXtraTabPage
        '
        Me.GeneralXtraTabPage.Controls.Add(Me.GeneralLayoutControl)
        Me.GeneralXtraTabPage.Name = "GeneralXtraTabPage"
        Me.GeneralXtraTabPage.Size = New System.Drawing.Size(768, 400)
        Me.GeneralXtraTabPage.Text = "Datos Generales"
        Me.GeneralXtraTabPage.Tooltip = "Configure los datos generales de la interfaz"
        '
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.AutoSaveClientsCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.OutputDirectoryButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.InputDirectoryButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.TempDirectoryButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AutomaticSendToPrinterNotaCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AutomaticSendToPrinterFacturaCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AutomaticSendToMailFacturaCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AutoStartCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.NumberOfCopiesNotasSpinEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.PrinterNameNotasTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.NumberOfCopiesFacturaSpinEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.PrinterNameFacturaTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.DefaultMailTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.InterfaseTypeComboBoxEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SucursalPrefixTextEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(768, 400)
        Me.GeneralLayoutControl.TabIndex = 0
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'AutoSaveClientsCheckEdit
        '
        Me.AutoSaveClientsCheckEdit.Location = New System.Drawing.Point(244, 132)
        Me.AutoSaveClientsCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutoSaveClientsCheckEdit.Name = "AutoSaveClientsCheckEdit"
        Me.AutoSaveClientsCheckEdit.Properties.Caption = "Guardar Automatico Clientes"
        Me.AutoSaveClientsCheckEdit.Size = New System.Drawing.Size(512, 19)
        Me.AutoSaveClientsCheckEdit.StyleController = Me.GeneralLayoutControl
        Me.AutoSaveClientsCheckEdit.TabIndex = 19
        Me.AutoSaveClientsCheckEdit.ToolTip = "Permite guardar automaticamente la informacion de Clientes de la interfase en Fac" &
    "turak."
        '
        'OutputDirectoryButtonEdit
        '
        Me.OutputDirectoryButtonEdit.Location = New System.Drawing.Point(165, 84)
        Me.OutputDirectoryButtonEdit.MenuManager = Me.GeneralBarManager
        Me.OutputDirectoryButtonEdit.Name = "OutputDirectoryButtonEdit"
        Me.OutputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OutputDirectoryButtonEdit.Properties.MaxLength = 250
        Me.OutputDirectoryButtonEdit.Size = New System.Drawing.Size(591, 20)
        Me.OutputDirectoryButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem5.Text = "Directorio de Salida"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica el directorio donde se colocaran los archivos procesados por la interfaz"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Servicios Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.OutputDirectoryButtonEdit.SuperTip = SuperToolTip3
        Me.OutputDirectoryButtonEdit.TabIndex = 6
        '
        'InputDirectoryButtonEdit
        '
        Me.InputDirectoryButtonEdit.Location = New System.Drawing.Point(165, 60)
        Me.InputDirectoryButtonEdit.MenuManager = Me.GeneralBarManager
        Me.InputDirectoryButtonEdit.Name = "InputDirectoryButtonEdit"
        Me.InputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.InputDirectoryButtonEdit.Properties.MaxLength = 250
        Me.InputDirectoryButtonEdit.Size = New System.Drawing.Size(591, 20)
        Me.InputDirectoryButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem7.Text = "Directorio de entrada"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Indica el directorio en el cual el ERP deja las facturas para ser procesadas por " &
    "facturak."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Servicios Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.InputDirectoryButtonEdit.SuperTip = SuperToolTip4
        Me.InputDirectoryButtonEdit.TabIndex = 5
        '
        'TempDirectoryButtonEdit
        '
        Me.TempDirectoryButtonEdit.Location = New System.Drawing.Point(165, 108)
        Me.TempDirectoryButtonEdit.Name = "TempDirectoryButtonEdit"
        Me.TempDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TempDirectoryButtonEdit.Properties.MaxLength = 250
        Me.TempDirectoryButtonEdit.Size = New System.Drawing.Size(591, 20)
        Me.TempDirectoryButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem9.Text = "Directorio Temporal"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Indica el directorio temporal de trabajo de la interfaz. Este directorio se utili" &
    "za para crear archivos temporales de impresion."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Servicios Ejemplo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.TempDirectoryButtonEdit.SuperTip = SuperToolTip5
        Me.TempDirectoryButtonEdit.TabIndex = 7
        '
        'AutomaticSendToPrinterNotaCheckEdit
        '
        Me.AutomaticSendToPrinterNotaCheckEdit.Location = New System.Drawing.Point(386, 202)
        Me.AutomaticSendToPrinterNotaCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutomaticSendToPrinterNotaCheckEdit.Name = "AutomaticSendToPrinterNotaCheckEdit"
        Me.AutomaticSendToPrinterNotaCheckEdit.Properties.Caption = "Impresion Automatica de Notas"
        Me.AutomaticSendToPrinterNotaCheckEdit.Size = New System.Drawing.Size(370, 19)
        Me.AutomaticSendToPrinterNotaCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem11.Text = "Impresión Automática"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "La interfase enviará a imprimir todas las Notas de Credito que procese, puede ele" &
    "gir una impresora por default para enviar ahí las impresiones."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Servicios Ejemplo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.AutomaticSendToPrinterNotaCheckEdit.SuperTip = SuperToolTip6
        Me.AutomaticSendToPrinterNotaCheckEdit.TabIndex = 18
        '
        'AutomaticSendToPrinterFacturaCheckEdit
        '
        Me.AutomaticSendToPrinterFacturaCheckEdit.Location = New System.Drawing.Point(12, 202)
        Me.AutomaticSendToPrinterFacturaCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutomaticSendToPrinterFacturaCheckEdit.Name = "AutomaticSendToPrinterFacturaCheckEdit"
        Me.AutomaticSendToPrinterFacturaCheckEdit.Properties.Caption = "Impresion Automatica de Facturas"
        Me.AutomaticSendToPrinterFacturaCheckEdit.Size = New System.Drawing.Size(370, 19)
        Me.AutomaticSendToPrinterFacturaCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem13.Text = "Impresión Automática"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "La interfase enviará a imprimir todas las Facturas que procese, puede elegir una " &
    "impresora por default para enviar ahí las impresiones."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Servicios Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.AutomaticSendToPrinterFacturaCheckEdit.SuperTip = SuperToolTip7
        Me.AutomaticSendToPrinterFacturaCheckEdit.TabIndex = 17
        '
        'AutomaticSendToMailFacturaCheckEdit
        '
        Me.AutomaticSendToMailFacturaCheckEdit.Location = New System.Drawing.Point(12, 155)
        Me.AutomaticSendToMailFacturaCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutomaticSendToMailFacturaCheckEdit.Name = "AutomaticSendToMailFacturaCheckEdit"
        Me.AutomaticSendToMailFacturaCheckEdit.Properties.Caption = "Envio Automatico Facturas"
        Me.AutomaticSendToMailFacturaCheckEdit.Size = New System.Drawing.Size(176, 19)
        Me.AutomaticSendToMailFacturaCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem15.Text = "Envío Email Automático"
        ToolTipItem8.LeftIndent = 6
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Servicios Ejemplo"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.AutomaticSendToMailFacturaCheckEdit.SuperTip = SuperToolTip8
        Me.AutomaticSendToMailFacturaCheckEdit.TabIndex = 16
        '
        'AutoStartCheckEdit
        '
        Me.AutoStartCheckEdit.Location = New System.Drawing.Point(12, 132)
        Me.AutoStartCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutoStartCheckEdit.Name = "AutoStartCheckEdit"
        Me.AutoStartCheckEdit.Properties.Caption = "Iniciar Automaticamente"
        Me.AutoStartCheckEdit.Size = New System.Drawing.Size(176, 19)
        Me.AutoStartCheckEdit.StyleController = Me.GeneralLayoutControl
        Me.AutoStartCheckEdit.TabIndex = 15
        '
        'NumberOfCopiesNotasSpinEdit
        '
        Me.NumberOfCopiesNotasSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumberOfCopiesNotasSpinEdit.Location = New System.Drawing.Point(539, 249)
        Me.NumberOfCopiesNotasSpinEdit.MenuManager = Me.GeneralBarManager
        Me.NumberOfCopiesNotasSpinEdit.Name = "NumberOfCopiesNotasSpinEdit"
        Me.NumberOfCopiesNotasSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.NumberOfCopiesNotasSpinEdit.Properties.IsFloatValue = False
        Me.NumberOfCopiesNotasSpinEdit.Properties.Mask.EditMask = "N00"
        Me.NumberOfCopiesNotasSpinEdit.Size = New System.Drawing.Size(217, 20)
        Me.NumberOfCopiesNotasSpinEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem17.Text = "Numero Copias Notas"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Indica el numero de copias de las notas de credito que se enviaran a imprimir"
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Servicios Ejemplo"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.NumberOfCopiesNotasSpinEdit.SuperTip = SuperToolTip9
        Me.NumberOfCopiesNotasSpinEdit.TabIndex = 14
        '
        'PrinterNameNotasTextEdit
        '
        Me.PrinterNameNotasTextEdit.Location = New System.Drawing.Point(539, 225)
        Me.PrinterNameNotasTextEdit.MenuManager = Me.GeneralBarManager
        Me.PrinterNameNotasTextEdit.Name = "PrinterNameNotasTextEdit"
        Me.PrinterNameNotasTextEdit.Properties.MaxLength = 50
        Me.PrinterNameNotasTextEdit.Size = New System.Drawing.Size(217, 20)
        Me.PrinterNameNotasTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem19.Text = "Nombre Impresora Notas"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Nombre de la impresora a la cual se enviaran las notas de credito. (si se deja en" &
    " blanco se tomará la impresora pre-determinada del equipo)"
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Servicios Ejemplo"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.PrinterNameNotasTextEdit.SuperTip = SuperToolTip10
        Me.PrinterNameNotasTextEdit.TabIndex = 13
        '
        'NumberOfCopiesFacturaSpinEdit
        '
        Me.NumberOfCopiesFacturaSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumberOfCopiesFacturaSpinEdit.Location = New System.Drawing.Point(165, 249)
        Me.NumberOfCopiesFacturaSpinEdit.MenuManager = Me.GeneralBarManager
        Me.NumberOfCopiesFacturaSpinEdit.Name = "NumberOfCopiesFacturaSpinEdit"
        Me.NumberOfCopiesFacturaSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.NumberOfCopiesFacturaSpinEdit.Properties.IsFloatValue = False
        Me.NumberOfCopiesFacturaSpinEdit.Properties.Mask.EditMask = "N00"
        Me.NumberOfCopiesFacturaSpinEdit.Size = New System.Drawing.Size(217, 20)
        Me.NumberOfCopiesFacturaSpinEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem21.Text = "Numero de Copias Facturas"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Indique el numero de copias de las facturas que se enviaran a imprimir."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Servicios Ejemplo"
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.NumberOfCopiesFacturaSpinEdit.SuperTip = SuperToolTip11
        Me.NumberOfCopiesFacturaSpinEdit.TabIndex = 11
        '
        'PrinterNameFacturaTextEdit
        '
        Me.PrinterNameFacturaTextEdit.Location = New System.Drawing.Point(165, 225)
        Me.PrinterNameFacturaTextEdit.MenuManager = Me.GeneralBarManager
        Me.PrinterNameFacturaTextEdit.Name = "PrinterNameFacturaTextEdit"
        Me.PrinterNameFacturaTextEdit.Properties.MaxLength = 50
        Me.PrinterNameFacturaTextEdit.Size = New System.Drawing.Size(217, 20)
        Me.PrinterNameFacturaTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem23.Text = "Nombre Impresora Facturas"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Indica el nombre con el cual se identifica la impresora a la cual se enviaran las" &
    " facturas de forma automatica (si se deja en blanco se tomará la impresora pre-d" &
    "eterminada del equipo)"
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "Servicios Ejemplo"
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.PrinterNameFacturaTextEdit.SuperTip = SuperToolTip12
        Me.PrinterNameFacturaTextEdit.TabIndex = 10
        '
        'DefaultMailTextEdit
        '
        Me.DefaultMailTextEdit.Location = New System.Drawing.Point(165, 178)
        Me.DefaultMailTextEdit.MenuManager = Me.GeneralBarManager
        Me.DefaultMailTextEdit.Name = "DefaultMailTextEdit"
        Me.DefaultMailTextEdit.Properties.MaxLength = 120
        Me.DefaultMailTextEdit.Size = New System.Drawing.Size(591, 20)
        Me.DefaultMailTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem25.Text = "Email Default"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Indique el correo electronico Default al cual se enviaran copia de todos los CFD" &
    "s. (puede especificar mas de un correo separados por "";"" )"
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "Servicios Ejemplo"
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.DefaultMailTextEdit.SuperTip = SuperToolTip13
        Me.DefaultMailTextEdit.TabIndex = 8
        '
        'InterfaseTypeComboBoxEdit
        '
        Me.InterfaseTypeComboBoxEdit.Location = New System.Drawing.Point(165, 12)
        Me.InterfaseTypeComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.InterfaseTypeComboBoxEdit.Name = "InterfaseTypeComboBoxEdit"
        Me.InterfaseTypeComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.InterfaseTypeComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.InterfaseTypeComboBoxEdit.Size = New System.Drawing.Size(591, 20)
        Me.InterfaseTypeComboBoxEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem27.Text = "Tipo de Interfase"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Indique que tipo de interfaz utilizara para la facturacion electronica"
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "Servicios Ejemplo"
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.InterfaseTypeComboBoxEdit.SuperTip = SuperToolTip14
        Me.InterfaseTypeComboBoxEdit.TabIndex = 5
        '
        'SucursalPrefixTextEdit
        '
        Me.SucursalPrefixTextEdit.Location = New System.Drawing.Point(165, 36)
        Me.SucursalPrefixTextEdit.MenuManager = Me.GeneralBarManager
        Me.SucursalPrefixTextEdit.Name = "SucursalPrefixTextEdit"
        Me.SucursalPrefixTextEdit.Properties.MaxLength = 50
        Me.SucursalPrefixTextEdit.Size = New System.Drawing.Size(591, 20)
        Me.SucursalPrefixTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem29.Text = "Clave"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Indique la clave o el prefijo que identifica a esta sucursal."
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = "Servicios Ejemplo"
        SuperToolTip15.Items.Add(ToolTipTitleItem29)
        SuperToolTip15.Items.Add(ToolTipItem15)
        SuperToolTip15.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip15.Items.Add(ToolTipTitleItem30)
        Me.SucursalPrefixTextEdit.SuperTip = SuperToolTip15
        Me.SucursalPrefixTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SucursalPrefixLayoutControlItem, Me.InterfaseTypeLayoutControlItem, Me.DefaultMailLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.PrinterNameFacturaLayoutControlItem, Me.PrinterNameNotasLayoutControlItem, Me.NumberOfCopiesFacturaLayoutControlItem, Me.NumberOfCopiesNotasLayoutControlItem, Me.TempDirectoryLayoutControlItem, Me.InputDirectoryLayoutControlItem, Me.OutputDirectoryLayoutControlItem, Me.EmptySpaceItem1, Me.LayoutControlItem6, Me.EmptySpaceItem2, Me.EmptySpaceItem3})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(768, 400)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'SucursalPrefixLayoutControlItem
        '
        Me.SucursalPrefixLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SucursalPrefixLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.SucursalPrefixLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.SucursalPrefixLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.SucursalPrefixLayoutControlItem.Control = Me.SucursalPrefixTextEdit
        Me.SucursalPrefixLayoutControlItem.CustomizationFormText = "Clave:"
        Me.SucursalPrefixLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.SucursalPrefixLayoutControlItem.Name = "SucursalPrefixLayoutControlItem"
        Me.SucursalPrefixLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.SucursalPrefixLayoutControlItem.Text = "Clave:"
        Me.SucursalPrefixLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'InterfaseTypeLayoutControlItem
        '
        Me.InterfaseTypeLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InterfaseTypeLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.InterfaseTypeLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.InterfaseTypeLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.InterfaseTypeLayoutControlItem.Control = Me.InterfaseTypeComboBoxEdit
        Me.InterfaseTypeLayoutControlItem.CustomizationFormText = "Tipo de Interfaz:"
        Me.InterfaseTypeLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.InterfaseTypeLayoutControlItem.Name = "InterfaseTypeLayoutControlItem"
        Me.InterfaseTypeLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.InterfaseTypeLayoutControlItem.Text = "Tipo de Interfaz:"
        Me.InterfaseTypeLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'DefaultMailLayoutControlItem
        '
        Me.DefaultMailLayoutControlItem.Control = Me.DefaultMailTextEdit
        Me.DefaultMailLayoutControlItem.CustomizationFormText = "Email Default:"
        Me.DefaultMailLayoutControlItem.Location = New System.Drawing.Point(0, 166)
        Me.DefaultMailLayoutControlItem.Name = "DefaultMailLayoutControlItem"
        Me.DefaultMailLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.DefaultMailLayoutControlItem.Text = "Email Default:"
        Me.DefaultMailLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.AutoStartCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(180, 23)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.AutomaticSendToMailFacturaCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 143)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(180, 23)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.AutomaticSendToPrinterFacturaCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 190)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(374, 23)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.AutomaticSendToPrinterNotaCheckEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(374, 190)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(374, 23)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'PrinterNameFacturaLayoutControlItem
        '
        Me.PrinterNameFacturaLayoutControlItem.Control = Me.PrinterNameFacturaTextEdit
        Me.PrinterNameFacturaLayoutControlItem.CustomizationFormText = "Nombre Impresora Factura:"
        Me.PrinterNameFacturaLayoutControlItem.Location = New System.Drawing.Point(0, 213)
        Me.PrinterNameFacturaLayoutControlItem.Name = "PrinterNameFacturaLayoutControlItem"
        Me.PrinterNameFacturaLayoutControlItem.Size = New System.Drawing.Size(374, 24)
        Me.PrinterNameFacturaLayoutControlItem.Text = "Nombre Impresora Factura:"
        Me.PrinterNameFacturaLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'PrinterNameNotasLayoutControlItem
        '
        Me.PrinterNameNotasLayoutControlItem.Control = Me.PrinterNameNotasTextEdit
        Me.PrinterNameNotasLayoutControlItem.CustomizationFormText = "Nombre Impresora Notas:"
        Me.PrinterNameNotasLayoutControlItem.Location = New System.Drawing.Point(374, 213)
        Me.PrinterNameNotasLayoutControlItem.Name = "PrinterNameNotasLayoutControlItem"
        Me.PrinterNameNotasLayoutControlItem.Size = New System.Drawing.Size(374, 24)
        Me.PrinterNameNotasLayoutControlItem.Text = "Nombre Impresora Notas:"
        Me.PrinterNameNotasLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'NumberOfCopiesFacturaLayoutControlItem
        '
        Me.NumberOfCopiesFacturaLayoutControlItem.Control = Me.NumberOfCopiesFacturaSpinEdit
        Me.NumberOfCopiesFacturaLayoutControlItem.CustomizationFormText = "Numero de Copias de Facturas:"
        Me.NumberOfCopiesFacturaLayoutControlItem.Location = New System.Drawing.Point(0, 237)
        Me.NumberOfCopiesFacturaLayoutControlItem.Name = "NumberOfCopiesFacturaLayoutControlItem"
        Me.NumberOfCopiesFacturaLayoutControlItem.Size = New System.Drawing.Size(374, 24)
        Me.NumberOfCopiesFacturaLayoutControlItem.Text = "Numero de Copias de Facturas:"
        Me.NumberOfCopiesFacturaLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'NumberOfCopiesNotasLayoutControlItem
        '
        Me.NumberOfCopiesNotasLayoutControlItem.Control = Me.NumberOfCopiesNotasSpinEdit
        Me.NumberOfCopiesNotasLayoutControlItem.CustomizationFormText = "Numero de Copias de Notas:"
        Me.NumberOfCopiesNotasLayoutControlItem.Location = New System.Drawing.Point(374, 237)
        Me.NumberOfCopiesNotasLayoutControlItem.Name = "NumberOfCopiesNotasLayoutControlItem"
        Me.NumberOfCopiesNotasLayoutControlItem.Size = New System.Drawing.Size(374, 24)
        Me.NumberOfCopiesNotasLayoutControlItem.Text = "Numero de Copias de Notas:"
        Me.NumberOfCopiesNotasLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'TempDirectoryLayoutControlItem
        '
        Me.TempDirectoryLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempDirectoryLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.TempDirectoryLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.TempDirectoryLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.TempDirectoryLayoutControlItem.Control = Me.TempDirectoryButtonEdit
        Me.TempDirectoryLayoutControlItem.CustomizationFormText = "Directorio Temporal:"
        Me.TempDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 96)
        Me.TempDirectoryLayoutControlItem.Name = "TempDirectoryLayoutControlItem"
        Me.TempDirectoryLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.TempDirectoryLayoutControlItem.Text = "Directorio Temporal:"
        Me.TempDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'InputDirectoryLayoutControlItem
        '
        Me.InputDirectoryLayoutControlItem.Control = Me.InputDirectoryButtonEdit
        Me.InputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Entrada:"
        Me.InputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.InputDirectoryLayoutControlItem.Name = "InputDirectoryLayoutControlItem"
        Me.InputDirectoryLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.InputDirectoryLayoutControlItem.Text = "Directorio de Entrada:"
        Me.InputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'OutputDirectoryLayoutControlItem
        '
        Me.OutputDirectoryLayoutControlItem.Control = Me.OutputDirectoryButtonEdit
        Me.OutputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Salida:"
        Me.OutputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.OutputDirectoryLayoutControlItem.Name = "OutputDirectoryLayoutControlItem"
        Me.OutputDirectoryLayoutControlItem.Size = New System.Drawing.Size(748, 24)
        Me.OutputDirectoryLayoutControlItem.Text = "Directorio de Salida:"
        Me.OutputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(151, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 261)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(748, 119)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.AutoSaveClientsCheckEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(232, 120)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(516, 23)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(180, 120)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(52, 23)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(180, 143)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(568, 23)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'GenericSQLXtraTabPage
        '
        Me.GenericSQLXtraTabPage.Controls.Add(Me.InterfaseGenericSQLLayoutControl)
        Me.GenericSQLXtraTabPage.Controls.Add(Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl)
        Me.GenericSQLXtraTabPage.Controls.Add(Me.GenericSQLPanelControl)
        Me.GenericSQLXtraTabPage.Name = "GenericSQLXtraTabPage"
        Me.GenericSQLXtraTabPage.Size = New System.Drawing.Size(768, 402)
        Me.GenericSQLXtraTabPage.Text = "SQL Generica"
        Me.GenericSQLXtraTabPage.Tooltip = "Realiza la configuracion de la interfaz para hacer la interfaz con SQL generica."
        '
        'InterfaseGenericSQLLayoutControl
        '
        Me.InterfaseGenericSQLLayoutControl.Controls.Add(Me.FeedBackProcessSimpleButton1)
        Me.InterfaseGenericSQLLayoutControl.Controls.Add(Me.FeedBackProcessComboBoxEdit)
        Me.InterfaseGenericSQLLayoutControl.Controls.Add(Me.ImportProcessConfigSimpleButton)
        Me.InterfaseGenericSQLLayoutControl.Controls.Add(Me.ImportProcessComboBoxEdit)
        Me.InterfaseGenericSQLLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InterfaseGenericSQLLayoutControl.Location = New System.Drawing.Point(0, 241)
        Me.InterfaseGenericSQLLayoutControl.Name = "InterfaseGenericSQLLayoutControl"
        Me.InterfaseGenericSQLLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.InterfaseGenericSQLLayoutControl.Root = Me.LayoutControlGroup3
        Me.InterfaseGenericSQLLayoutControl.Size = New System.Drawing.Size(771, 164)
        Me.InterfaseGenericSQLLayoutControl.TabIndex = 1
        Me.InterfaseGenericSQLLayoutControl.Text = "LayoutControl1"
        '
        'FeedBackProcessSimpleButton1
        '
        Me.FeedBackProcessSimpleButton1.Enabled = False
        Me.FeedBackProcessSimpleButton1.Location = New System.Drawing.Point(644, 69)
        Me.FeedBackProcessSimpleButton1.Name = "FeedBackProcessSimpleButton1"
        Me.FeedBackProcessSimpleButton1.Size = New System.Drawing.Size(103, 22)
        Me.FeedBackProcessSimpleButton1.StyleController = Me.InterfaseGenericSQLLayoutControl
        Me.FeedBackProcessSimpleButton1.TabIndex = 23
        Me.FeedBackProcessSimpleButton1.Text = "Configuracion..."
        '
        'FeedBackProcessComboBoxEdit
        '
        Me.FeedBackProcessComboBoxEdit.Location = New System.Drawing.Point(172, 67)
        Me.FeedBackProcessComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.FeedBackProcessComboBoxEdit.Name = "FeedBackProcessComboBoxEdit"
        Me.FeedBackProcessComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FeedBackProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.FeedBackProcessComboBoxEdit.Size = New System.Drawing.Size(468, 20)
        Me.FeedBackProcessComboBoxEdit.StyleController = Me.InterfaseGenericSQLLayoutControl
        Me.FeedBackProcessComboBoxEdit.TabIndex = 22
        '
        'ImportProcessConfigSimpleButton
        '
        Me.ImportProcessConfigSimpleButton.Location = New System.Drawing.Point(644, 43)
        Me.ImportProcessConfigSimpleButton.Name = "ImportProcessConfigSimpleButton"
        Me.ImportProcessConfigSimpleButton.Size = New System.Drawing.Size(103, 22)
        Me.ImportProcessConfigSimpleButton.StyleController = Me.InterfaseGenericSQLLayoutControl
        Me.ImportProcessConfigSimpleButton.TabIndex = 21
        Me.ImportProcessConfigSimpleButton.Text = "Configuracion..."
        '
        'ImportProcessComboBoxEdit
        '
        Me.ImportProcessComboBoxEdit.Location = New System.Drawing.Point(172, 43)
        Me.ImportProcessComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.ImportProcessComboBoxEdit.Name = "ImportProcessComboBoxEdit"
        Me.ImportProcessComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ImportProcessComboBoxEdit.Size = New System.Drawing.Size(468, 20)
        Me.ImportProcessComboBoxEdit.StyleController = Me.InterfaseGenericSQLLayoutControl
        ToolTipTitleItem31.Text = "Proceso de Importación"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Seleccione el proceso de importación que utilizará para inicializar las remisione" &
    "s que utiizará esta interfaz. Existen algunos procesos de importación ya preprog" &
    "ramados."
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "Servicios Ejemplo"
        SuperToolTip16.Items.Add(ToolTipTitleItem31)
        SuperToolTip16.Items.Add(ToolTipItem16)
        SuperToolTip16.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip16.Items.Add(ToolTipTitleItem32)
        Me.ImportProcessComboBoxEdit.SuperTip = SuperToolTip16
        Me.ImportProcessComboBoxEdit.TabIndex = 20
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "LayoutControlGroup3"
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.AdditionalConfigurationsLayoutControlGroup})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(771, 164)
        Me.LayoutControlGroup3.Text = "LayoutControlGroup3"
        Me.LayoutControlGroup3.TextVisible = False
        '
        'AdditionalConfigurationsLayoutControlGroup
        '
        Me.AdditionalConfigurationsLayoutControlGroup.CustomizationFormText = "Configuraciones Adicionales"
        Me.AdditionalConfigurationsLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportProcessButtonLayoutControlItem, Me.ImportProcessLayoutControlItem, Me.FeedBackProcessLayoutControlItem, Me.LayoutControlItem5})
        Me.AdditionalConfigurationsLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.AdditionalConfigurationsLayoutControlGroup.Name = "AdditionalConfigurationsLayoutControlGroup"
        Me.AdditionalConfigurationsLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.AdditionalConfigurationsLayoutControlGroup.Size = New System.Drawing.Size(751, 144)
        Me.AdditionalConfigurationsLayoutControlGroup.Text = "Configuraciones Adicionales"
        '
        'ImportProcessButtonLayoutControlItem
        '
        Me.ImportProcessButtonLayoutControlItem.Control = Me.ImportProcessConfigSimpleButton
        Me.ImportProcessButtonLayoutControlItem.CustomizationFormText = "LayoutControlItem5"
        Me.ImportProcessButtonLayoutControlItem.Location = New System.Drawing.Point(620, 0)
        Me.ImportProcessButtonLayoutControlItem.Name = "ImportProcessButtonLayoutControlItem"
        Me.ImportProcessButtonLayoutControlItem.Size = New System.Drawing.Size(107, 26)
        Me.ImportProcessButtonLayoutControlItem.Text = "ImportProcessButtonLayoutControlItem"
        Me.ImportProcessButtonLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ImportProcessButtonLayoutControlItem.TextToControlDistance = 0
        Me.ImportProcessButtonLayoutControlItem.TextVisible = False
        '
        'ImportProcessLayoutControlItem
        '
        Me.ImportProcessLayoutControlItem.Control = Me.ImportProcessComboBoxEdit
        Me.ImportProcessLayoutControlItem.CustomizationFormText = "Proceso de Importación:"
        Me.ImportProcessLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportProcessLayoutControlItem.Name = "ImportProcessLayoutControlItem"
        Me.ImportProcessLayoutControlItem.Size = New System.Drawing.Size(620, 24)
        Me.ImportProcessLayoutControlItem.Text = "Proceso de Importación:"
        Me.ImportProcessLayoutControlItem.TextSize = New System.Drawing.Size(146, 13)
        '
        'FeedBackProcessLayoutControlItem
        '
        Me.FeedBackProcessLayoutControlItem.Control = Me.FeedBackProcessComboBoxEdit
        Me.FeedBackProcessLayoutControlItem.CustomizationFormText = "Proceso de Retroalimentacion:"
        Me.FeedBackProcessLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.FeedBackProcessLayoutControlItem.Name = "FeedBackProcessLayoutControlItem"
        Me.FeedBackProcessLayoutControlItem.Size = New System.Drawing.Size(620, 77)
        Me.FeedBackProcessLayoutControlItem.Text = "Proceso de Retroalimentacion:"
        Me.FeedBackProcessLayoutControlItem.TextSize = New System.Drawing.Size(146, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.FeedBackProcessSimpleButton1
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(620, 26)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(107, 75)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'InterfaseCtrL_SQLDatabaseConnectionXtraUserControl
        '
        INTEgCTRL_SQLDatabaseConnectionInfo.Database = ""
        INTEgCTRL_SQLDatabaseConnectionInfo.DatabaseType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.SQLServer
        INTEgCTRL_SQLDatabaseConnectionInfo.Id = 0
        INTEgCTRL_SQLDatabaseConnectionInfo.Password = ""
        INTEgCTRL_SQLDatabaseConnectionInfo.ProgramName = ""
        INTEgCTRL_SQLDatabaseConnectionInfo.ProgramSectionName = ""
        INTEgCTRL_SQLDatabaseConnectionInfo.Server = ""
        INTEgCTRL_SQLDatabaseConnectionInfo.UserName = ""
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ConnectionInfo = INTEgCTRL_SQLDatabaseConnectionInfo
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Cursor = System.Windows.Forms.Cursors.Default
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Location = New System.Drawing.Point(0, 70)
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Name = "InterfaseCtrL_SQLDatabaseConnectionXtraUserControl"
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.ShowGeneralInfoGroup = False
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.Size = New System.Drawing.Size(771, 171)
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.StatusBar = Me.StatusMinetraXtraStatusBar
        Me.InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.TabIndex = 23
        '
        'GenericSQLPanelControl
        '
        Me.GenericSQLPanelControl.Controls.Add(Me.CreateDatabaseSimpleButton)
        Me.GenericSQLPanelControl.Controls.Add(Me.InstructionsLabelControl)
        Me.GenericSQLPanelControl.Controls.Add(Me.ValidateDatabaseSimpleButton)
        Me.GenericSQLPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.GenericSQLPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.GenericSQLPanelControl.Name = "GenericSQLPanelControl"
        Me.GenericSQLPanelControl.Size = New System.Drawing.Size(771, 70)
        Me.GenericSQLPanelControl.TabIndex = 22
        '
        'CreateDatabaseSimpleButton
        '
        Me.CreateDatabaseSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateDatabaseSimpleButton.Location = New System.Drawing.Point(684, 38)
        Me.CreateDatabaseSimpleButton.Name = "CreateDatabaseSimpleButton"
        Me.CreateDatabaseSimpleButton.Size = New System.Drawing.Size(75, 23)
        ToolTipTitleItem33.Text = "Crear BD"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Crear la base de datos para comunicacion con la interfaz de Facturak. Es necesari" &
    "o que el usuario seleccionado tenga los permisos necesarios para crear la base d" &
    "e datos."
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = "Servicios Ejemplo"
        SuperToolTip17.Items.Add(ToolTipTitleItem33)
        SuperToolTip17.Items.Add(ToolTipItem17)
        SuperToolTip17.Items.Add(ToolTipSeparatorItem14)
        SuperToolTip17.Items.Add(ToolTipTitleItem34)
        Me.CreateDatabaseSimpleButton.SuperTip = SuperToolTip17
        Me.CreateDatabaseSimpleButton.TabIndex = 2
        Me.CreateDatabaseSimpleButton.Text = "Crear BD"
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(10, 9)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(668, 39)
        Me.InstructionsLabelControl.TabIndex = 1
        Me.InstructionsLabelControl.Text = componentResourceManager.GetString("InstructionsLabelControl.Text")
        '
        'ValidateDatabaseSimpleButton
        '
        Me.ValidateDatabaseSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValidateDatabaseSimpleButton.Location = New System.Drawing.Point(684, 9)
        Me.ValidateDatabaseSimpleButton.Name = "ValidateDatabaseSimpleButton"
        Me.ValidateDatabaseSimpleButton.Size = New System.Drawing.Size(75, 23)
        ToolTipTitleItem35.Text = "Validar"
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = "Valida si es posible realizar la conexion con la base de datos especificada."
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = "Servicios Ejemplo"
        SuperToolTip18.Items.Add(ToolTipTitleItem35)
        SuperToolTip18.Items.Add(ToolTipItem18)
        SuperToolTip18.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip18.Items.Add(ToolTipTitleItem36)
        Me.ValidateDatabaseSimpleButton.SuperTip = SuperToolTip18
        Me.ValidateDatabaseSimpleButton.TabIndex = 0
        Me.ValidateDatabaseSimpleButton.Text = "Validar"
        '
        'xFEC640010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GeneralXtraTabControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC640010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GeneralXtraTabControl, 0)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralXtraTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralXtraTabControl.ResumeLayout(False)
        Me.GeneralXtraTabPage.ResumeLayout(False)
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralLayoutControl.ResumeLayout(False)
        CType(Me.AutoSaveClientsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TempDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutomaticSendToPrinterNotaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutomaticSendToPrinterFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutomaticSendToMailFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberOfCopiesNotasSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrinterNameNotasTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberOfCopiesFacturaSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrinterNameFacturaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultMailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InterfaseTypeComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SucursalPrefixTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SucursalPrefixLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InterfaseTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultMailLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrinterNameFacturaLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrinterNameNotasLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberOfCopiesFacturaLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberOfCopiesNotasLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TempDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GenericSQLXtraTabPage.ResumeLayout(False)
        CType(Me.InterfaseGenericSQLLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InterfaseGenericSQLLayoutControl.ResumeLayout(False)
        CType(Me.FeedBackProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdditionalConfigurationsLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessButtonLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FeedBackProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GenericSQLPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GenericSQLPanelControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
