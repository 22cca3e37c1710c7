<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC250011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC250011))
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
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemCampos = New DevExpress.XtraBars.BarLargeButtonItem()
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
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.SendByOutlookCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SendByWebServiceCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.BodyHtmlEditor = New LORVAVEX.MINETRA.WinForms.HTMLEditor()
        Me.SendXMLFileCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SendPDFFileCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SubjectTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EmailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DisplayNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.OperationTypeLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.OperationTypeLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DisplayNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmailLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SubjectLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BodyLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.BodyLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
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
        CType(Me.SendByOutlookCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendByWebServiceCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendXMLFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendPDFFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubjectTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTypeLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubjectLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BodyLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BodyLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SmallImageCollection.Images.SetKeyName(1, "Email Edit 2.png")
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
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.SaveBarLargeButtonItem, Me.BarLargeButtonItem2, Me.BarLargeButtonItemCampos})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TitleBar
        Me.GeneralBarManager.MaxItemId = 30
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
        Me.FormTitleBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left
        Me.FormTitleBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.FormTitleBarStaticItem.Caption = "CONFIGURACION DE PLANTILLAS DE CORREO"
        Me.FormTitleBarStaticItem.Id = 2
        Me.FormTitleBarStaticItem.ImageOptions.ImageIndex = 1
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.FormTitleBarStaticItem.Name = "FormTitleBarStaticItem"
        Me.FormTitleBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.FormTitleBarStaticItem.Size = New System.Drawing.Size(32, 0)
        Me.FormTitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        Me.FormTitleBarStaticItem.Width = 32
        '
        'ToolsBar
        '
        Me.ToolsBar.BarName = "Tools"
        Me.ToolsBar.DockCol = 0
        Me.ToolsBar.DockRow = 1
        Me.ToolsBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SaveBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemCampos), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
        Me.ToolsBar.OptionsBar.AllowQuickCustomization = False
        Me.ToolsBar.OptionsBar.DrawDragBorder = False
        Me.ToolsBar.OptionsBar.UseWholeRow = True
        Me.ToolsBar.Text = "Tools"
        '
        'SaveBarLargeButtonItem
        '
        Me.SaveBarLargeButtonItem.Caption = "Guardar"
        Me.SaveBarLargeButtonItem.Id = 26
        Me.SaveBarLargeButtonItem.ImageOptions.LargeImageIndex = 1
        Me.SaveBarLargeButtonItem.Name = "SaveBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Guardar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Guarda la configuracion actual en la base de datos"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Zafiro Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'BarLargeButtonItemCampos
        '
        Me.BarLargeButtonItemCampos.Caption = "Campos"
        Me.BarLargeButtonItemCampos.Id = 29
        Me.BarLargeButtonItemCampos.ImageOptions.LargeImageIndex = 4
        Me.BarLargeButtonItemCampos.Name = "BarLargeButtonItemCampos"
        ToolTipTitleItem3.Text = "Campos"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Muestra los diferentes campos que puede llevar la plantilla de correo al momento" &
    " de mandar la factura. IMPORTANTE: Deben ser escritos exactamente como vienen en" &
    " el listado."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Zafiro Sistemas"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarLargeButtonItemCampos.SuperTip = SuperToolTip2
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 16
        Me.ExitBarLargeButtonItem.ImageOptions.LargeImageIndex = 3
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        ToolTipTitleItem5.Text = "Salir"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Salir de esta pantalla y regresar a la pantalla anterior."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Zafiro Sistemas"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ExitBarLargeButtonItem.SuperTip = SuperToolTip3
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.GeneralBarManager
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 89)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 544)
        Me.barDockControlBottom.Manager = Me.GeneralBarManager
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 89)
        Me.barDockControlLeft.Manager = Me.GeneralBarManager
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 455)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 89)
        Me.barDockControlRight.Manager = Me.GeneralBarManager
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 455)
        '
        'TitleBarStaticItem
        '
        Me.TitleBarStaticItem.Caption = "CONFIGURACION AVANZADA DE REPORTES"
        Me.TitleBarStaticItem.Id = 0
        Me.TitleBarStaticItem.ImageOptions.LargeImageIndex = 0
        Me.TitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.TitleBarStaticItem.Name = "TitleBarStaticItem"
        Me.TitleBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.TitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 1
        Me.BarLargeButtonItem1.ImageOptions.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'YearBarEditItem
        '
        Me.YearBarEditItem.Caption = "Año:"
        Me.YearBarEditItem.Edit = Me.YearRepositoryItemSpinEdit
        Me.YearBarEditItem.EditWidth = 75
        Me.YearBarEditItem.Id = 21
        Me.YearBarEditItem.Name = "YearBarEditItem"
        Me.YearBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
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
        Me.MonthBarEditItem.EditWidth = 100
        Me.MonthBarEditItem.Id = 22
        Me.MonthBarEditItem.Name = "MonthBarEditItem"
        Me.MonthBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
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
        Me.SearchBarButtonItem.ImageOptions.ImageIndex = 0
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'BarLargeButtonItem2
        '
        Me.BarLargeButtonItem2.Caption = "Campos"
        Me.BarLargeButtonItem2.Id = 27
        Me.BarLargeButtonItem2.Name = "BarLargeButtonItem2"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.SendByOutlookCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SendByWebServiceCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.BodyHtmlEditor)
        Me.GeneralLayoutControl.Controls.Add(Me.SendXMLFileCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SendPDFFileCheckEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.SubjectTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.EmailTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.DisplayNameTextEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.OperationTypeLookUpEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 89)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(774, 428)
        Me.GeneralLayoutControl.TabIndex = 5
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'SendByOutlookCheckEdit
        '
        Me.SendByOutlookCheckEdit.Location = New System.Drawing.Point(497, 108)
        Me.SendByOutlookCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendByOutlookCheckEdit.Name = "SendByOutlookCheckEdit"
        Me.SendByOutlookCheckEdit.Properties.Caption = "Enviar por Outlook"
        Me.SendByOutlookCheckEdit.Size = New System.Drawing.Size(265, 19)
        Me.SendByOutlookCheckEdit.StyleController = Me.GeneralLayoutControl
        Me.SendByOutlookCheckEdit.TabIndex = 12
        '
        'SendByWebServiceCheckEdit
        '
        Me.SendByWebServiceCheckEdit.Location = New System.Drawing.Point(324, 108)
        Me.SendByWebServiceCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendByWebServiceCheckEdit.Name = "SendByWebServiceCheckEdit"
        Me.SendByWebServiceCheckEdit.Properties.Caption = "Enviar por Webservice"
        Me.SendByWebServiceCheckEdit.Size = New System.Drawing.Size(169, 19)
        Me.SendByWebServiceCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem7.Text = "Enviar por Webservice"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Esto lo puede usar para cuando tiene problemas de conectividad con el correo por " &
    "puertos cerrados. No es recomendable pero lo puede usar como una alternativa."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Zafiro Sistemas"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.SendByWebServiceCheckEdit.SuperTip = SuperToolTip4
        Me.SendByWebServiceCheckEdit.TabIndex = 11
        '
        'BodyHtmlEditor
        '
        Me.BodyHtmlEditor.BodyBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BodyHtmlEditor.BodyInnerHTML = Nothing
        Me.BodyHtmlEditor.BodyInnerText = Nothing
        Me.BodyHtmlEditor.Document = Nothing
        Me.BodyHtmlEditor.Location = New System.Drawing.Point(24, 161)
        Me.BodyHtmlEditor.Name = "BodyHtmlEditor"
        Me.BodyHtmlEditor.Size = New System.Drawing.Size(726, 243)
        Me.BodyHtmlEditor.TabIndex = 10
        '
        'SendXMLFileCheckEdit
        '
        Me.SendXMLFileCheckEdit.Location = New System.Drawing.Point(153, 108)
        Me.SendXMLFileCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendXMLFileCheckEdit.Name = "SendXMLFileCheckEdit"
        Me.SendXMLFileCheckEdit.Properties.Caption = "Enviar Archivo XML"
        Me.SendXMLFileCheckEdit.Size = New System.Drawing.Size(167, 19)
        Me.SendXMLFileCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem9.Text = "Enviar Archivo XML"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Indica si se debera enviar el archivo XML de la factura como archivo adjunto"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Zafiro Sistemas"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.SendXMLFileCheckEdit.SuperTip = SuperToolTip5
        Me.SendXMLFileCheckEdit.TabIndex = 9
        '
        'SendPDFFileCheckEdit
        '
        Me.SendPDFFileCheckEdit.Location = New System.Drawing.Point(12, 108)
        Me.SendPDFFileCheckEdit.MenuManager = Me.GeneralBarManager
        Me.SendPDFFileCheckEdit.Name = "SendPDFFileCheckEdit"
        Me.SendPDFFileCheckEdit.Properties.Caption = "Enviar Archivo PDF"
        Me.SendPDFFileCheckEdit.Size = New System.Drawing.Size(137, 19)
        Me.SendPDFFileCheckEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem11.Text = "Enviar Archivo PDF"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Indica si se debera enviar el archivo pdf de la factura como archivo adjunto"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Zafiro Sistemas"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.SendPDFFileCheckEdit.SuperTip = SuperToolTip6
        Me.SendPDFFileCheckEdit.TabIndex = 8
        '
        'SubjectTextEdit
        '
        Me.SubjectTextEdit.Location = New System.Drawing.Point(131, 84)
        Me.SubjectTextEdit.MenuManager = Me.GeneralBarManager
        Me.SubjectTextEdit.Name = "SubjectTextEdit"
        Me.SubjectTextEdit.Properties.MaxLength = 200
        Me.SubjectTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.SubjectTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem13.Text = "Asunto"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Indica el asunto con el cual se enviara el correo electronico"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Zafiro Sistemas"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.SubjectTextEdit.SuperTip = SuperToolTip7
        Me.SubjectTextEdit.TabIndex = 7
        '
        'EmailTextEdit
        '
        Me.EmailTextEdit.Location = New System.Drawing.Point(131, 60)
        Me.EmailTextEdit.MenuManager = Me.GeneralBarManager
        Me.EmailTextEdit.Name = "EmailTextEdit"
        Me.EmailTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailTextEdit.Properties.Appearance.Options.UseFont = True
        Me.EmailTextEdit.Properties.MaxLength = 80
        Me.EmailTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.EmailTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem15.Text = "Email"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Indique el correo electronicom mediante el cual se enviara el correo electronico" &
    ""
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Zafiro Sistemas"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.EmailTextEdit.SuperTip = SuperToolTip8
        Me.EmailTextEdit.TabIndex = 6
        '
        'DisplayNameTextEdit
        '
        Me.DisplayNameTextEdit.Location = New System.Drawing.Point(131, 36)
        Me.DisplayNameTextEdit.MenuManager = Me.GeneralBarManager
        Me.DisplayNameTextEdit.Name = "DisplayNameTextEdit"
        Me.DisplayNameTextEdit.Properties.MaxLength = 50
        Me.DisplayNameTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.DisplayNameTextEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem17.Text = "Nombre a Desplegar"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Indica el nombre que se desplegara como remitente del correo electronico"
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Zafiro Sistemas"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.DisplayNameTextEdit.SuperTip = SuperToolTip9
        Me.DisplayNameTextEdit.TabIndex = 5
        '
        'OperationTypeLookUpEdit
        '
        Me.OperationTypeLookUpEdit.Location = New System.Drawing.Point(131, 12)
        Me.OperationTypeLookUpEdit.MenuManager = Me.GeneralBarManager
        Me.OperationTypeLookUpEdit.Name = "OperationTypeLookUpEdit"
        Me.OperationTypeLookUpEdit.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.OperationTypeLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.OperationTypeLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("NUM_DOC", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("TypeDescription", "Descripcion")})
        Me.OperationTypeLookUpEdit.Properties.NullText = "[Selecciona el tipo de operacion]"
        Me.OperationTypeLookUpEdit.Size = New System.Drawing.Size(631, 20)
        Me.OperationTypeLookUpEdit.StyleController = Me.GeneralLayoutControl
        ToolTipTitleItem19.Text = "Tipo de Operacion"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Indique el tipo de operacion para el cual sera utilizada esta configuracion de co" &
    "rreo"
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Zafiro Sistemas"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.OperationTypeLookUpEdit.SuperTip = SuperToolTip10
        Me.OperationTypeLookUpEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.OperationTypeLayoutControlItem, Me.DisplayNameLayoutControlItem, Me.EmailLayoutControlItem, Me.SubjectLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.BodyLayoutControlGroup, Me.LayoutControlItem3, Me.LayoutControlItem4})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(774, 428)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'OperationTypeLayoutControlItem
        '
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.OperationTypeLayoutControlItem.Control = Me.OperationTypeLookUpEdit
        Me.OperationTypeLayoutControlItem.CustomizationFormText = "Tipo de Operacion"
        Me.OperationTypeLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.OperationTypeLayoutControlItem.Name = "OperationTypeLayoutControlItem"
        Me.OperationTypeLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.OperationTypeLayoutControlItem.Text = "Tipo de Operacion"
        Me.OperationTypeLayoutControlItem.TextSize = New System.Drawing.Size(117, 13)
        '
        'DisplayNameLayoutControlItem
        '
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.DisplayNameLayoutControlItem.Control = Me.DisplayNameTextEdit
        Me.DisplayNameLayoutControlItem.CustomizationFormText = "Nombre a Desplegar:"
        Me.DisplayNameLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.DisplayNameLayoutControlItem.Name = "DisplayNameLayoutControlItem"
        Me.DisplayNameLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.DisplayNameLayoutControlItem.Text = "Nombre a Desplegar:"
        Me.DisplayNameLayoutControlItem.TextSize = New System.Drawing.Size(117, 13)
        '
        'EmailLayoutControlItem
        '
        Me.EmailLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.EmailLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.EmailLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.EmailLayoutControlItem.Control = Me.EmailTextEdit
        Me.EmailLayoutControlItem.CustomizationFormText = "Email:"
        Me.EmailLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.EmailLayoutControlItem.Name = "EmailLayoutControlItem"
        Me.EmailLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.EmailLayoutControlItem.Text = "Email:"
        Me.EmailLayoutControlItem.TextSize = New System.Drawing.Size(117, 13)
        '
        'SubjectLayoutControlItem
        '
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubjectLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.SubjectLayoutControlItem.Control = Me.SubjectTextEdit
        Me.SubjectLayoutControlItem.CustomizationFormText = "Asunto:"
        Me.SubjectLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.SubjectLayoutControlItem.Name = "SubjectLayoutControlItem"
        Me.SubjectLayoutControlItem.Size = New System.Drawing.Size(754, 24)
        Me.SubjectLayoutControlItem.Text = "Asunto:"
        Me.SubjectLayoutControlItem.TextSize = New System.Drawing.Size(117, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SendPDFFileCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(141, 23)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.SendXMLFileCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(141, 96)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(171, 23)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'BodyLayoutControlGroup
        '
        Me.BodyLayoutControlGroup.CustomizationFormText = "Cuerpo del Correo"
        Me.BodyLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.BodyLayoutControlItem})
        Me.BodyLayoutControlGroup.Location = New System.Drawing.Point(0, 119)
        Me.BodyLayoutControlGroup.Name = "BodyLayoutControlGroup"
        Me.BodyLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.BodyLayoutControlGroup.Size = New System.Drawing.Size(754, 289)
        Me.BodyLayoutControlGroup.Text = "Cuerpo del Correo"
        '
        'BodyLayoutControlItem
        '
        Me.BodyLayoutControlItem.Control = Me.BodyHtmlEditor
        Me.BodyLayoutControlItem.CustomizationFormText = "LayoutControlItem3"
        Me.BodyLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.BodyLayoutControlItem.Name = "BodyLayoutControlItem"
        Me.BodyLayoutControlItem.Size = New System.Drawing.Size(730, 247)
        Me.BodyLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.BodyLayoutControlItem.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SendByWebServiceCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(312, 96)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(173, 23)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SendByOutlookCheckEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(485, 96)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(269, 23)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'xFEC250011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GeneralLayoutControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC250011"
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
        CType(Me.SendByOutlookCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendByWebServiceCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendXMLFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendPDFFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubjectTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTypeLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubjectLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BodyLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BodyLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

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
    Friend WithEvents OperationTypeLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents OperationTypeLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DisplayNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DisplayNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SubjectTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SubjectLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendXMLFileCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SendPDFFileCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BodyHtmlEditor As LORVAVEX.MINETRA.WinForms.HTMLEditor
    Friend WithEvents BodyLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BodyLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SendByWebServiceCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BarLargeButtonItemCampos As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItem2 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SendByOutlookCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem

End Class
