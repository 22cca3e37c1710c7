<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC660010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC660010))
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.ViewBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ResignBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.QrCodeBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.XMLViewerBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ReconstruirBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExportExcelBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExitBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.FilterBar = New DevExpress.XtraBars.Bar()
        Me.YearBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.YearRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.MonthBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.MonthRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ReconstruirBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEmail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Version = "9.0.30729.1"
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TitleBar, Me.ToolsBar, Me.FilterBar})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.ViewBarLargeButtonItem, Me.ExportExcelBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.ResignBarLargeButtonItem, Me.XMLViewerBarLargeButtonItem, Me.ReconstruirBarButtonItem, Me.ReconstruirBarLargeButtonItem, Me.QrCodeBarLargeButtonItem})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TitleBar
        Me.GeneralBarManager.MaxItemId = 31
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
        Me.FormTitleBarStaticItem.Caption = "FACTURAS EMITIDAS"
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
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ViewBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ResignBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.QrCodeBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.XMLViewerBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ReconstruirBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ExportExcelBarLargeButtonItem, True), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
        Me.ToolsBar.OptionsBar.AllowQuickCustomization = False
        Me.ToolsBar.OptionsBar.DrawDragBorder = False
        Me.ToolsBar.OptionsBar.UseWholeRow = True
        Me.ToolsBar.Text = "Tools"
        '
        'ViewBarLargeButtonItem
        '
        Me.ViewBarLargeButtonItem.Caption = "Visualizar"
        Me.ViewBarLargeButtonItem.Id = 19
        Me.ViewBarLargeButtonItem.LargeImageIndex = 16
        Me.ViewBarLargeButtonItem.Name = "ViewBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Vista preeliminar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Enviar los datos del cubo a una vista preeliminar."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soporte Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ViewBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'ResignBarLargeButtonItem
        '
        Me.ResignBarLargeButtonItem.Caption = "Resellar"
        Me.ResignBarLargeButtonItem.Id = 25
        Me.ResignBarLargeButtonItem.LargeImageIndex = 15
        Me.ResignBarLargeButtonItem.Name = "ResignBarLargeButtonItem"
        '
        'QrCodeBarLargeButtonItem
        '
        Me.QrCodeBarLargeButtonItem.Caption = "Reconstruir QR Code"
        Me.QrCodeBarLargeButtonItem.Id = 30
        Me.QrCodeBarLargeButtonItem.LargeImageIndex = 18
        Me.QrCodeBarLargeButtonItem.Name = "QrCodeBarLargeButtonItem"
        '
        'XMLViewerBarLargeButtonItem
        '
        Me.XMLViewerBarLargeButtonItem.Caption = "Visor XML"
        Me.XMLViewerBarLargeButtonItem.Id = 26
        Me.XMLViewerBarLargeButtonItem.LargeImageIndex = 17
        Me.XMLViewerBarLargeButtonItem.Name = "XMLViewerBarLargeButtonItem"
        '
        'ReconstruirBarLargeButtonItem
        '
        Me.ReconstruirBarLargeButtonItem.Caption = "Reconstruir del XML"
        Me.ReconstruirBarLargeButtonItem.Id = 29
        Me.ReconstruirBarLargeButtonItem.LargeImageIndex = 4
        Me.ReconstruirBarLargeButtonItem.Name = "ReconstruirBarLargeButtonItem"
        '
        'ExportExcelBarLargeButtonItem
        '
        Me.ExportExcelBarLargeButtonItem.Caption = "Exportar"
        Me.ExportExcelBarLargeButtonItem.Id = 20
        Me.ExportExcelBarLargeButtonItem.LargeImageIndex = 6
        Me.ExportExcelBarLargeButtonItem.Name = "ExportExcelBarLargeButtonItem"
        ToolTipTitleItem3.Text = "Exportar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Exportar  la vista actual a un archivo de excel."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Soporte Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ExportExcelBarLargeButtonItem.SuperTip = SuperToolTip2
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 16
        Me.ExitBarLargeButtonItem.LargeImageIndex = 3
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        ToolTipTitleItem5.Text = "Salir"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Salir de esta pantalla y regresar a la pantalla anterior."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Soporte Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ExitBarLargeButtonItem.SuperTip = SuperToolTip3
        '
        'FilterBar
        '
        Me.FilterBar.BarName = "FilterBar"
        Me.FilterBar.DockCol = 0
        Me.FilterBar.DockRow = 2
        Me.FilterBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.FilterBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.YearBarEditItem), New DevExpress.XtraBars.LinkPersistInfo(Me.MonthBarEditItem), New DevExpress.XtraBars.LinkPersistInfo(Me.SearchBarButtonItem)})
        Me.FilterBar.OptionsBar.AllowQuickCustomization = False
        Me.FilterBar.OptionsBar.DrawDragBorder = False
        Me.FilterBar.OptionsBar.UseWholeRow = True
        Me.FilterBar.Text = "FilterBar"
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
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 116)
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
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 116)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 428)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 116)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 428)
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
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
        'ReconstruirBarButtonItem
        '
        Me.ReconstruirBarButtonItem.Caption = "Reconstruir"
        Me.ReconstruirBarButtonItem.Id = 27
        Me.ReconstruirBarButtonItem.LargeImageIndex = 1
        Me.ReconstruirBarButtonItem.Name = "ReconstruirBarButtonItem"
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
        Me.LargeImageCollection.Images.SetKeyName(15, "XML Data List 2.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "Documents Search.png")
        Me.LargeImageCollection.Images.SetKeyName(17, "XML Data 2.png")
        Me.LargeImageCollection.Images.SetKeyName(18, "Barcode.png")
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 116)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(774, 401)
        Me.GridControl1.TabIndex = 7
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnFecha, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnUsuario})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Arrastre la columna por la que desea agrupar."
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", Me.GridColumnIva, "")})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.AllowFocus = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        '
        'GridColumnEmail
        '
        Me.GridColumnEmail.Caption = "Email"
        Me.GridColumnEmail.FieldName = "Email"
        Me.GridColumnEmail.Name = "GridColumnEmail"
        Me.GridColumnEmail.OptionsColumn.AllowEdit = False
        Me.GridColumnEmail.OptionsColumn.AllowFocus = False
        Me.GridColumnEmail.OptionsColumn.ReadOnly = True
        Me.GridColumnEmail.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Email", "{0}")})
        Me.GridColumnEmail.Visible = True
        Me.GridColumnEmail.VisibleIndex = 0
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.AllowFocus = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.AllowFocus = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.AllowFocus = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.AllowFocus = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 4
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.AllowFocus = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 5
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.AllowFocus = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 6
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.AllowFocus = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 7
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.AllowFocus = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 8
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.AllowFocus = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 9
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.AllowFocus = False
        Me.GridColumnUsuario.OptionsColumn.ReadOnly = True
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(319, 214)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 8
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC660010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.XtraProgressControl1)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC660010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GridControl1, 0)
        Me.Controls.SetChildIndex(Me.XtraProgressControl1, 0)
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents TitleBar As DevExpress.XtraBars.Bar
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ToolsBar As DevExpress.XtraBars.Bar
    Friend WithEvents ViewBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExportExcelBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents FilterBar As DevExpress.XtraBars.Bar
    Friend WithEvents YearBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents MonthBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEmail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ResignBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents XMLViewerBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ReconstruirBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents ReconstruirBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents QrCodeBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
End Class
