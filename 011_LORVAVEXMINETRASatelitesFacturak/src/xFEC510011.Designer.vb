<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC510011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC510011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TopMenuBar = New DevExpress.XtraBars.Bar()
        Me.ProyectoBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExitBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BottomStatusBar = New DevExpress.XtraBars.Bar()
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.ProgressRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.BarStaticItemAnio = New DevExpress.XtraBars.BarStaticItem()
        Me.BarEditItemAnio = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.BarStaticItemMes = New DevExpress.XtraBars.BarStaticItem()
        Me.BarEditItemMes = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.BarButtonItemBuscar = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SelectAllRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemFontEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemFontEdit()
        Me.RepositoryItemTextEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.FacturasNoEnviadasGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.MessageGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioSeriesGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioNumberGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.InvoiceDateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Cve_BloqGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Num_DocGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationTypeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationBookIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsCancelledGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancelledOnGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SubTotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IVAGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaTimbradoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.benumAnio = New DevExpress.XtraBars.BarEditItem()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemFontEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturasNoEnviadasGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "win_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(1, "user_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(2, "inf_32.png")
        Me.SmallImageCollection.Images.SetKeyName(3, "zoom_16.png")
        Me.SmallImageCollection.Images.SetKeyName(4, "Symbol Search.png")
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TopMenuBar, Me.BottomStatusBar, Me.Bar1})
        Me.GeneralBarManager.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Main", New System.Guid("430bf02b-bc96-4c31-bd8e-85b0ddf38315"))})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FormNameBarStaticItem, Me.VersionBarStaticItem, Me.UserNameBarStaticItem, Me.ProgramMessageBarStaticItem, Me.ProgressBarEditItem, Me.BarLargeButtonItem1, Me.ProyectoBarLargeButtonItem, Me.ExitBarLargeButtonItem, Me.BarEditItemAnio, Me.BarStaticItemAnio, Me.BarStaticItemMes, Me.BarEditItemMes, Me.BarButtonItemBuscar})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TopMenuBar
        Me.GeneralBarManager.MaxItemId = 48
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ProgressRepositoryItemProgressBar, Me.SelectAllRepositoryItemCheckEdit, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5, Me.RepositoryItemTextEdit6, Me.ReportNameRepositoryItemTextEdit, Me.RepositoryItemSpinEdit1, Me.RepositoryItemFontEdit1, Me.RepositoryItemTextEdit7, Me.RepositoryItemTextEdit8, Me.RepositoryItemComboBox1})
        Me.GeneralBarManager.StatusBar = Me.BottomStatusBar
        '
        'TopMenuBar
        '
        Me.TopMenuBar.BarName = "Main menu"
        Me.TopMenuBar.DockCol = 0
        Me.TopMenuBar.DockRow = 0
        Me.TopMenuBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TopMenuBar.FloatLocation = New System.Drawing.Point(46, 197)
        Me.TopMenuBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ProyectoBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
        Me.TopMenuBar.OptionsBar.AllowQuickCustomization = False
        Me.TopMenuBar.OptionsBar.DrawDragBorder = False
        Me.TopMenuBar.OptionsBar.MultiLine = True
        Me.TopMenuBar.OptionsBar.UseWholeRow = True
        Me.TopMenuBar.Text = "Main menu"
        '
        'ProyectoBarLargeButtonItem
        '
        Me.ProyectoBarLargeButtonItem.Caption = "Enviar a Proyecto Concentrador"
        Me.ProyectoBarLargeButtonItem.Id = 35
        Me.ProyectoBarLargeButtonItem.LargeImageIndex = 11
        Me.ProyectoBarLargeButtonItem.Name = "ProyectoBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Enviar a Proyecto Concentrador"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        Me.ProyectoBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Far
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 36
        Me.ExitBarLargeButtonItem.LargeImageIndex = 0
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        '
        'BottomStatusBar
        '
        Me.BottomStatusBar.BarName = "Status bar"
        Me.BottomStatusBar.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.BottomStatusBar.DockCol = 0
        Me.BottomStatusBar.DockRow = 0
        Me.BottomStatusBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.BottomStatusBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormNameBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.VersionBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.UserNameBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgramMessageBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgressBarEditItem)})
        Me.BottomStatusBar.OptionsBar.AllowQuickCustomization = False
        Me.BottomStatusBar.OptionsBar.DrawDragBorder = False
        Me.BottomStatusBar.OptionsBar.UseWholeRow = True
        Me.BottomStatusBar.Text = "Status bar"
        '
        'FormNameBarStaticItem
        '
        Me.FormNameBarStaticItem.Caption = "FormName"
        Me.FormNameBarStaticItem.Description = "Nombre de la forma"
        Me.FormNameBarStaticItem.Id = 0
        Me.FormNameBarStaticItem.ImageIndex = 0
        Me.FormNameBarStaticItem.ImageIndexDisabled = 0
        Me.FormNameBarStaticItem.Name = "FormNameBarStaticItem"
        Me.FormNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.FormNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'VersionBarStaticItem
        '
        Me.VersionBarStaticItem.Caption = "Version"
        Me.VersionBarStaticItem.Description = "Numero de version del programa"
        Me.VersionBarStaticItem.Id = 1
        Me.VersionBarStaticItem.Name = "VersionBarStaticItem"
        Me.VersionBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'UserNameBarStaticItem
        '
        Me.UserNameBarStaticItem.Caption = "UserName"
        Me.UserNameBarStaticItem.Description = "Nombre del usuario"
        Me.UserNameBarStaticItem.Id = 2
        Me.UserNameBarStaticItem.ImageIndex = 1
        Me.UserNameBarStaticItem.ItemAppearance.Normal.Options.UseImage = True
        Me.UserNameBarStaticItem.Name = "UserNameBarStaticItem"
        Me.UserNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.UserNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.ProgramMessageBarStaticItem.Caption = "ProgramMessage"
        Me.ProgramMessageBarStaticItem.Description = "Mensajes del programa."
        Me.ProgramMessageBarStaticItem.Id = 3
        Me.ProgramMessageBarStaticItem.ImageIndex = 2
        Me.ProgramMessageBarStaticItem.ItemAppearance.Normal.Options.UseImage = True
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        Me.ProgramMessageBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.ProgramMessageBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        Me.ProgramMessageBarStaticItem.Width = 32
        '
        'ProgressBarEditItem
        '
        Me.ProgressBarEditItem.Caption = "ProgramProgress"
        Me.ProgressBarEditItem.Description = "Progreso del programa"
        Me.ProgressBarEditItem.Edit = Me.ProgressRepositoryItemProgressBar
        Me.ProgressBarEditItem.Id = 5
        Me.ProgressBarEditItem.Name = "ProgressBarEditItem"
        Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        Me.ProgressBarEditItem.Width = 100
        '
        'ProgressRepositoryItemProgressBar
        '
        Me.ProgressRepositoryItemProgressBar.Name = "ProgressRepositoryItemProgressBar"
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 4"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 1
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.FloatLocation = New System.Drawing.Point(59, 242)
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItemAnio), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.BarEditItemAnio, "", False, True, True, 68), New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItemMes), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.BarEditItemMes, "", False, True, True, 113), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItemBuscar)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.AllowRename = True
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Custom 4"
        '
        'BarStaticItemAnio
        '
        Me.BarStaticItemAnio.Caption = "Año"
        Me.BarStaticItemAnio.Id = 41
        Me.BarStaticItemAnio.Name = "BarStaticItemAnio"
        Me.BarStaticItemAnio.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'BarEditItemAnio
        '
        Me.BarEditItemAnio.Caption = "Año"
        Me.BarEditItemAnio.Edit = Me.RepositoryItemSpinEdit1
        Me.BarEditItemAnio.Id = 39
        Me.BarEditItemAnio.Name = "BarEditItemAnio"
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.EditFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.Mask.EditMask = "####"
        Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {2050, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.MinValue = New Decimal(New Integer() {2008, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'BarStaticItemMes
        '
        Me.BarStaticItemMes.Caption = "Mes"
        Me.BarStaticItemMes.Id = 42
        Me.BarStaticItemMes.Name = "BarStaticItemMes"
        Me.BarStaticItemMes.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'BarEditItemMes
        '
        Me.BarEditItemMes.Caption = "Mes"
        Me.BarEditItemMes.Edit = Me.RepositoryItemComboBox1
        Me.BarEditItemMes.Id = 45
        Me.BarEditItemMes.Name = "BarEditItemMes"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'BarButtonItemBuscar
        '
        Me.BarButtonItemBuscar.Caption = "Buscar"
        Me.BarButtonItemBuscar.Id = 46
        Me.BarButtonItemBuscar.ImageIndex = 4
        Me.BarButtonItemBuscar.Name = "BarButtonItemBuscar"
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
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 517)
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 27)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 89)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 428)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 89)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 428)
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 9
        Me.BarLargeButtonItem1.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "draw_24.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "delete_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "mail_32.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "mailbox_32.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "excel_export.gif")
        Me.LargeImageCollection.Images.SetKeyName(7, "confg_32.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Save Check.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Security.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Mail Inbox Out 2.png")
        '
        'SelectAllRepositoryItemCheckEdit
        '
        Me.SelectAllRepositoryItemCheckEdit.AutoHeight = False
        Me.SelectAllRepositoryItemCheckEdit.DisplayValueUnchecked = "Seleccionar todos"
        Me.SelectAllRepositoryItemCheckEdit.Name = "SelectAllRepositoryItemCheckEdit"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'RepositoryItemTextEdit5
        '
        Me.RepositoryItemTextEdit5.AutoHeight = False
        Me.RepositoryItemTextEdit5.Name = "RepositoryItemTextEdit5"
        '
        'RepositoryItemTextEdit6
        '
        Me.RepositoryItemTextEdit6.AutoHeight = False
        Me.RepositoryItemTextEdit6.Name = "RepositoryItemTextEdit6"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'RepositoryItemFontEdit1
        '
        Me.RepositoryItemFontEdit1.AutoHeight = False
        Me.RepositoryItemFontEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemFontEdit1.Name = "RepositoryItemFontEdit1"
        '
        'RepositoryItemTextEdit7
        '
        Me.RepositoryItemTextEdit7.AutoHeight = False
        Me.RepositoryItemTextEdit7.Name = "RepositoryItemTextEdit7"
        '
        'RepositoryItemTextEdit8
        '
        Me.RepositoryItemTextEdit8.AutoHeight = False
        Me.RepositoryItemTextEdit8.Name = "RepositoryItemTextEdit8"
        '
        'FacturasNoEnviadasGridControl
        '
        Me.FacturasNoEnviadasGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FacturasNoEnviadasGridControl.Location = New System.Drawing.Point(0, 89)
        Me.FacturasNoEnviadasGridControl.MainView = Me.GridView1
        Me.FacturasNoEnviadasGridControl.MenuManager = Me.GeneralBarManager
        Me.FacturasNoEnviadasGridControl.Name = "FacturasNoEnviadasGridControl"
        Me.FacturasNoEnviadasGridControl.Size = New System.Drawing.Size(774, 428)
        Me.FacturasNoEnviadasGridControl.TabIndex = 4
        Me.FacturasNoEnviadasGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.MessageGridColumn, Me.FolioSeriesGridColumn, Me.FolioNumberGridColumn, Me.InvoiceDateGridColumn, Me.Cve_BloqGridColumn, Me.Num_DocGridColumn, Me.OperationTypeGridColumn, Me.OperationBookIdGridColumn, Me.IsCancelledGridColumn, Me.CancelledOnGridColumn, Me.ReceptorRFCGridColumn, Me.ReceptorNameGridColumn, Me.SubTotalGridColumn, Me.IVAGridColumn, Me.TotalGridColumn, Me.UUIDGridColumn, Me.FechaTimbradoGridColumn})
        Me.GridView1.GridControl = Me.FacturasNoEnviadasGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'MessageGridColumn
        '
        Me.MessageGridColumn.Caption = "Mensaje"
        Me.MessageGridColumn.FieldName = "Mensaje"
        Me.MessageGridColumn.Name = "MessageGridColumn"
        Me.MessageGridColumn.Visible = True
        Me.MessageGridColumn.VisibleIndex = 0
        '
        'FolioSeriesGridColumn
        '
        Me.FolioSeriesGridColumn.Caption = "Serie"
        Me.FolioSeriesGridColumn.FieldName = "FolioSeries"
        Me.FolioSeriesGridColumn.Name = "FolioSeriesGridColumn"
        Me.FolioSeriesGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioSeriesGridColumn.OptionsColumn.AllowFocus = False
        Me.FolioSeriesGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioSeriesGridColumn.Visible = True
        Me.FolioSeriesGridColumn.VisibleIndex = 1
        '
        'FolioNumberGridColumn
        '
        Me.FolioNumberGridColumn.Caption = "Folio"
        Me.FolioNumberGridColumn.FieldName = "FolioNumber"
        Me.FolioNumberGridColumn.Name = "FolioNumberGridColumn"
        Me.FolioNumberGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioNumberGridColumn.OptionsColumn.AllowFocus = False
        Me.FolioNumberGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioNumberGridColumn.Visible = True
        Me.FolioNumberGridColumn.VisibleIndex = 2
        '
        'InvoiceDateGridColumn
        '
        Me.InvoiceDateGridColumn.Caption = "Fecha"
        Me.InvoiceDateGridColumn.FieldName = "InvoiceDate"
        Me.InvoiceDateGridColumn.Name = "InvoiceDateGridColumn"
        Me.InvoiceDateGridColumn.OptionsColumn.AllowEdit = False
        Me.InvoiceDateGridColumn.OptionsColumn.AllowFocus = False
        Me.InvoiceDateGridColumn.OptionsColumn.ReadOnly = True
        Me.InvoiceDateGridColumn.Visible = True
        Me.InvoiceDateGridColumn.VisibleIndex = 3
        '
        'Cve_BloqGridColumn
        '
        Me.Cve_BloqGridColumn.Caption = "Book Origen"
        Me.Cve_BloqGridColumn.FieldName = "CVE_BLOQ"
        Me.Cve_BloqGridColumn.Name = "Cve_BloqGridColumn"
        Me.Cve_BloqGridColumn.OptionsColumn.AllowEdit = False
        Me.Cve_BloqGridColumn.OptionsColumn.AllowFocus = False
        Me.Cve_BloqGridColumn.OptionsColumn.ReadOnly = True
        Me.Cve_BloqGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.Cve_BloqGridColumn.Visible = True
        Me.Cve_BloqGridColumn.VisibleIndex = 4
        '
        'Num_DocGridColumn
        '
        Me.Num_DocGridColumn.Caption = "Documento"
        Me.Num_DocGridColumn.FieldName = "NUM_DOC"
        Me.Num_DocGridColumn.Name = "Num_DocGridColumn"
        Me.Num_DocGridColumn.OptionsColumn.AllowEdit = False
        Me.Num_DocGridColumn.OptionsColumn.AllowFocus = False
        Me.Num_DocGridColumn.OptionsColumn.ReadOnly = True
        Me.Num_DocGridColumn.Visible = True
        Me.Num_DocGridColumn.VisibleIndex = 5
        '
        'OperationTypeGridColumn
        '
        Me.OperationTypeGridColumn.Caption = "T. de Operación"
        Me.OperationTypeGridColumn.FieldName = "OperationType"
        Me.OperationTypeGridColumn.Name = "OperationTypeGridColumn"
        Me.OperationTypeGridColumn.OptionsColumn.AllowEdit = False
        Me.OperationTypeGridColumn.OptionsColumn.AllowFocus = False
        Me.OperationTypeGridColumn.OptionsColumn.ReadOnly = True
        Me.OperationTypeGridColumn.Visible = True
        Me.OperationTypeGridColumn.VisibleIndex = 6
        '
        'OperationBookIdGridColumn
        '
        Me.OperationBookIdGridColumn.Caption = "Book ID"
        Me.OperationBookIdGridColumn.FieldName = "OperationBookId"
        Me.OperationBookIdGridColumn.Name = "OperationBookIdGridColumn"
        Me.OperationBookIdGridColumn.OptionsColumn.AllowEdit = False
        Me.OperationBookIdGridColumn.OptionsColumn.AllowFocus = False
        Me.OperationBookIdGridColumn.OptionsColumn.ReadOnly = True
        Me.OperationBookIdGridColumn.Visible = True
        Me.OperationBookIdGridColumn.VisibleIndex = 7
        '
        'IsCancelledGridColumn
        '
        Me.IsCancelledGridColumn.Caption = "Cancelado"
        Me.IsCancelledGridColumn.FieldName = "IsCancelled"
        Me.IsCancelledGridColumn.Name = "IsCancelledGridColumn"
        Me.IsCancelledGridColumn.OptionsColumn.AllowEdit = False
        Me.IsCancelledGridColumn.OptionsColumn.AllowFocus = False
        Me.IsCancelledGridColumn.OptionsColumn.ReadOnly = True
        Me.IsCancelledGridColumn.Visible = True
        Me.IsCancelledGridColumn.VisibleIndex = 8
        '
        'CancelledOnGridColumn
        '
        Me.CancelledOnGridColumn.Caption = "F. Cancelación"
        Me.CancelledOnGridColumn.FieldName = "CancelledOn"
        Me.CancelledOnGridColumn.Name = "CancelledOnGridColumn"
        Me.CancelledOnGridColumn.OptionsColumn.AllowEdit = False
        Me.CancelledOnGridColumn.OptionsColumn.AllowFocus = False
        Me.CancelledOnGridColumn.OptionsColumn.ReadOnly = True
        Me.CancelledOnGridColumn.Visible = True
        Me.CancelledOnGridColumn.VisibleIndex = 9
        '
        'ReceptorRFCGridColumn
        '
        Me.ReceptorRFCGridColumn.Caption = "Receptor RFC"
        Me.ReceptorRFCGridColumn.FieldName = "ReceptorRFC"
        Me.ReceptorRFCGridColumn.Name = "ReceptorRFCGridColumn"
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorRFCGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorRFCGridColumn.Visible = True
        Me.ReceptorRFCGridColumn.VisibleIndex = 10
        '
        'ReceptorNameGridColumn
        '
        Me.ReceptorNameGridColumn.Caption = "Receptor Nombre"
        Me.ReceptorNameGridColumn.FieldName = "ReceptorName"
        Me.ReceptorNameGridColumn.Name = "ReceptorNameGridColumn"
        Me.ReceptorNameGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorNameGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorNameGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorNameGridColumn.Visible = True
        Me.ReceptorNameGridColumn.VisibleIndex = 11
        '
        'SubTotalGridColumn
        '
        Me.SubTotalGridColumn.Caption = "SubTotal"
        Me.SubTotalGridColumn.FieldName = "SubTotal"
        Me.SubTotalGridColumn.Name = "SubTotalGridColumn"
        Me.SubTotalGridColumn.OptionsColumn.AllowEdit = False
        Me.SubTotalGridColumn.OptionsColumn.AllowFocus = False
        Me.SubTotalGridColumn.OptionsColumn.ReadOnly = True
        Me.SubTotalGridColumn.Visible = True
        Me.SubTotalGridColumn.VisibleIndex = 12
        '
        'IVAGridColumn
        '
        Me.IVAGridColumn.Caption = "IVA"
        Me.IVAGridColumn.FieldName = "IVA"
        Me.IVAGridColumn.Name = "IVAGridColumn"
        Me.IVAGridColumn.OptionsColumn.AllowEdit = False
        Me.IVAGridColumn.OptionsColumn.AllowFocus = False
        Me.IVAGridColumn.OptionsColumn.ReadOnly = True
        Me.IVAGridColumn.Visible = True
        Me.IVAGridColumn.VisibleIndex = 13
        '
        'TotalGridColumn
        '
        Me.TotalGridColumn.Caption = "Total"
        Me.TotalGridColumn.FieldName = "Total"
        Me.TotalGridColumn.Name = "TotalGridColumn"
        Me.TotalGridColumn.OptionsColumn.AllowEdit = False
        Me.TotalGridColumn.OptionsColumn.AllowFocus = False
        Me.TotalGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalGridColumn.Visible = True
        Me.TotalGridColumn.VisibleIndex = 14
        '
        'UUIDGridColumn
        '
        Me.UUIDGridColumn.Caption = "UUID"
        Me.UUIDGridColumn.FieldName = "UUID"
        Me.UUIDGridColumn.Name = "UUIDGridColumn"
        Me.UUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.UUIDGridColumn.OptionsColumn.AllowFocus = False
        Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.UUIDGridColumn.Visible = True
        Me.UUIDGridColumn.VisibleIndex = 15
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "F. Timbrado"
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 16
        '
        'benumAnio
        '
        Me.benumAnio.Caption = "anio"
        Me.benumAnio.Edit = Nothing
        Me.benumAnio.Id = 6
        Me.benumAnio.Name = "benumAnio"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "Año:"
        Me.BarStaticItem1.Id = 5
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'xFEC510011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.FacturasNoEnviadasGridControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC510011"
        Me.Text = "Facturas No Enviadas a Proyecto Concentrador"
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemFontEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasNoEnviadasGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Public WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Public WithEvents TopMenuBar As DevExpress.XtraBars.Bar
    Public WithEvents BottomStatusBar As DevExpress.XtraBars.Bar
    Public WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents ProgressRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Public WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SelectAllRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Public WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents ProyectoBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents FacturasNoEnviadasGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Cve_BloqGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Num_DocGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioSeriesGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioNumberGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents InvoiceDateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationTypeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationBookIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IsCancelledGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelledOnGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SubTotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IVAGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaTimbradoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarEditItemAnio As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents benumAnio As DevExpress.XtraBars.BarEditItem
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents RepositoryItemFontEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemFontEdit
    Friend WithEvents BarStaticItemAnio As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarStaticItemMes As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents RepositoryItemTextEdit7 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit8 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents BarEditItemMes As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents BarButtonItemBuscar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MessageGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
