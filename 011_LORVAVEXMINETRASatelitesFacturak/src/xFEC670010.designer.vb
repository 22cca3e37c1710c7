<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC670010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC670010))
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
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem12 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemAyuda = New DevExpress.XtraBars.BarLargeButtonItem()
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
        Me.BarLargeButtonItem2 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GeneralXtraTabControl = New DevExpress.XtraTab.XtraTabControl()
        Me.GeneralXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.IdIntegradorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RegimenFiscalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SpinEditNoDecimalesCFD = New DevExpress.XtraEditors.SpinEdit()
        Me.CheckEditWebService = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportInputDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImportProcessComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SimpleButtonConfig = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportCFDIdentityCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AllowImportUnauthorizedCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OldDaysAllowedForImportSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.ImportedDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EnProduccionCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.PSECFDIComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CFDVersionComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ModoAgenciaAutoCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.FhaCFDsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.GeneralLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.CFDVersionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportProcessLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemNoDecimales = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RegimenFiscalLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CFDILayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.PSECFDILayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.IdIntegradorLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportCFDXMLLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportInputDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportedDirectoryLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OldDaysAllowedForImportLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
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
        CType(Me.IdIntegradorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEditNoDecimalesCFD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditWebService.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ModoAgenciaAutoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FhaCFDsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemNoDecimales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDILayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSECFDILayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdIntegradorLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportCFDXMLLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDaysAllowedForImportLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Location = New System.Drawing.Point(0, 570)
        Me.StatusMinetraXtraStatusBar.Size = New System.Drawing.Size(787, 27)
        Me.StatusMinetraXtraStatusBar.Version = "9.0.30729.1"
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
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
        Me.LargeImageCollection.Images.SetKeyName(16, "Help.png")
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
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.SaveBarLargeButtonItem, Me.BarLargeButtonItem2, Me.BarLargeButtonItemAyuda})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TitleBar
        Me.GeneralBarManager.MaxItemId = 29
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
        Me.FormTitleBarStaticItem.Caption = "CONFIGURACION GENERAL DE FACTURAK"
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
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SaveBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemAyuda), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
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
        ToolTipTitleItem2.Text = "Ridgeway Labs"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'BarLargeButtonItemAyuda
        '
        Me.BarLargeButtonItemAyuda.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemAyuda.Caption = "Ayuda"
        Me.BarLargeButtonItemAyuda.Id = 28
        Me.BarLargeButtonItemAyuda.LargeImageIndex = 16
        Me.BarLargeButtonItemAyuda.Name = "BarLargeButtonItemAyuda"
        Me.BarLargeButtonItemAyuda.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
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
        ToolTipTitleItem4.Text = "Ridgeway Labs"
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
        Me.barDockControlTop.Size = New System.Drawing.Size(787, 91)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 597)
        Me.barDockControlBottom.Size = New System.Drawing.Size(787, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 91)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 506)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(787, 91)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 506)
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
        'BarLargeButtonItem2
        '
        Me.BarLargeButtonItem2.Caption = "Ayuda"
        Me.BarLargeButtonItem2.Id = 27
        Me.BarLargeButtonItem2.Name = "BarLargeButtonItem2"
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
        Me.GeneralXtraTabControl.Location = New System.Drawing.Point(0, 91)
        Me.GeneralXtraTabControl.Name = "GeneralXtraTabControl"
        Me.GeneralXtraTabControl.SelectedTabPage = Me.GeneralXtraTabPage
        Me.GeneralXtraTabControl.Size = New System.Drawing.Size(787, 479)
        Me.GeneralXtraTabControl.TabIndex = 6
        Me.GeneralXtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.GeneralXtraTabPage})
        '
        'GeneralXtraTabPage
        '
        Me.GeneralXtraTabPage.Controls.Add(Me.GeneralLayoutControl)
        Me.GeneralXtraTabPage.Name = "GeneralXtraTabPage"
        Me.GeneralXtraTabPage.Size = New System.Drawing.Size(781, 451)
        Me.GeneralXtraTabPage.Text = "Datos Generales"
        Me.GeneralXtraTabPage.Tooltip = "Configure los datos generales de la interfaz"
        '
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.IdIntegradorTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.RegimenFiscalTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SpinEditNoDecimalesCFD)
        Me.GeneralLayoutControl.Controls.Add(Me.CheckEditWebService)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportInputDirectoryButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportProcessComboBoxEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SimpleButtonConfig)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportCFDIdentityCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AllowImportUnauthorizedCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.OldDaysAllowedForImportSpinEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportedDirectoryButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.PasswordTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.UserNameTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.EnProduccionCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.PSECFDIComboBoxEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.CFDVersionComboBoxEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ModoAgenciaAutoCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.FhaCFDsCheckEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(781, 451)
        Me.GeneralLayoutControl.TabIndex = 0
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'IdIntegradorTextEdit
        '
        Me.IdIntegradorTextEdit.Location = New System.Drawing.Point(257, 255)
        Me.IdIntegradorTextEdit.MenuManager = Me.GeneralBarManager
        Me.IdIntegradorTextEdit.Name = "IdIntegradorTextEdit"
        Me.IdIntegradorTextEdit.Size = New System.Drawing.Size(500, 20)
        Me.IdIntegradorTextEdit.StyleController = Me.GeneralLayoutControl
        Me.IdIntegradorTextEdit.TabIndex = 31
        '
        'RegimenFiscalTextEdit
        '
        Me.RegimenFiscalTextEdit.Location = New System.Drawing.Point(257, 140)
        Me.RegimenFiscalTextEdit.MenuManager = Me.GeneralBarManager
        Me.RegimenFiscalTextEdit.Name = "RegimenFiscalTextEdit"
        Me.RegimenFiscalTextEdit.Size = New System.Drawing.Size(500, 20)
        Me.RegimenFiscalTextEdit.StyleController = Me.GeneralLayoutControl
        Me.RegimenFiscalTextEdit.TabIndex = 30
        '
        'SpinEditNoDecimalesCFD
        '
        Me.SpinEditNoDecimalesCFD.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Location = New System.Drawing.Point(635, 116)
        Me.SpinEditNoDecimalesCFD.MenuManager = Me.GeneralBarManager
        Me.SpinEditNoDecimalesCFD.Name = "SpinEditNoDecimalesCFD"
        Me.SpinEditNoDecimalesCFD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEditNoDecimalesCFD.Properties.Mask.EditMask = "n0"
        Me.SpinEditNoDecimalesCFD.Properties.MaxLength = 1
        Me.SpinEditNoDecimalesCFD.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditNoDecimalesCFD.Properties.ValidateOnEnterKey = True
        Me.SpinEditNoDecimalesCFD.Size = New System.Drawing.Size(122, 20)
        Me.SpinEditNoDecimalesCFD.StyleController = Me.GeneralLayoutControl
        Me.SpinEditNoDecimalesCFD.TabIndex = 29
        '
        'CheckEditWebService
        '
        Me.CheckEditWebService.Location = New System.Drawing.Point(445, 93)
        Me.CheckEditWebService.MenuManager = Me.GeneralBarManager
        Me.CheckEditWebService.Name = "CheckEditWebService"
        Me.CheckEditWebService.Properties.Caption = "Validar Sellos Digitales y Folios por WebService"
        Me.CheckEditWebService.Size = New System.Drawing.Size(312, 19)
        Me.CheckEditWebService.StyleController = Me.GeneralLayoutControl
        Me.CheckEditWebService.TabIndex = 28
        '
        'ImportInputDirectoryButtonEdit
        '
        Me.ImportInputDirectoryButtonEdit.Location = New System.Drawing.Point(257, 322)
        Me.ImportInputDirectoryButtonEdit.MenuManager = Me.GeneralBarManager
        Me.ImportInputDirectoryButtonEdit.Name = "ImportInputDirectoryButtonEdit"
        Me.ImportInputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportInputDirectoryButtonEdit.Size = New System.Drawing.Size(500, 20)
        Me.ImportInputDirectoryButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem5.Text = "Directorio Entrada Facturas a Importar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica el directorio de entrada que se utilizaraa como default para la importacio" & _
            "n de facturas."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Ridgeway Labs"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ImportInputDirectoryButtonEdit.SuperTip = SuperToolTip3
        Me.ImportInputDirectoryButtonEdit.TabIndex = 27
        '
        'ImportProcessComboBoxEdit
        '
        Me.ImportProcessComboBoxEdit.Location = New System.Drawing.Point(257, 67)
        Me.ImportProcessComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.ImportProcessComboBoxEdit.Name = "ImportProcessComboBoxEdit"
        Me.ImportProcessComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ImportProcessComboBoxEdit.Size = New System.Drawing.Size(400, 20)
        Me.ImportProcessComboBoxEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem7.Text = "Proceso de importación de prefacturas."
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Con esta opción usted elige cual de los procesos de importación estándar desea im" & _
            "portar las prefacturas. Esto le facilitaría el proceso de captura de la informac" & _
            "ión."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Ridgeway Labs"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.ImportProcessComboBoxEdit.SuperTip = SuperToolTip4
        Me.ImportProcessComboBoxEdit.TabIndex = 26
        '
        'SimpleButtonConfig
        '
        Me.SimpleButtonConfig.Location = New System.Drawing.Point(661, 67)
        Me.SimpleButtonConfig.Name = "SimpleButtonConfig"
        Me.SimpleButtonConfig.Size = New System.Drawing.Size(94, 22)
        Me.SimpleButtonConfig.StyleController = Me.GeneralLayoutControl
        Me.SimpleButtonConfig.TabIndex = 27
        Me.SimpleButtonConfig.Text = "Configuración"
        '
        'ImportCFDIdentityCheckEdit
        '
        Me.ImportCFDIdentityCheckEdit.Location = New System.Drawing.Point(397, 394)
        Me.ImportCFDIdentityCheckEdit.MenuManager = Me.GeneralBarManager
        Me.ImportCFDIdentityCheckEdit.Name = "ImportCFDIdentityCheckEdit"
        Me.ImportCFDIdentityCheckEdit.Properties.Caption = "Importar el proveedor/cliente del documento importado"
        Me.ImportCFDIdentityCheckEdit.Size = New System.Drawing.Size(360, 19)
        Me.ImportCFDIdentityCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem9.Text = "Importar el proveedor/cliente del documento importado"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Indica si se permite importar el proveedor o cliente al cual pertenece el documen" & _
            "to que recien se haya importado."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Ridgeway Labs"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.ImportCFDIdentityCheckEdit.SuperTip = SuperToolTip5
        Me.ImportCFDIdentityCheckEdit.TabIndex = 25
        '
        'AllowImportUnauthorizedCheckEdit
        '
        Me.AllowImportUnauthorizedCheckEdit.Location = New System.Drawing.Point(24, 394)
        Me.AllowImportUnauthorizedCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AllowImportUnauthorizedCheckEdit.Name = "AllowImportUnauthorizedCheckEdit"
        Me.AllowImportUnauthorizedCheckEdit.Properties.Caption = "Permitir importar documentos de proveedores/clientes no registrados"
        Me.AllowImportUnauthorizedCheckEdit.Size = New System.Drawing.Size(369, 19)
        Me.AllowImportUnauthorizedCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem11.Text = "Permitir importar documentos de proveedores/clientes no registrados"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Indica si es posible importar documentos de proveedores o clientes que no se encu" & _
            "entran registrados en los catálogos."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Ridgeway Labs"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.AllowImportUnauthorizedCheckEdit.SuperTip = SuperToolTip6
        Me.AllowImportUnauthorizedCheckEdit.TabIndex = 24
        '
        'OldDaysAllowedForImportSpinEdit
        '
        Me.OldDaysAllowedForImportSpinEdit.EditValue = New Decimal(New Integer() {30, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Location = New System.Drawing.Point(257, 370)
        Me.OldDaysAllowedForImportSpinEdit.MenuManager = Me.GeneralBarManager
        Me.OldDaysAllowedForImportSpinEdit.Name = "OldDaysAllowedForImportSpinEdit"
        Me.OldDaysAllowedForImportSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OldDaysAllowedForImportSpinEdit.Properties.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Properties.IsFloatValue = False
        Me.OldDaysAllowedForImportSpinEdit.Properties.Mask.EditMask = "N00"
        Me.OldDaysAllowedForImportSpinEdit.Size = New System.Drawing.Size(500, 20)
        Me.OldDaysAllowedForImportSpinEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem13.Text = "Dias de antigüedad permitidos para importación."
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = resources.GetString("ToolTipItem7.Text")
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Ridgeway Labs"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.OldDaysAllowedForImportSpinEdit.SuperTip = SuperToolTip7
        Me.OldDaysAllowedForImportSpinEdit.TabIndex = 23
        '
        'ImportedDirectoryButtonEdit
        '
        Me.ImportedDirectoryButtonEdit.Location = New System.Drawing.Point(257, 346)
        Me.ImportedDirectoryButtonEdit.MenuManager = Me.GeneralBarManager
        Me.ImportedDirectoryButtonEdit.Name = "ImportedDirectoryButtonEdit"
        Me.ImportedDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportedDirectoryButtonEdit.Size = New System.Drawing.Size(500, 20)
        Me.ImportedDirectoryButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem15.Text = "Directorio de Facturas importadas"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Una vez que el proceso de importación de facturas termina. Mueve los archivos a e" & _
            "ste directorio separando las facturas que pudieron ser importadas y las que no."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Ridgeway Labs"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.ImportedDirectoryButtonEdit.SuperTip = SuperToolTip8
        Me.ImportedDirectoryButtonEdit.TabIndex = 22
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(558, 231)
        Me.PasswordTextEdit.MenuManager = Me.GeneralBarManager
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextEdit.Size = New System.Drawing.Size(199, 20)
        Me.PasswordTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem17.Text = "Password"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Indica el password con el cual se conectará al webservice publicado por el PSECFD" & _
            "I."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Ridgeway Labs"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.PasswordTextEdit.SuperTip = SuperToolTip9
        Me.PasswordTextEdit.TabIndex = 21
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(257, 231)
        Me.UserNameTextEdit.MenuManager = Me.GeneralBarManager
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Size = New System.Drawing.Size(64, 20)
        Me.UserNameTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem19.Text = "Usuario"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Indica el usuario con el cual se conectará al Webservice publicado por el PSECFDI" & _
            "."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Ridgeway Labs"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.UserNameTextEdit.SuperTip = SuperToolTip10
        Me.UserNameTextEdit.TabIndex = 20
        '
        'EnProduccionCheckEdit
        '
        Me.EnProduccionCheckEdit.Location = New System.Drawing.Point(325, 207)
        Me.EnProduccionCheckEdit.MenuManager = Me.GeneralBarManager
        Me.EnProduccionCheckEdit.Name = "EnProduccionCheckEdit"
        Me.EnProduccionCheckEdit.Properties.Caption = "En Producción:"
        Me.EnProduccionCheckEdit.Size = New System.Drawing.Size(432, 19)
        Me.EnProduccionCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem21.Text = "En Producción"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Indica si los CFDs generados por el programa deben ser generados en producción y " & _
            "enviados al SAT."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Ridgeway Labs"
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.EnProduccionCheckEdit.SuperTip = SuperToolTip11
        Me.EnProduccionCheckEdit.TabIndex = 19
        '
        'PSECFDIComboBoxEdit
        '
        Me.PSECFDIComboBoxEdit.Location = New System.Drawing.Point(257, 207)
        Me.PSECFDIComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.PSECFDIComboBoxEdit.Name = "PSECFDIComboBoxEdit"
        Me.PSECFDIComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.PSECFDIComboBoxEdit.Size = New System.Drawing.Size(64, 20)
        Me.PSECFDIComboBoxEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem23.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Internet" & _
            ""
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se solic" & _
            "itará el Timbre Fiscal."
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "Ridgeway Labs"
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.PSECFDIComboBoxEdit.SuperTip = SuperToolTip12
        Me.PSECFDIComboBoxEdit.TabIndex = 18
        '
        'CFDVersionComboBoxEdit
        '
        Me.CFDVersionComboBoxEdit.Location = New System.Drawing.Point(257, 43)
        Me.CFDVersionComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.CFDVersionComboBoxEdit.Name = "CFDVersionComboBoxEdit"
        Me.CFDVersionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CFDVersionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CFDVersionComboBoxEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CFDVersionComboBoxEdit.Size = New System.Drawing.Size(500, 20)
        Me.CFDVersionComboBoxEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem25.Text = "Version CFD"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = resources.GetString("ToolTipItem13.Text")
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "Ridgeway Labs"
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.CFDVersionComboBoxEdit.SuperTip = SuperToolTip13
        Me.CFDVersionComboBoxEdit.TabIndex = 17
        '
        'ModoAgenciaAutoCheckEdit
        '
        Me.ModoAgenciaAutoCheckEdit.Location = New System.Drawing.Point(24, 116)
        Me.ModoAgenciaAutoCheckEdit.MenuManager = Me.GeneralBarManager
        Me.ModoAgenciaAutoCheckEdit.Name = "ModoAgenciaAutoCheckEdit"
        Me.ModoAgenciaAutoCheckEdit.Properties.Caption = "Activar Validaciones ""Modo Agencia Automotriz"""
        Me.ModoAgenciaAutoCheckEdit.Size = New System.Drawing.Size(374, 19)
        Me.ModoAgenciaAutoCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem27.Text = "Envío Email Automático"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = resources.GetString("ToolTipItem14.Text")
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "Ridgeway Labs"
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.ModoAgenciaAutoCheckEdit.SuperTip = SuperToolTip14
        Me.ModoAgenciaAutoCheckEdit.TabIndex = 16
        '
        'FhaCFDsCheckEdit
        '
        Me.FhaCFDsCheckEdit.Location = New System.Drawing.Point(24, 93)
        Me.FhaCFDsCheckEdit.MenuManager = Me.GeneralBarManager
        Me.FhaCFDsCheckEdit.Name = "FhaCFDsCheckEdit"
        Me.FhaCFDsCheckEdit.Properties.Caption = "Mostrar y permitir elegir Fecha de Facturacion al Emitir CFD"
        Me.FhaCFDsCheckEdit.Size = New System.Drawing.Size(417, 19)
        Me.FhaCFDsCheckEdit.StyleController = Me.GeneralLayoutControl
        Me.FhaCFDsCheckEdit.TabIndex = 15
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.GeneralLayoutControlGroup, Me.CFDILayoutControlGroup, Me.ImportCFDXMLLayoutControlGroup})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(781, 451)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'GeneralLayoutControlGroup
        '
        Me.GeneralLayoutControlGroup.CustomizationFormText = "General"
        Me.GeneralLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.CFDVersionLayoutControlItem, Me.ImportProcessLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.SimpleSeparator1, Me.LayoutControlItem7, Me.LayoutControlItem8, Me.LayoutControlItemNoDecimales, Me.RegimenFiscalLayoutControlItem})
        Me.GeneralLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControlGroup.Name = "GeneralLayoutControlGroup"
        Me.GeneralLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.GeneralLayoutControlGroup.Size = New System.Drawing.Size(761, 164)
        Me.GeneralLayoutControlGroup.Text = "General"
        '
        'CFDVersionLayoutControlItem
        '
        Me.CFDVersionLayoutControlItem.Control = Me.CFDVersionComboBoxEdit
        Me.CFDVersionLayoutControlItem.CustomizationFormText = "Version CFD:"
        Me.CFDVersionLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.CFDVersionLayoutControlItem.Name = "CFDVersionLayoutControlItem"
        Me.CFDVersionLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.CFDVersionLayoutControlItem.Text = "Version CFD:"
        Me.CFDVersionLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'ImportProcessLayoutControlItem
        '
        Me.ImportProcessLayoutControlItem.Control = Me.ImportProcessComboBoxEdit
        Me.ImportProcessLayoutControlItem.CustomizationFormText = "Proceso de Importación de Prafacturas :"
        Me.ImportProcessLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ImportProcessLayoutControlItem.Name = "ImportProcessLayoutControlItem"
        Me.ImportProcessLayoutControlItem.Size = New System.Drawing.Size(637, 26)
        Me.ImportProcessLayoutControlItem.Text = "Proceso de Importación de Prefacturas :"
        Me.ImportProcessLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.FhaCFDsCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 50)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(421, 23)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        Me.LayoutControlItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ModoAgenciaAutoCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 73)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(378, 24)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(735, 24)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(2, 26)
        Me.SimpleSeparator1.Text = "SimpleSeparator1"
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SimpleButtonConfig
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(637, 24)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(98, 26)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.CheckEditWebService
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(421, 50)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(316, 23)
        Me.LayoutControlItem8.Text = "LayoutControlItem8"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextToControlDistance = 0
        Me.LayoutControlItem8.TextVisible = False
        '
        'LayoutControlItemNoDecimales
        '
        Me.LayoutControlItemNoDecimales.Control = Me.SpinEditNoDecimalesCFD
        Me.LayoutControlItemNoDecimales.CustomizationFormText = "No. de decimales para CFD"
        Me.LayoutControlItemNoDecimales.Location = New System.Drawing.Point(378, 73)
        Me.LayoutControlItemNoDecimales.Name = "LayoutControlItemNoDecimales"
        Me.LayoutControlItemNoDecimales.Size = New System.Drawing.Size(359, 24)
        Me.LayoutControlItemNoDecimales.Text = "No. de decimales para CFD (Min. 2 Max. 6)"
        Me.LayoutControlItemNoDecimales.TextSize = New System.Drawing.Size(231, 13)
        '
        'RegimenFiscalLayoutControlItem
        '
        Me.RegimenFiscalLayoutControlItem.Control = Me.RegimenFiscalTextEdit
        Me.RegimenFiscalLayoutControlItem.CustomizationFormText = "Régimen Fiscal (Aplica a partir del 2012)"
        Me.RegimenFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 97)
        Me.RegimenFiscalLayoutControlItem.Name = "RegimenFiscalLayoutControlItem"
        Me.RegimenFiscalLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.RegimenFiscalLayoutControlItem.Text = "Régimen Fiscal (Aplica a partir del 2012)"
        Me.RegimenFiscalLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        Me.RegimenFiscalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'CFDILayoutControlGroup
        '
        Me.CFDILayoutControlGroup.CustomizationFormText = "CFDI"
        Me.CFDILayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.PSECFDILayoutControlItem, Me.UserNameLayoutControlItem, Me.PasswordLayoutControlItem, Me.LayoutControlItem3, Me.IdIntegradorLayoutControlItem})
        Me.CFDILayoutControlGroup.Location = New System.Drawing.Point(0, 164)
        Me.CFDILayoutControlGroup.Name = "CFDILayoutControlGroup"
        Me.CFDILayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.CFDILayoutControlGroup.Size = New System.Drawing.Size(761, 115)
        Me.CFDILayoutControlGroup.Text = "CFDI"
        '
        'PSECFDILayoutControlItem
        '
        Me.PSECFDILayoutControlItem.Control = Me.PSECFDIComboBoxEdit
        Me.PSECFDILayoutControlItem.CustomizationFormText = "PSECFDI:"
        Me.PSECFDILayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.PSECFDILayoutControlItem.MinSize = New System.Drawing.Size(287, 24)
        Me.PSECFDILayoutControlItem.Name = "PSECFDILayoutControlItem"
        Me.PSECFDILayoutControlItem.Size = New System.Drawing.Size(301, 24)
        Me.PSECFDILayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.PSECFDILayoutControlItem.Text = "PSECFDI:"
        Me.PSECFDILayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'UserNameLayoutControlItem
        '
        Me.UserNameLayoutControlItem.Control = Me.UserNameTextEdit
        Me.UserNameLayoutControlItem.CustomizationFormText = "Usuario:"
        Me.UserNameLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.UserNameLayoutControlItem.Name = "UserNameLayoutControlItem"
        Me.UserNameLayoutControlItem.Size = New System.Drawing.Size(301, 24)
        Me.UserNameLayoutControlItem.Text = "Usuario:"
        Me.UserNameLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        Me.UserNameLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'PasswordLayoutControlItem
        '
        Me.PasswordLayoutControlItem.Control = Me.PasswordTextEdit
        Me.PasswordLayoutControlItem.CustomizationFormText = "PasswrodLayoutControlItem"
        Me.PasswordLayoutControlItem.Location = New System.Drawing.Point(301, 24)
        Me.PasswordLayoutControlItem.Name = "PasswordLayoutControlItem"
        Me.PasswordLayoutControlItem.Size = New System.Drawing.Size(436, 24)
        Me.PasswordLayoutControlItem.Text = "Password:"
        Me.PasswordLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        Me.PasswordLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.EnProduccionCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(301, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(436, 24)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'IdIntegradorLayoutControlItem
        '
        Me.IdIntegradorLayoutControlItem.Control = Me.IdIntegradorTextEdit
        Me.IdIntegradorLayoutControlItem.CustomizationFormText = "IdIntegrador"
        Me.IdIntegradorLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.IdIntegradorLayoutControlItem.Name = "IdIntegradorLayoutControlItem"
        Me.IdIntegradorLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.IdIntegradorLayoutControlItem.Text = "IdIntegrador"
        Me.IdIntegradorLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        Me.IdIntegradorLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'ImportCFDXMLLayoutControlGroup
        '
        Me.ImportCFDXMLLayoutControlGroup.CustomizationFormText = "Importacion de XML"
        Me.ImportCFDXMLLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportInputDirectoryLayoutControlItem, Me.ImportedDirectoryLayoutControlItem, Me.OldDaysAllowedForImportLayoutControlItem, Me.LayoutControlItem4, Me.LayoutControlItem5})
        Me.ImportCFDXMLLayoutControlGroup.Location = New System.Drawing.Point(0, 279)
        Me.ImportCFDXMLLayoutControlGroup.Name = "ImportCFDXMLLayoutControlGroup"
        Me.ImportCFDXMLLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.ImportCFDXMLLayoutControlGroup.Size = New System.Drawing.Size(761, 152)
        Me.ImportCFDXMLLayoutControlGroup.Text = "Importacion de XML"
        '
        'ImportInputDirectoryLayoutControlItem
        '
        Me.ImportInputDirectoryLayoutControlItem.Control = Me.ImportInputDirectoryButtonEdit
        Me.ImportInputDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Entrada Facturas a Importar:"
        Me.ImportInputDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportInputDirectoryLayoutControlItem.Name = "ImportInputDirectoryLayoutControlItem"
        Me.ImportInputDirectoryLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.ImportInputDirectoryLayoutControlItem.Text = "Directorio de Entrada Facturas a Importar:"
        Me.ImportInputDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'ImportedDirectoryLayoutControlItem
        '
        Me.ImportedDirectoryLayoutControlItem.Control = Me.ImportedDirectoryButtonEdit
        Me.ImportedDirectoryLayoutControlItem.CustomizationFormText = "Directorio de Facturas Importadas:"
        Me.ImportedDirectoryLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ImportedDirectoryLayoutControlItem.Name = "ImportedDirectoryLayoutControlItem"
        Me.ImportedDirectoryLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.ImportedDirectoryLayoutControlItem.Text = "Directorio de Facturas Importadas:"
        Me.ImportedDirectoryLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'OldDaysAllowedForImportLayoutControlItem
        '
        Me.OldDaysAllowedForImportLayoutControlItem.Control = Me.OldDaysAllowedForImportSpinEdit
        Me.OldDaysAllowedForImportLayoutControlItem.CustomizationFormText = "Dias de antigüedad permitidos para importación:"
        Me.OldDaysAllowedForImportLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.OldDaysAllowedForImportLayoutControlItem.Name = "OldDaysAllowedForImportLayoutControlItem"
        Me.OldDaysAllowedForImportLayoutControlItem.Size = New System.Drawing.Size(737, 24)
        Me.OldDaysAllowedForImportLayoutControlItem.Text = "Dias de antigüedad permitidos para importación:"
        Me.OldDaysAllowedForImportLayoutControlItem.TextSize = New System.Drawing.Size(231, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.AllowImportUnauthorizedCheckEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(373, 37)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.ImportCFDIdentityCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(373, 72)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(364, 37)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.SimpleButtonConfig
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(664, 24)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(83, 26)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'xFEC670010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(787, 597)
        Me.Controls.Add(Me.GeneralXtraTabControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC670010"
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
        CType(Me.IdIntegradorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEditNoDecimalesCFD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditWebService.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ModoAgenciaAutoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FhaCFDsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemNoDecimales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDILayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSECFDILayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdIntegradorLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportCFDXMLLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInputDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedDirectoryLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDaysAllowedForImportLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents TitleBar As DevExpress.XtraBars.Bar
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ToolsBar As DevExpress.XtraBars.Bar
    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents YearBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents MonthBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GeneralXtraTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents GeneralXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GeneralLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ModoAgenciaAutoCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents FhaCFDsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CFDVersionComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents CFDVersionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PSECFDIComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PSECFDILayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EnProduccionCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportedDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportedDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OldDaysAllowedForImportSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents OldDaysAllowedForImportLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AllowImportUnauthorizedCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportCFDIdentityCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportProcessComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImportProcessLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleButtonConfig As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportInputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportInputDirectoryLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GeneralLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents CFDILayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportCFDXMLLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BarLargeButtonItemAyuda As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItem2 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents CheckEditWebService As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SpinEditNoDecimalesCFD As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlItemNoDecimales As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RegimenFiscalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RegimenFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents IdIntegradorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents IdIntegradorLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

End Class
