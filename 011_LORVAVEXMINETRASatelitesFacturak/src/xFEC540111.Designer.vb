Partial Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC540111))
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem16 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem18 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem19 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem20 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem21 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem21 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem22 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem22 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem34 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem35 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem23 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem36 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.PagosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RelGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PFechaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PImporteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PFolioSeriesGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PBookIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioNumberGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PUUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cxcFolioPolizaP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cxcFolioPolizaCancP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PIsCancelledGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PIsCancelledRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.InvoicesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.InvoicesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.USUARIOGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ULTIMOUSRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEmail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaTimbradoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsCancelledRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnCancelledOnSAT = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsCancelledSATRepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnEstatusCancelacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCxcFolioPoliza = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCxcFolioPolizaCanc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoOrden = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoRemision = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CurrencyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CashGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsInZalrevikGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUltimoUSR = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsCancelledInZalrevikGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SaldoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LiquidadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LiquidadoRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.OperacionIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationBookIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnECancelacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.FilterPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.MonthComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MonthLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.YearSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.YearLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SearchSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.GeneralRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.VerFacturasANIOBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FactPendxPagarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneraPolizasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XMLViewerBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VerPDFFileBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagarFacturaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FilterBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OtherToolsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ExportWordBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PagosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIsCancelledRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvoicesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvoicesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IsCancelledRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IsCancelledSATRepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LiquidadoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterPanelControl.SuspendLayout()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.XMLViewerBarButtonItem, Me.ExportExcelBarButtonItem, Me.ExportXMLBarButtonItem, Me.ExportPDFBarButtonItem, Me.FilterBarButtonItem, Me.PrintBarButtonItem, Me.ExportWordBarButtonItem, Me.PreviewBarButtonItem, Me.VerPDFFileBarButtonItem, Me.PagarFacturaBarButtonItem, Me.VerFacturasANIOBarButtonItem, Me.FactPendxPagarBarButtonItem, Me.GeneraPolizasBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 37
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(1360, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.InvoicesGridControl)
        Me.ClientPanel.Controls.Add(Me.FilterPanelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1360, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "isat.png")
        '
        'PagosGridView
        '
        Me.PagosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.RelGridColumn, Me.PIdGridColumn, Me.PFechaGridColumn, Me.PImporteGridColumn, Me.PFolioSeriesGridColumn, Me.PBookIdGridColumn, Me.FolioNumberGridColumn, Me.PUUIDGridColumn, Me.cxcFolioPolizaP, Me.cxcFolioPolizaCancP, Me.PIsCancelledGridColumn})
        Me.PagosGridView.GridControl = Me.InvoicesGridControl
        Me.PagosGridView.Name = "PagosGridView"
        Me.PagosGridView.OptionsView.ShowGroupPanel = False
        '
        'RelGridColumn
        '
        Me.RelGridColumn.Caption = "UUIDRel"
        Me.RelGridColumn.FieldName = "UUID"
        Me.RelGridColumn.Name = "RelGridColumn"
        Me.RelGridColumn.Width = 300
        '
        'PIdGridColumn
        '
        Me.PIdGridColumn.Caption = "Id"
        Me.PIdGridColumn.FieldName = "NUM_DOC"
        Me.PIdGridColumn.Name = "PIdGridColumn"
        '
        'PFechaGridColumn
        '
        Me.PFechaGridColumn.Caption = "Fecha"
        Me.PFechaGridColumn.FieldName = "PFecha"
        Me.PFechaGridColumn.Name = "PFechaGridColumn"
        Me.PFechaGridColumn.OptionsColumn.AllowEdit = False
        Me.PFechaGridColumn.OptionsColumn.ReadOnly = True
        Me.PFechaGridColumn.Visible = True
        Me.PFechaGridColumn.VisibleIndex = 1
        Me.PFechaGridColumn.Width = 158
        '
        'PImporteGridColumn
        '
        Me.PImporteGridColumn.Caption = "Importe"
        Me.PImporteGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.PImporteGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PImporteGridColumn.FieldName = "PImporte"
        Me.PImporteGridColumn.Name = "PImporteGridColumn"
        Me.PImporteGridColumn.OptionsColumn.AllowEdit = False
        Me.PImporteGridColumn.OptionsColumn.ReadOnly = True
        Me.PImporteGridColumn.Visible = True
        Me.PImporteGridColumn.VisibleIndex = 2
        Me.PImporteGridColumn.Width = 144
        '
        'PFolioSeriesGridColumn
        '
        Me.PFolioSeriesGridColumn.Caption = "Serie"
        Me.PFolioSeriesGridColumn.FieldName = "FolioSeries"
        Me.PFolioSeriesGridColumn.Name = "PFolioSeriesGridColumn"
        Me.PFolioSeriesGridColumn.OptionsColumn.AllowEdit = False
        Me.PFolioSeriesGridColumn.OptionsColumn.AllowFocus = False
        Me.PFolioSeriesGridColumn.OptionsColumn.ReadOnly = True
        Me.PFolioSeriesGridColumn.Visible = True
        Me.PFolioSeriesGridColumn.VisibleIndex = 3
        Me.PFolioSeriesGridColumn.Width = 126
        '
        'PBookIdGridColumn
        '
        Me.PBookIdGridColumn.Caption = "GridColumn1"
        Me.PBookIdGridColumn.FieldName = "BookId"
        Me.PBookIdGridColumn.Name = "PBookIdGridColumn"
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
        Me.FolioNumberGridColumn.VisibleIndex = 4
        Me.FolioNumberGridColumn.Width = 120
        '
        'PUUIDGridColumn
        '
        Me.PUUIDGridColumn.Caption = "UUID"
        Me.PUUIDGridColumn.FieldName = "PUUID"
        Me.PUUIDGridColumn.Name = "PUUIDGridColumn"
        Me.PUUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.PUUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.PUUIDGridColumn.Visible = True
        Me.PUUIDGridColumn.VisibleIndex = 0
        Me.PUUIDGridColumn.Width = 336
        '
        'cxcFolioPolizaP
        '
        Me.cxcFolioPolizaP.Caption = "FolioPoliza"
        Me.cxcFolioPolizaP.FieldName = "cxcFolioPoliza"
        Me.cxcFolioPolizaP.Name = "cxcFolioPolizaP"
        Me.cxcFolioPolizaP.OptionsColumn.AllowEdit = False
        Me.cxcFolioPolizaP.Visible = True
        Me.cxcFolioPolizaP.VisibleIndex = 5
        Me.cxcFolioPolizaP.Width = 133
        '
        'cxcFolioPolizaCancP
        '
        Me.cxcFolioPolizaCancP.Caption = "FolioPolizaCanc"
        Me.cxcFolioPolizaCancP.FieldName = "cxcFolioPolizaCanc"
        Me.cxcFolioPolizaCancP.Name = "cxcFolioPolizaCancP"
        Me.cxcFolioPolizaCancP.OptionsColumn.AllowEdit = False
        Me.cxcFolioPolizaCancP.Visible = True
        Me.cxcFolioPolizaCancP.VisibleIndex = 6
        Me.cxcFolioPolizaCancP.Width = 175
        '
        'PIsCancelledGridColumn
        '
        Me.PIsCancelledGridColumn.Caption = "Cancelado"
        Me.PIsCancelledGridColumn.ColumnEdit = Me.PIsCancelledRepositoryItemCheckEdit
        Me.PIsCancelledGridColumn.FieldName = "IsCancelled"
        Me.PIsCancelledGridColumn.Name = "PIsCancelledGridColumn"
        Me.PIsCancelledGridColumn.OptionsColumn.AllowEdit = False
        Me.PIsCancelledGridColumn.OptionsColumn.ReadOnly = True
        Me.PIsCancelledGridColumn.Visible = True
        Me.PIsCancelledGridColumn.VisibleIndex = 7
        Me.PIsCancelledGridColumn.Width = 150
        '
        'PIsCancelledRepositoryItemCheckEdit
        '
        Me.PIsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.PIsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.PIsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.PIsCancelledRepositoryItemCheckEdit.Name = "PIsCancelledRepositoryItemCheckEdit"
        '
        'InvoicesGridControl
        '
        Me.InvoicesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.PagosGridView
        GridLevelNode1.RelationName = "Pagos"
        Me.InvoicesGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.InvoicesGridControl.Location = New System.Drawing.Point(0, 27)
        Me.InvoicesGridControl.MainView = Me.InvoicesGridView
        Me.InvoicesGridControl.Name = "InvoicesGridControl"
        Me.InvoicesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.IsCancelledRepositoryItemCheckEdit, Me.IsCancelledSATRepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit1, Me.LiquidadoRepositoryItemCheckEdit, Me.PIsCancelledRepositoryItemCheckEdit})
        Me.InvoicesGridControl.Size = New System.Drawing.Size(1360, 391)
        Me.InvoicesGridControl.TabIndex = 9
        Me.InvoicesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.InvoicesGridView, Me.PagosGridView})
        '
        'InvoicesGridView
        '
        Me.InvoicesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.USUARIOGridColumn, Me.ULTIMOUSRGridColumn, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnCancelledOnSAT, Me.GridColumnEstatusCancelacion, Me.GridColumnCxcFolioPoliza, Me.GridColumnCxcFolioPolizaCanc, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnNoOrden, Me.GridColumnNoRemision, Me.CurrencyGridColumn, Me.CashGridColumn, Me.IsInZalrevikGridColumn, Me.GridColumnUltimoUSR, Me.IsCancelledInZalrevikGridColumn, Me.SaldoGridColumn, Me.LiquidadoGridColumn, Me.OperacionIdGridColumn, Me.OperationBookIdGridColumn, Me.GridColumnECancelacion})
        Me.InvoicesGridView.CustomizationFormBounds = New System.Drawing.Rectangle(607, 480, 216, 183)
        Me.InvoicesGridView.GridControl = Me.InvoicesGridControl
        Me.InvoicesGridView.GroupPanelText = "Arrastre la columna por la que desea agrupar."
        Me.InvoicesGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", Me.GridColumnSubtotal, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", Me.GridColumnIva, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.GridColumnTotal, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsInZalrevik", Me.IsInZalrevikGridColumn, "")})
        Me.InvoicesGridView.Name = "InvoicesGridView"
        Me.InvoicesGridView.OptionsView.ColumnAutoWidth = False
        Me.InvoicesGridView.OptionsView.ShowFooter = True
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        '
        'USUARIOGridColumn
        '
        Me.USUARIOGridColumn.Caption = "Creo"
        Me.USUARIOGridColumn.FieldName = "USUARIO"
        Me.USUARIOGridColumn.Name = "USUARIOGridColumn"
        Me.USUARIOGridColumn.OptionsColumn.AllowEdit = False
        Me.USUARIOGridColumn.Visible = True
        Me.USUARIOGridColumn.VisibleIndex = 1
        '
        'ULTIMOUSRGridColumn
        '
        Me.ULTIMOUSRGridColumn.Caption = "Timbró"
        Me.ULTIMOUSRGridColumn.FieldName = "ULTIMOUSR"
        Me.ULTIMOUSRGridColumn.Name = "ULTIMOUSRGridColumn"
        Me.ULTIMOUSRGridColumn.OptionsColumn.AllowEdit = False
        Me.ULTIMOUSRGridColumn.Visible = True
        Me.ULTIMOUSRGridColumn.VisibleIndex = 2
        '
        'GridColumnEmail
        '
        Me.GridColumnEmail.Caption = "Email"
        Me.GridColumnEmail.FieldName = "Email"
        Me.GridColumnEmail.Name = "GridColumnEmail"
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
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 3
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 4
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
        Me.UUIDGridColumn.VisibleIndex = 5
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "G"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 6
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "Fecha Timbrado"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 7
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 8
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 9
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 10
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 11
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 12
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "EstatusCancelado"
        Me.GridColumnCancelado.ColumnEdit = Me.IsCancelledRepositoryItemCheckEdit
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        '
        'IsCancelledRepositoryItemCheckEdit
        '
        Me.IsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.IsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit"
        '
        'GridColumnCancelledOnSAT
        '
        Me.GridColumnCancelledOnSAT.Caption = "CanceladoSAT"
        Me.GridColumnCancelledOnSAT.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.GridColumnCancelledOnSAT.FieldName = "isCancelledSAT"
        Me.GridColumnCancelledOnSAT.Name = "GridColumnCancelledOnSAT"
        Me.GridColumnCancelledOnSAT.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelledOnSAT.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelledOnSAT.Visible = True
        Me.GridColumnCancelledOnSAT.VisibleIndex = 13
        '
        'IsCancelledSATRepositoryItemCheckEdit1
        '
        Me.IsCancelledSATRepositoryItemCheckEdit1.AutoHeight = False
        Me.IsCancelledSATRepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.IsCancelledSATRepositoryItemCheckEdit1.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.IsCancelledSATRepositoryItemCheckEdit1.Name = "IsCancelledSATRepositoryItemCheckEdit1"
        '
        'GridColumnEstatusCancelacion
        '
        Me.GridColumnEstatusCancelacion.Caption = "EstatusCancelación"
        Me.GridColumnEstatusCancelacion.FieldName = "eCancelacion"
        Me.GridColumnEstatusCancelacion.Name = "GridColumnEstatusCancelacion"
        Me.GridColumnEstatusCancelacion.OptionsColumn.AllowEdit = False
        Me.GridColumnEstatusCancelacion.OptionsColumn.ReadOnly = True
        Me.GridColumnEstatusCancelacion.Visible = True
        Me.GridColumnEstatusCancelacion.VisibleIndex = 14
        '
        'GridColumnCxcFolioPoliza
        '
        Me.GridColumnCxcFolioPoliza.Caption = "cxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.FieldName = "cxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.Name = "GridColumnCxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.OptionsColumn.AllowEdit = False
        Me.GridColumnCxcFolioPoliza.OptionsColumn.ReadOnly = True
        Me.GridColumnCxcFolioPoliza.Visible = True
        Me.GridColumnCxcFolioPoliza.VisibleIndex = 16
        '
        'GridColumnCxcFolioPolizaCanc
        '
        Me.GridColumnCxcFolioPolizaCanc.Caption = "cxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.FieldName = "cxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.Name = "GridColumnCxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.AllowEdit = False
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.AllowFocus = False
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.ReadOnly = True
        Me.GridColumnCxcFolioPolizaCanc.Visible = True
        Me.GridColumnCxcFolioPolizaCanc.VisibleIndex = 17
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.ReadOnly = True
        '
        'GridColumnNoControl
        '
        Me.GridColumnNoControl.Caption = "No. Control"
        Me.GridColumnNoControl.FieldName = "NoControl"
        Me.GridColumnNoControl.Name = "GridColumnNoControl"
        Me.GridColumnNoControl.OptionsColumn.AllowEdit = False
        Me.GridColumnNoControl.OptionsColumn.ReadOnly = True
        '
        'GridColumnNoOrden
        '
        Me.GridColumnNoOrden.Caption = "No. Orden"
        Me.GridColumnNoOrden.FieldName = "NoDeOrden"
        Me.GridColumnNoOrden.Name = "GridColumnNoOrden"
        Me.GridColumnNoOrden.OptionsColumn.AllowEdit = False
        Me.GridColumnNoOrden.OptionsColumn.ReadOnly = True
        '
        'GridColumnNoRemision
        '
        Me.GridColumnNoRemision.Caption = "No. Remision"
        Me.GridColumnNoRemision.FieldName = "NoRemision"
        Me.GridColumnNoRemision.Name = "GridColumnNoRemision"
        Me.GridColumnNoRemision.OptionsColumn.AllowEdit = False
        Me.GridColumnNoRemision.OptionsColumn.ReadOnly = True
        '
        'CurrencyGridColumn
        '
        Me.CurrencyGridColumn.Caption = "Moneda"
        Me.CurrencyGridColumn.FieldName = "Moneda"
        Me.CurrencyGridColumn.Name = "CurrencyGridColumn"
        Me.CurrencyGridColumn.OptionsColumn.AllowEdit = False
        Me.CurrencyGridColumn.OptionsColumn.ReadOnly = True
        '
        'CashGridColumn
        '
        Me.CashGridColumn.Caption = "Tipo de Cambio"
        Me.CashGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.CashGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.CashGridColumn.FieldName = "Paridad"
        Me.CashGridColumn.Name = "CashGridColumn"
        Me.CashGridColumn.OptionsColumn.AllowEdit = False
        Me.CashGridColumn.OptionsColumn.ReadOnly = True
        '
        'IsInZalrevikGridColumn
        '
        Me.IsInZalrevikGridColumn.Caption = "En Zalrevik"
        Me.IsInZalrevikGridColumn.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.IsInZalrevikGridColumn.FieldName = "IsInZalrevik"
        Me.IsInZalrevikGridColumn.Name = "IsInZalrevikGridColumn"
        Me.IsInZalrevikGridColumn.OptionsColumn.AllowEdit = False
        Me.IsInZalrevikGridColumn.OptionsColumn.ReadOnly = True
        Me.IsInZalrevikGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsInZalrevik", "{0:c2}")})
        Me.IsInZalrevikGridColumn.Visible = True
        Me.IsInZalrevikGridColumn.VisibleIndex = 15
        '
        'GridColumnUltimoUSR
        '
        Me.GridColumnUltimoUSR.Caption = "UltimoUSR"
        Me.GridColumnUltimoUSR.FieldName = "UltimoUsr"
        Me.GridColumnUltimoUSR.Name = "GridColumnUltimoUSR"
        '
        'IsCancelledInZalrevikGridColumn
        '
        Me.IsCancelledInZalrevikGridColumn.Caption = "Cancelado en Zalrevik"
        Me.IsCancelledInZalrevikGridColumn.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.IsCancelledInZalrevikGridColumn.FieldName = "IsCancelledInZalrevik"
        Me.IsCancelledInZalrevikGridColumn.Name = "IsCancelledInZalrevikGridColumn"
        Me.IsCancelledInZalrevikGridColumn.OptionsColumn.AllowEdit = False
        Me.IsCancelledInZalrevikGridColumn.OptionsColumn.ReadOnly = True
        Me.IsCancelledInZalrevikGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsCancelledInZalrevik", "{0:c2}")})
        Me.IsCancelledInZalrevikGridColumn.Visible = True
        Me.IsCancelledInZalrevikGridColumn.VisibleIndex = 18
        '
        'SaldoGridColumn
        '
        Me.SaldoGridColumn.Caption = "Saldo"
        Me.SaldoGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.SaldoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SaldoGridColumn.FieldName = "Saldo"
        Me.SaldoGridColumn.Name = "SaldoGridColumn"
        Me.SaldoGridColumn.OptionsColumn.AllowEdit = False
        Me.SaldoGridColumn.OptionsColumn.ReadOnly = True
        Me.SaldoGridColumn.Visible = True
        Me.SaldoGridColumn.VisibleIndex = 19
        '
        'LiquidadoGridColumn
        '
        Me.LiquidadoGridColumn.Caption = "Liquidado"
        Me.LiquidadoGridColumn.ColumnEdit = Me.LiquidadoRepositoryItemCheckEdit
        Me.LiquidadoGridColumn.FieldName = "Liquidado"
        Me.LiquidadoGridColumn.Name = "LiquidadoGridColumn"
        Me.LiquidadoGridColumn.OptionsColumn.AllowEdit = False
        Me.LiquidadoGridColumn.OptionsColumn.ReadOnly = True
        Me.LiquidadoGridColumn.Visible = True
        Me.LiquidadoGridColumn.VisibleIndex = 20
        '
        'LiquidadoRepositoryItemCheckEdit
        '
        Me.LiquidadoRepositoryItemCheckEdit.AutoHeight = False
        Me.LiquidadoRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Warning
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Disable
        Me.LiquidadoRepositoryItemCheckEdit.Name = "LiquidadoRepositoryItemCheckEdit"
        '
        'OperacionIdGridColumn
        '
        Me.OperacionIdGridColumn.Caption = "ComprobanteId"
        Me.OperacionIdGridColumn.FieldName = "OperationId"
        Me.OperacionIdGridColumn.Name = "OperacionIdGridColumn"
        '
        'OperationBookIdGridColumn
        '
        Me.OperationBookIdGridColumn.Caption = "OperationBookId"
        Me.OperationBookIdGridColumn.FieldName = "OperationBookId"
        Me.OperationBookIdGridColumn.Name = "OperationBookIdGridColumn"
        '
        'GridColumnECancelacion
        '
        Me.GridColumnECancelacion.Caption = "EstatusCancelacion"
        Me.GridColumnECancelacion.FieldName = "EstatusCancelacion"
        Me.GridColumnECancelacion.Name = "GridColumnECancelacion"
        Me.GridColumnECancelacion.OptionsColumn.ReadOnly = True
        Me.GridColumnECancelacion.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit1.DisplayValueChecked = "1"
        Me.RepositoryItemCheckEdit1.DisplayValueGrayed = "2"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Symbol Up 2.png")
        Me.LargeImage.Images.SetKeyName(6, "XML Data 1_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Copy.png")
        Me.LargeImage.Images.SetKeyName(8, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(9, "iconoxml.jpg")
        Me.LargeImage.Images.SetKeyName(10, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(11, "Help.png")
        Me.LargeImage.Images.SetKeyName(12, "Printing-and-Publishing.png")
        Me.LargeImage.Images.SetKeyName(13, "Filter.png")
        Me.LargeImage.Images.SetKeyName(14, "Printer 2.png")
        Me.LargeImage.Images.SetKeyName(15, "1373486328_Microsoft Office 2007 Word.png")
        Me.LargeImage.Images.SetKeyName(16, "Calender New.png")
        Me.LargeImage.Images.SetKeyName(17, "Excel.png")
        Me.LargeImage.Images.SetKeyName(18, "Printer.png")
        Me.LargeImage.Images.SetKeyName(19, "Search.png")
        Me.LargeImage.Images.SetKeyName(20, "1383960032_Word_alt_1.png")
        Me.LargeImage.Images.SetKeyName(21, "1383959910_application-xml.png")
        Me.LargeImage.Images.SetKeyName(22, "1383959951_ACP_PDF 2_file_document.png")
        Me.LargeImage.Images.SetKeyName(23, "zalrevik-01.png")
        Me.LargeImage.Images.SetKeyName(24, "isat.png")
        Me.LargeImage.Images.SetKeyName(25, "Acuse.png")
        Me.LargeImage.Images.SetKeyName(26, "EDA_Icono.png")
        Me.LargeImage.Images.SetKeyName(27, "Check Check .png")
        Me.LargeImage.Images.SetKeyName(28, "Factoraje.png")
        Me.LargeImage.Images.SetKeyName(29, "Documents Configuration.png")
        Me.LargeImage.Images.SetKeyName(30, "Documents Timestamp.png")
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(480, 119)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(126, 121)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 11
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'FilterPanelControl
        '
        Me.FilterPanelControl.Controls.Add(Me.MonthComboBoxEdit)
        Me.FilterPanelControl.Controls.Add(Me.MonthLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.YearSpinEdit)
        Me.FilterPanelControl.Controls.Add(Me.YearLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.SearchSimpleButton)
        Me.FilterPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.FilterPanelControl.Name = "FilterPanelControl"
        Me.FilterPanelControl.Size = New System.Drawing.Size(1360, 27)
        Me.FilterPanelControl.TabIndex = 10
        '
        'MonthComboBoxEdit
        '
        Me.MonthComboBoxEdit.Location = New System.Drawing.Point(150, 2)
        Me.MonthComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MonthComboBoxEdit.Name = "MonthComboBoxEdit"
        Me.MonthComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down)})
        Me.MonthComboBoxEdit.Properties.Items.AddRange(New Object() {"", "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio"})
        Me.MonthComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.MonthComboBoxEdit.Size = New System.Drawing.Size(100, 20)
        Me.MonthComboBoxEdit.TabIndex = 6
        '
        'MonthLabelControl
        '
        Me.MonthLabelControl.Enabled = False
        Me.MonthLabelControl.Location = New System.Drawing.Point(123, 6)
        Me.MonthLabelControl.Name = "MonthLabelControl"
        Me.MonthLabelControl.Size = New System.Drawing.Size(23, 13)
        Me.MonthLabelControl.TabIndex = 5
        Me.MonthLabelControl.Text = "Mes:"
        Me.MonthLabelControl.Visible = False
        '
        'YearSpinEdit
        '
        Me.YearSpinEdit.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Location = New System.Drawing.Point(41, 2)
        Me.YearSpinEdit.MenuManager = Me.RibbonControl
        Me.YearSpinEdit.Name = "YearSpinEdit"
        Me.YearSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.IsFloatValue = False
        Me.YearSpinEdit.Properties.Mask.EditMask = "N00"
        Me.YearSpinEdit.Properties.MaxLength = 4
        Me.YearSpinEdit.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.YearSpinEdit.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Properties.ReadOnly = True
        Me.YearSpinEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.YearSpinEdit.Size = New System.Drawing.Size(61, 20)
        Me.YearSpinEdit.TabIndex = 4
        '
        'YearLabelControl
        '
        Me.YearLabelControl.Location = New System.Drawing.Point(12, 6)
        Me.YearLabelControl.Name = "YearLabelControl"
        Me.YearLabelControl.Size = New System.Drawing.Size(23, 13)
        Me.YearLabelControl.TabIndex = 3
        Me.YearLabelControl.Text = "Año:"
        '
        'SearchSimpleButton
        '
        Me.SearchSimpleButton.Enabled = False
        Me.SearchSimpleButton.Location = New System.Drawing.Point(268, 1)
        Me.SearchSimpleButton.Name = "SearchSimpleButton"
        Me.SearchSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.SearchSimpleButton.TabIndex = 2
        Me.SearchSimpleButton.Text = "Buscar"
        Me.SearchSimpleButton.Visible = False
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.GeneralRibbonPageGroup, Me.RibbonPageGroup1, Me.OtherToolsRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'GeneralRibbonPageGroup
        '
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.VerFacturasANIOBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.FactPendxPagarBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.GeneraPolizasBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.XMLViewerBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.VerPDFFileBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.PagarFacturaBarButtonItem)
        Me.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup"
        Me.GeneralRibbonPageGroup.Text = "General"
        '
        'VerFacturasANIOBarButtonItem
        '
        Me.VerFacturasANIOBarButtonItem.Caption = "Ver Facturas"
        Me.VerFacturasANIOBarButtonItem.Id = 34
        Me.VerFacturasANIOBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.VerFacturasANIOBarButtonItem.Name = "VerFacturasANIOBarButtonItem"
        ToolTipTitleItem15.Text = "Ver Facturas"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Despliega todas las facturas del año seleccionado."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem15)
        SuperToolTip5.Items.Add(ToolTipItem15)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip5.Items.Add(ToolTipTitleItem16)
        Me.VerFacturasANIOBarButtonItem.SuperTip = SuperToolTip5
        '
        'FactPendxPagarBarButtonItem
        '
        Me.FactPendxPagarBarButtonItem.Caption = "Pendientes por Pagar"
        Me.FactPendxPagarBarButtonItem.Id = 35
        Me.FactPendxPagarBarButtonItem.ImageOptions.LargeImageIndex = 30
        Me.FactPendxPagarBarButtonItem.Name = "FactPendxPagarBarButtonItem"
        ToolTipTitleItem17.Text = "Pendientes por pagar"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Permite ver solo las facturas pendientes por pagar del año seleccionado."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem17)
        SuperToolTip6.Items.Add(ToolTipItem16)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem16)
        SuperToolTip6.Items.Add(ToolTipTitleItem18)
        Me.FactPendxPagarBarButtonItem.SuperTip = SuperToolTip6
        '
        'GeneraPolizasBarButtonItem
        '
        Me.GeneraPolizasBarButtonItem.Caption = "Generar Pólizas"
        Me.GeneraPolizasBarButtonItem.Id = 36
        Me.GeneraPolizasBarButtonItem.ImageOptions.LargeImageIndex = 29
        Me.GeneraPolizasBarButtonItem.Name = "GeneraPolizasBarButtonItem"
        ToolTipTitleItem19.Text = "Generar Pólizas"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Genera un póliza adicional a todas las facturas visibles."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem19)
        SuperToolTip7.Items.Add(ToolTipItem17)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip7.Items.Add(ToolTipTitleItem20)
        Me.GeneraPolizasBarButtonItem.SuperTip = SuperToolTip7
        '
        'XMLViewerBarButtonItem
        '
        Me.XMLViewerBarButtonItem.Caption = "Ver XML"
        Me.XMLViewerBarButtonItem.Description = "Visualizar el XML de la factura seleccionada."
        Me.XMLViewerBarButtonItem.Id = 11
        Me.XMLViewerBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.XMLViewerBarButtonItem.Name = "XMLViewerBarButtonItem"
        ToolTipTitleItem21.Text = "Ver XML"
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = "Visualizar el XML de la factura seleccionada."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem21)
        SuperToolTip8.Items.Add(ToolTipItem18)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem18)
        SuperToolTip8.Items.Add(ToolTipTitleItem22)
        Me.XMLViewerBarButtonItem.SuperTip = SuperToolTip8
        Me.XMLViewerBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'VerPDFFileBarButtonItem
        '
        Me.VerPDFFileBarButtonItem.Caption = "Ver PDF"
        Me.VerPDFFileBarButtonItem.Description = "Visualizar el PDF de la factura seleccionada."
        Me.VerPDFFileBarButtonItem.Id = 24
        Me.VerPDFFileBarButtonItem.ImageOptions.LargeImageIndex = 22
        Me.VerPDFFileBarButtonItem.Name = "VerPDFFileBarButtonItem"
        '
        'PagarFacturaBarButtonItem
        '
        Me.PagarFacturaBarButtonItem.Caption = "Pagar Factura"
        Me.PagarFacturaBarButtonItem.Id = 30
        Me.PagarFacturaBarButtonItem.ImageOptions.LargeImageIndex = 27
        Me.PagarFacturaBarButtonItem.Name = "PagarFacturaBarButtonItem"
        Me.PagarFacturaBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExportExcelBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.FilterBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista previa"
        Me.PreviewBarButtonItem.Id = 21
        Me.PreviewBarButtonItem.ImageOptions.LargeImageIndex = 18
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'ExportExcelBarButtonItem
        '
        Me.ExportExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportExcelBarButtonItem.Description = "Exportar la vista actual a una hoja de Excel."
        Me.ExportExcelBarButtonItem.Id = 12
        Me.ExportExcelBarButtonItem.ImageOptions.LargeImageIndex = 17
        Me.ExportExcelBarButtonItem.Name = "ExportExcelBarButtonItem"
        ToolTipTitleItem23.Text = "Exportar a Excel"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Exportar la vista actual a una hoja de Excel."
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem23)
        SuperToolTip9.Items.Add(ToolTipItem19)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem19)
        SuperToolTip9.Items.Add(ToolTipTitleItem24)
        Me.ExportExcelBarButtonItem.SuperTip = SuperToolTip9
        '
        'FilterBarButtonItem
        '
        Me.FilterBarButtonItem.Caption = "Buscar"
        Me.FilterBarButtonItem.Description = "Muestra o esconde el renglón de filtrado rápido."
        Me.FilterBarButtonItem.Id = 16
        Me.FilterBarButtonItem.ImageOptions.LargeImageIndex = 19
        Me.FilterBarButtonItem.Name = "FilterBarButtonItem"
        ToolTipTitleItem25.Text = "Filtrar"
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = "Muestra o esconde el renglón de filtrado rápido."
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem25)
        SuperToolTip10.Items.Add(ToolTipItem20)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem20)
        SuperToolTip10.Items.Add(ToolTipTitleItem26)
        Me.FilterBarButtonItem.SuperTip = SuperToolTip10
        '
        'OtherToolsRibbonPageGroup
        '
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportWordBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportXMLBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportPDFBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.PrintBarButtonItem)
        Me.OtherToolsRibbonPageGroup.Name = "OtherToolsRibbonPageGroup"
        Me.OtherToolsRibbonPageGroup.Text = "Otras Herramientas"
        '
        'ExportWordBarButtonItem
        '
        Me.ExportWordBarButtonItem.Caption = "Exportar a Word"
        Me.ExportWordBarButtonItem.Id = 19
        Me.ExportWordBarButtonItem.ImageOptions.LargeImageIndex = 20
        Me.ExportWordBarButtonItem.Name = "ExportWordBarButtonItem"
        Me.ExportWordBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ExportXMLBarButtonItem
        '
        Me.ExportXMLBarButtonItem.Caption = "Exportar XML"
        Me.ExportXMLBarButtonItem.Description = "Exportar el xml de las facturas seleccionadas en un directorio en específico"
        Me.ExportXMLBarButtonItem.Id = 13
        Me.ExportXMLBarButtonItem.ImageOptions.LargeImageIndex = 21
        Me.ExportXMLBarButtonItem.Name = "ExportXMLBarButtonItem"
        ToolTipTitleItem31.Text = "Exportar XML"
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = "Exportar el xml de las facturas seleccionadas en un directorio en específico"
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "RalleNia"
        SuperToolTip11.Items.Add(ToolTipTitleItem31)
        SuperToolTip11.Items.Add(ToolTipItem21)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem21)
        SuperToolTip11.Items.Add(ToolTipTitleItem32)
        Me.ExportXMLBarButtonItem.SuperTip = SuperToolTip11
        Me.ExportXMLBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ExportPDFBarButtonItem
        '
        Me.ExportPDFBarButtonItem.Caption = "Exportar PDF"
        Me.ExportPDFBarButtonItem.Description = "Exportar el formato en PDF de las facturas seleccionadas en un directorio en esp" &
    "ecifico."
        Me.ExportPDFBarButtonItem.Id = 14
        Me.ExportPDFBarButtonItem.ImageOptions.LargeImageIndex = 22
        Me.ExportPDFBarButtonItem.Name = "ExportPDFBarButtonItem"
        ToolTipTitleItem33.Text = "Exportar PDF"
        ToolTipItem22.LeftIndent = 6
        ToolTipItem22.Text = "Exportar el formato en PDF de las facturas seleccionadas en un directorio en esp" &
    "ecifico."
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = "RalleNia"
        SuperToolTip12.Items.Add(ToolTipTitleItem33)
        SuperToolTip12.Items.Add(ToolTipItem22)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem22)
        SuperToolTip12.Items.Add(ToolTipTitleItem34)
        Me.ExportPDFBarButtonItem.SuperTip = SuperToolTip12
        '
        'PrintBarButtonItem
        '
        Me.PrintBarButtonItem.Caption = "Imprimir PDF"
        Me.PrintBarButtonItem.Id = 17
        Me.PrintBarButtonItem.ImageOptions.LargeImageIndex = 14
        Me.PrintBarButtonItem.Name = "PrintBarButtonItem"
        ToolTipTitleItem35.Text = "Imprimir PDF"
        ToolTipItem23.LeftIndent = 6
        ToolTipItem23.Text = "Imprimir las facturas seleccionadas en la impresora predeterminada."
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = "RalleNia"
        SuperToolTip13.Items.Add(ToolTipTitleItem35)
        SuperToolTip13.Items.Add(ToolTipItem23)
        SuperToolTip13.Items.Add(ToolTipTitleItem36)
        Me.PrintBarButtonItem.SuperTip = SuperToolTip13
        '
        'xFEC540111
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1360, 579)
        Me.DescripcionFormulario = "Formulario que permite visualizar las facturas emitidas"
        Me.FechaCreacionFormulario = New Date(2019, 5, 22, 12, 58, 23, 0)
        Me.KeyPreview = True
        Me.Name = "xFEC540111"
        Me.ProgramadorAutor = "Ing. Carlos Méndez Ruiz"
        Me.Text = "FACTURAS EMITIDAS"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PagosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIsCancelledRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvoicesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvoicesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IsCancelledRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IsCancelledSATRepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LiquidadoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterPanelControl.ResumeLayout(False)
        Me.FilterPanelControl.PerformLayout()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
