<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEP140010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP140010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.RichEditBarController1 = New DevExpress.XtraRichEdit.UI.RichEditBarController()
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.ReconstruirBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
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
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ReconstruirBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.ReconstruirGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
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
        Me.CFDXML = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WinForms.WaitForm1), True, True)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RichEditBarController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReconstruirGridView, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.LargeImageCollection.Images.SetKeyName(15, "check_24.png")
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
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.ReconstruirBarButtonItem, Me.ReconstruirBarLargeButtonItem})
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
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ReconstruirBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitBarLargeButtonItem)})
        Me.ToolsBar.OptionsBar.AllowQuickCustomization = False
        Me.ToolsBar.OptionsBar.DrawDragBorder = False
        Me.ToolsBar.OptionsBar.UseWholeRow = True
        Me.ToolsBar.Text = "Tools"
        '
        'ReconstruirBarLargeButtonItem
        '
        Me.ReconstruirBarLargeButtonItem.Caption = "Reconstruir Pre-factura"
        Me.ReconstruirBarLargeButtonItem.Id = 29
        Me.ReconstruirBarLargeButtonItem.LargeImageIndex = 4
        Me.ReconstruirBarLargeButtonItem.Name = "ReconstruirBarLargeButtonItem"
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 16
        Me.ExitBarLargeButtonItem.LargeImageIndex = 3
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Salir"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Salir de esta pantalla y regresar a la pantalla anterior."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soluciones Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ExitBarLargeButtonItem.SuperTip = SuperToolTip1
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
        Me.YearBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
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
        Me.MonthBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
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
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 122)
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
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 122)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 422)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 122)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 422)
        '
        'TitleBarStaticItem
        '
        Me.TitleBarStaticItem.Caption = "CONFIGURACION AVANZADA DE REPORTES"
        Me.TitleBarStaticItem.Id = 0
        Me.TitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.TitleBarStaticItem.LargeImageIndex = 0
        Me.TitleBarStaticItem.Name = "TitleBarStaticItem"
        Me.TitleBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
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
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 122)
        Me.GridControl1.MainView = Me.ReconstruirGridView
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(774, 395)
        Me.GridControl1.TabIndex = 10
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ReconstruirGridView})
        '
        'ReconstruirGridView
        '
        Me.ReconstruirGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnFecha, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnUsuario, Me.CFDXML, Me.BookId, Me.OperationBookId, Me.OperationId})
        Me.ReconstruirGridView.GridControl = Me.GridControl1
        Me.ReconstruirGridView.GroupPanelText = "Arrastre la columna por la que desea agrupar."
        Me.ReconstruirGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", Me.GridColumnIva, "")})
        Me.ReconstruirGridView.Name = "ReconstruirGridView"
        Me.ReconstruirGridView.OptionsView.ShowFooter = True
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
        Me.GridColumnSerie.VisibleIndex = 0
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
        Me.GridColumnFolio.VisibleIndex = 1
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
        Me.GridColumnFecha.VisibleIndex = 2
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
        Me.GridColumnRfc.VisibleIndex = 3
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
        Me.GridColumnRazonSocial.VisibleIndex = 4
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
        Me.GridColumnSubtotal.VisibleIndex = 5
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
        Me.GridColumnIva.VisibleIndex = 6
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
        Me.GridColumnTotal.VisibleIndex = 7
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.AllowFocus = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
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
        'CFDXML
        '
        Me.CFDXML.Caption = "CFDXML"
        Me.CFDXML.FieldName = "CFDXML"
        Me.CFDXML.Name = "CFDXML"
        Me.CFDXML.OptionsColumn.AllowEdit = False
        '
        'BookId
        '
        Me.BookId.Caption = "BookId"
        Me.BookId.FieldName = "BookId"
        Me.BookId.Name = "BookId"
        '
        'OperationBookId
        '
        Me.OperationBookId.Caption = "OperationBookId"
        Me.OperationBookId.FieldName = "OperationBookId"
        Me.OperationBookId.Name = "OperationBookId"
        '
        'OperationId
        '
        Me.OperationId.Caption = "OperationId"
        Me.OperationId.FieldName = "OperationId"
        Me.OperationId.Name = "OperationId"
        '
        'xFEP140010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "xFEP140010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GridControl1, 0)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RichEditBarController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReconstruirGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RichEditBarController1 As DevExpress.XtraRichEdit.UI.RichEditBarController
    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents TitleBar As DevExpress.XtraBars.Bar
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ToolsBar As DevExpress.XtraBars.Bar
    Friend WithEvents ReconstruirBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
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
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ReconstruirBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents ReconstruirGridView As DevExpress.XtraGrid.Views.Grid.GridView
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
    Friend WithEvents CFDXML As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationId As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

End Class
