<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC680010
    Inherits WinForms.MinetraGeneralXtraForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC680010))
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
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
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
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.SendResultsToSuppliersCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CloseWhenFinishCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutoStartCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.EmailForResultsTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SendEmailResultsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ProcessedPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImportPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcessedPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmailForResultsLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralLayoutControl.SuspendLayout()
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailForResultsLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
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
        Me.FormTitleBarStaticItem.Caption = "CONFIGURACION DE LA INTERFAZ DE RECEPCION DE FACTURAS"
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
        ToolTipTitleItem2.Text = "RalleNia"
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
        ToolTipTitleItem4.Text = "RalleNia"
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
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 87)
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
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 87)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 457)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 87)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 457)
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
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.SendResultsToSuppliersCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.CloseWhenFinishCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.AutoStartCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.EmailForResultsTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SendEmailResultsCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ProcessedPathButtonEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportPathButtonEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 87)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(774, 430)
        Me.GeneralLayoutControl.TabIndex = 5
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'SendResultsToSuppliersCheckEdit
        '
        Me.SendResultsToSuppliersCheckEdit.Location = New System.Drawing.Point(12, 153)
        Me.SendResultsToSuppliersCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendResultsToSuppliersCheckEdit.Name = "SendResultsToSuppliersCheckEdit"
        Me.SendResultsToSuppliersCheckEdit.Properties.Caption = "Enviar Resultados a Proveedores"
        Me.SendResultsToSuppliersCheckEdit.Size = New System.Drawing.Size(750, 19)
        Me.SendResultsToSuppliersCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem5.Text = "Enviar Resultados a Proveedores"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica si los resultados de las validaciones e importaciones deben ser enviados a" &
    " los proveedores."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.SendResultsToSuppliersCheckEdit.SuperTip = SuperToolTip3
        Me.SendResultsToSuppliersCheckEdit.TabIndex = 10
        '
        'CloseWhenFinishCheckEdit
        '
        Me.CloseWhenFinishCheckEdit.Location = New System.Drawing.Point(12, 130)
        Me.CloseWhenFinishCheckEdit.MenuManager = Me.GeneralBarManager
        Me.CloseWhenFinishCheckEdit.Name = "CloseWhenFinishCheckEdit"
        Me.CloseWhenFinishCheckEdit.Properties.Caption = "Salir al Terminar"
        Me.CloseWhenFinishCheckEdit.Size = New System.Drawing.Size(750, 19)
        Me.CloseWhenFinishCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem7.Text = "Salir al Terminar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Indica si la interfaz debe cerrarse automaticamente al terminar el proceso de imp" &
    "ortacion."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.CloseWhenFinishCheckEdit.SuperTip = SuperToolTip4
        Me.CloseWhenFinishCheckEdit.TabIndex = 9
        '
        'AutoStartCheckEdit
        '
        Me.AutoStartCheckEdit.Location = New System.Drawing.Point(12, 107)
        Me.AutoStartCheckEdit.MenuManager = Me.GeneralBarManager
        Me.AutoStartCheckEdit.Name = "AutoStartCheckEdit"
        Me.AutoStartCheckEdit.Properties.Caption = "AutoIniciar"
        Me.AutoStartCheckEdit.Size = New System.Drawing.Size(750, 19)
        Me.AutoStartCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem9.Text = "AutoIniciar"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Indica si la interfaz debe iniciar el proceso automaticamente justo al abrirla."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.AutoStartCheckEdit.SuperTip = SuperToolTip5
        Me.AutoStartCheckEdit.TabIndex = 8
        '
        'EmailForResultsTextEdit
        '
        Me.EmailForResultsTextEdit.Location = New System.Drawing.Point(137, 83)
        Me.EmailForResultsTextEdit.MenuManager = Me.GeneralBarManager
        Me.EmailForResultsTextEdit.Name = "EmailForResultsTextEdit"
        Me.EmailForResultsTextEdit.Properties.MaxLength = 500
        Me.EmailForResultsTextEdit.Size = New System.Drawing.Size(625, 20)
        Me.EmailForResultsTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem11.Text = "Email para resultados"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Indica la o las direcciones de correo separados por "";"" a quienes se les debe en" &
    "viar una copia del resultado de las importaciones que realiza la interface."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.EmailForResultsTextEdit.SuperTip = SuperToolTip6
        Me.EmailForResultsTextEdit.TabIndex = 7
        '
        'SendEmailResultsCheckEdit
        '
        Me.SendEmailResultsCheckEdit.Location = New System.Drawing.Point(12, 60)
        Me.SendEmailResultsCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendEmailResultsCheckEdit.Name = "SendEmailResultsCheckEdit"
        Me.SendEmailResultsCheckEdit.Properties.Caption = "Enviar Email de Resultados"
        Me.SendEmailResultsCheckEdit.Size = New System.Drawing.Size(750, 19)
        Me.SendEmailResultsCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem13.Text = "Enviar Email de Resultados"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Indica si los resultados del proceso de importacion deben ser enviados al correo " &
    "de algun administrador de este modulo."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.SendEmailResultsCheckEdit.SuperTip = SuperToolTip7
        Me.SendEmailResultsCheckEdit.TabIndex = 6
        '
        'ProcessedPathButtonEdit
        '
        Me.ProcessedPathButtonEdit.Location = New System.Drawing.Point(137, 36)
        Me.ProcessedPathButtonEdit.MenuManager = Me.GeneralBarManager
        Me.ProcessedPathButtonEdit.Name = "ProcessedPathButtonEdit"
        Me.ProcessedPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProcessedPathButtonEdit.Properties.MaxLength = 300
        Me.ProcessedPathButtonEdit.Size = New System.Drawing.Size(625, 20)
        Me.ProcessedPathButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem15.Text = "Directorio de Salida"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Indica la ruta a la cual se moveran los XML que ya han sido procesados por la int" &
    "erfaz."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.ProcessedPathButtonEdit.SuperTip = SuperToolTip8
        Me.ProcessedPathButtonEdit.TabIndex = 5
        '
        'ImportPathButtonEdit
        '
        Me.ImportPathButtonEdit.Location = New System.Drawing.Point(137, 12)
        Me.ImportPathButtonEdit.MenuManager = Me.GeneralBarManager
        Me.ImportPathButtonEdit.Name = "ImportPathButtonEdit"
        Me.ImportPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportPathButtonEdit.Properties.MaxLength = 300
        Me.ImportPathButtonEdit.Size = New System.Drawing.Size(625, 20)
        Me.ImportPathButtonEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem17.Text = "Directorio de Entrada"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Indica el directorio en el cual se encontraran los XML que debe importar la inter" &
    "fase."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ImportPathButtonEdit.SuperTip = SuperToolTip9
        Me.ImportPathButtonEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportPathLayoutControlItem, Me.ProcessedPathLayoutControlItem, Me.LayoutControlItem1, Me.EmailForResultsLayoutControlItem, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(774, 430)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportPathLayoutControlItem
        '
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ImportPathLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ImportPathLayoutControlItem.Control = Me.ImportPathButtonEdit
        Me.ImportPathLayoutControlItem.CustomizationFormText = "Directorio de Entrada:"
        Me.ImportPathLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportPathLayoutControlItem.Name = "ImportPathLayoutControlItem"
        Me.ImportPathLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.ImportPathLayoutControlItem.Text = "Directorio de Entrada:"
        Me.ImportPathLayoutControlItem.TextSize = New System.Drawing.Size(123, 13)
        '
        'ProcessedPathLayoutControlItem
        '
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProcessedPathLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProcessedPathLayoutControlItem.Control = Me.ProcessedPathButtonEdit
        Me.ProcessedPathLayoutControlItem.CustomizationFormText = "Directorio de Salida:"
        Me.ProcessedPathLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ProcessedPathLayoutControlItem.Name = "ProcessedPathLayoutControlItem"
        Me.ProcessedPathLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.ProcessedPathLayoutControlItem.Text = "Directorio de Salida:"
        Me.ProcessedPathLayoutControlItem.TextSize = New System.Drawing.Size(123, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SendEmailResultsCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(754, 23)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmailForResultsLayoutControlItem
        '
        Me.EmailForResultsLayoutControlItem.Control = Me.EmailForResultsTextEdit
        Me.EmailForResultsLayoutControlItem.CustomizationFormText = "Email para Resultados:"
        Me.EmailForResultsLayoutControlItem.Location = New System.Drawing.Point(0, 71)
        Me.EmailForResultsLayoutControlItem.Name = "EmailForResultsLayoutControlItem"
        Me.EmailForResultsLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.EmailForResultsLayoutControlItem.Text = "Email para Resultados:"
        Me.EmailForResultsLayoutControlItem.TextSize = New System.Drawing.Size(123, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.AutoStartCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 95)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(754, 23)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CloseWhenFinishCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 118)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(754, 23)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SendResultsToSuppliersCheckEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 141)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(754, 269)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC680010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GeneralLayoutControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC680010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GeneralLayoutControl, 0)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralLayoutControl.ResumeLayout(False)
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailForResultsLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents GeneralLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportPathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImportPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProcessedPathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ProcessedPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendEmailResultsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmailForResultsTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailForResultsLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AutoStartCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CloseWhenFinishCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendResultsToSuppliersCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
