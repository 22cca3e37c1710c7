Imports LORVAVEX.MINETRA.Satelites.HEB.eFacturasXMLValidator
Imports DevExpress.Utils

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC540011))
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem102 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem53 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem101 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem103 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem104 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem54 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem102 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem105 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem106 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem55 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem103 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem107 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem108 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem56 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem104 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem109 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem110 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem57 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem105 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem111 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem112 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem58 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem106 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem113 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem114 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem59 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem107 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem115 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem116 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem60 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem108 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem117 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem118 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem61 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem119 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem120 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem62 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem110 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem121 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem122 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem63 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem111 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem123 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem124 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem64 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem112 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem125 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem126 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem65 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem113 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem127 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem128 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem66 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem129 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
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
        Me.MotivoSATGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MotivoSATRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.FolioSustitucionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.FilterPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.MonthComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MonthLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.YearSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.YearLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SearchSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ViewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.GeneralRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ReSendBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CopyOperationBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RefacturacionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CancelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XMLViewerBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VerPDFFileBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VerAcuseBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BuscarXFolioBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AddAddendaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AgendarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DigitalizacionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ValidarVsSATBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagarFacturaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemFactoraje = New DevExpress.XtraBars.BarButtonItem()
        Me.CancelacionesPendientesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DetalleSaldoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DigitalizadorRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ZalrevikRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ZalrevikBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FilterBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OtherToolsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ExportWordBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemHEB = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportarAcuseBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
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
        CType(Me.MotivoSATRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ViewBarButtonItem, Me.ReSendBarButtonItem, Me.CopyOperationBarButtonItem, Me.CancelBarButtonItem, Me.XMLViewerBarButtonItem, Me.ExportExcelBarButtonItem, Me.ExportXMLBarButtonItem, Me.ExportPDFBarButtonItem, Me.AddAddendaBarButtonItem, Me.FilterBarButtonItem, Me.PrintBarButtonItem, Me.BarButtonItemHEB, Me.ExportWordBarButtonItem, Me.AgendarBarButtonItem, Me.PreviewBarButtonItem, Me.ZalrevikBarButtonItem, Me.DigitalizacionBarButtonItem, Me.VerPDFFileBarButtonItem, Me.BuscarXFolioBarButtonItem, Me.VerAcuseBarButtonItem, Me.ExportarAcuseBarButtonItem, Me.ValidarVsSATBarButtonItem, Me.PagarFacturaBarButtonItem, Me.BarButtonItemFactoraje, Me.CancelacionesPendientesBarButtonItem, Me.RefacturacionBarButtonItem, Me.DetalleSaldoBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.RibbonControl.MaxItemId = 36
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1585, 171)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.InvoicesGridControl)
        Me.ClientPanel.Controls.Add(Me.FilterPanelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 171)
        Me.ClientPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.ClientPanel.Size = New System.Drawing.Size(1585, 512)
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
        Me.PagosGridView.DetailHeight = 431
        Me.PagosGridView.GridControl = Me.InvoicesGridControl
        Me.PagosGridView.Name = "PagosGridView"
        Me.PagosGridView.OptionsView.ShowGroupPanel = False
        '
        'RelGridColumn
        '
        Me.RelGridColumn.Caption = "UUIDRel"
        Me.RelGridColumn.FieldName = "UUID"
        Me.RelGridColumn.MinWidth = 23
        Me.RelGridColumn.Name = "RelGridColumn"
        Me.RelGridColumn.Width = 350
        '
        'PIdGridColumn
        '
        Me.PIdGridColumn.Caption = "Id"
        Me.PIdGridColumn.FieldName = "NUM_DOC"
        Me.PIdGridColumn.MinWidth = 23
        Me.PIdGridColumn.Name = "PIdGridColumn"
        Me.PIdGridColumn.Width = 87
        '
        'PFechaGridColumn
        '
        Me.PFechaGridColumn.Caption = "Fecha"
        Me.PFechaGridColumn.FieldName = "PFecha"
        Me.PFechaGridColumn.MinWidth = 23
        Me.PFechaGridColumn.Name = "PFechaGridColumn"
        Me.PFechaGridColumn.OptionsColumn.AllowEdit = False
        Me.PFechaGridColumn.OptionsColumn.ReadOnly = True
        Me.PFechaGridColumn.Visible = True
        Me.PFechaGridColumn.VisibleIndex = 1
        Me.PFechaGridColumn.Width = 184
        '
        'PImporteGridColumn
        '
        Me.PImporteGridColumn.Caption = "Importe"
        Me.PImporteGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.PImporteGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PImporteGridColumn.FieldName = "PImporte"
        Me.PImporteGridColumn.MinWidth = 23
        Me.PImporteGridColumn.Name = "PImporteGridColumn"
        Me.PImporteGridColumn.OptionsColumn.AllowEdit = False
        Me.PImporteGridColumn.OptionsColumn.ReadOnly = True
        Me.PImporteGridColumn.Visible = True
        Me.PImporteGridColumn.VisibleIndex = 2
        Me.PImporteGridColumn.Width = 168
        '
        'PFolioSeriesGridColumn
        '
        Me.PFolioSeriesGridColumn.Caption = "Serie"
        Me.PFolioSeriesGridColumn.FieldName = "FolioSeries"
        Me.PFolioSeriesGridColumn.MinWidth = 23
        Me.PFolioSeriesGridColumn.Name = "PFolioSeriesGridColumn"
        Me.PFolioSeriesGridColumn.OptionsColumn.AllowEdit = False
        Me.PFolioSeriesGridColumn.OptionsColumn.AllowFocus = False
        Me.PFolioSeriesGridColumn.OptionsColumn.ReadOnly = True
        Me.PFolioSeriesGridColumn.Visible = True
        Me.PFolioSeriesGridColumn.VisibleIndex = 3
        Me.PFolioSeriesGridColumn.Width = 147
        '
        'PBookIdGridColumn
        '
        Me.PBookIdGridColumn.Caption = "GridColumn1"
        Me.PBookIdGridColumn.FieldName = "BookId"
        Me.PBookIdGridColumn.MinWidth = 23
        Me.PBookIdGridColumn.Name = "PBookIdGridColumn"
        Me.PBookIdGridColumn.Width = 87
        '
        'FolioNumberGridColumn
        '
        Me.FolioNumberGridColumn.Caption = "Folio"
        Me.FolioNumberGridColumn.FieldName = "FolioNumber"
        Me.FolioNumberGridColumn.MinWidth = 23
        Me.FolioNumberGridColumn.Name = "FolioNumberGridColumn"
        Me.FolioNumberGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioNumberGridColumn.OptionsColumn.AllowFocus = False
        Me.FolioNumberGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioNumberGridColumn.Visible = True
        Me.FolioNumberGridColumn.VisibleIndex = 4
        Me.FolioNumberGridColumn.Width = 140
        '
        'PUUIDGridColumn
        '
        Me.PUUIDGridColumn.Caption = "UUID"
        Me.PUUIDGridColumn.FieldName = "PUUID"
        Me.PUUIDGridColumn.MinWidth = 23
        Me.PUUIDGridColumn.Name = "PUUIDGridColumn"
        Me.PUUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.PUUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.PUUIDGridColumn.Visible = True
        Me.PUUIDGridColumn.VisibleIndex = 0
        Me.PUUIDGridColumn.Width = 392
        '
        'cxcFolioPolizaP
        '
        Me.cxcFolioPolizaP.Caption = "FolioPoliza"
        Me.cxcFolioPolizaP.FieldName = "cxcFolioPoliza"
        Me.cxcFolioPolizaP.MinWidth = 23
        Me.cxcFolioPolizaP.Name = "cxcFolioPolizaP"
        Me.cxcFolioPolizaP.OptionsColumn.AllowEdit = False
        Me.cxcFolioPolizaP.Visible = True
        Me.cxcFolioPolizaP.VisibleIndex = 5
        Me.cxcFolioPolizaP.Width = 155
        '
        'cxcFolioPolizaCancP
        '
        Me.cxcFolioPolizaCancP.Caption = "FolioPolizaCanc"
        Me.cxcFolioPolizaCancP.FieldName = "cxcFolioPolizaCanc"
        Me.cxcFolioPolizaCancP.MinWidth = 23
        Me.cxcFolioPolizaCancP.Name = "cxcFolioPolizaCancP"
        Me.cxcFolioPolizaCancP.OptionsColumn.AllowEdit = False
        Me.cxcFolioPolizaCancP.Visible = True
        Me.cxcFolioPolizaCancP.VisibleIndex = 6
        Me.cxcFolioPolizaCancP.Width = 204
        '
        'PIsCancelledGridColumn
        '
        Me.PIsCancelledGridColumn.Caption = "Cancelado"
        Me.PIsCancelledGridColumn.ColumnEdit = Me.PIsCancelledRepositoryItemCheckEdit
        Me.PIsCancelledGridColumn.FieldName = "IsCancelled"
        Me.PIsCancelledGridColumn.MinWidth = 23
        Me.PIsCancelledGridColumn.Name = "PIsCancelledGridColumn"
        Me.PIsCancelledGridColumn.OptionsColumn.AllowEdit = False
        Me.PIsCancelledGridColumn.OptionsColumn.ReadOnly = True
        Me.PIsCancelledGridColumn.Visible = True
        Me.PIsCancelledGridColumn.VisibleIndex = 7
        Me.PIsCancelledGridColumn.Width = 175
        '
        'PIsCancelledRepositoryItemCheckEdit
        '
        Me.PIsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.PIsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.PIsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.PIsCancelledRepositoryItemCheckEdit.Name = "PIsCancelledRepositoryItemCheckEdit"
        '
        'InvoicesGridControl
        '
        Me.InvoicesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InvoicesGridControl.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        GridLevelNode1.LevelTemplate = Me.PagosGridView
        GridLevelNode1.RelationName = "Pagos"
        Me.InvoicesGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.InvoicesGridControl.Location = New System.Drawing.Point(0, 33)
        Me.InvoicesGridControl.MainView = Me.InvoicesGridView
        Me.InvoicesGridControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.InvoicesGridControl.Name = "InvoicesGridControl"
        Me.InvoicesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.IsCancelledRepositoryItemCheckEdit, Me.IsCancelledSATRepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit1, Me.LiquidadoRepositoryItemCheckEdit, Me.PIsCancelledRepositoryItemCheckEdit, Me.MotivoSATRepositoryItemLookUpEdit})
        Me.InvoicesGridControl.Size = New System.Drawing.Size(1585, 479)
        Me.InvoicesGridControl.TabIndex = 9
        Me.InvoicesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.InvoicesGridView, Me.PagosGridView})
        '
        'InvoicesGridView
        '
        Me.InvoicesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnCancelledOnSAT, Me.GridColumnEstatusCancelacion, Me.GridColumnCxcFolioPoliza, Me.GridColumnCxcFolioPolizaCanc, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnNoOrden, Me.GridColumnNoRemision, Me.CurrencyGridColumn, Me.CashGridColumn, Me.IsInZalrevikGridColumn, Me.GridColumnUltimoUSR, Me.IsCancelledInZalrevikGridColumn, Me.SaldoGridColumn, Me.LiquidadoGridColumn, Me.OperacionIdGridColumn, Me.OperationBookIdGridColumn, Me.GridColumnECancelacion, Me.MotivoSATGridColumn, Me.FolioSustitucionGridColumn})
        Me.InvoicesGridView.CustomizationFormBounds = New System.Drawing.Rectangle(607, 480, 252, 225)
        Me.InvoicesGridView.DetailHeight = 431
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
        Me.GridColumnId.MinWidth = 23
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.Width = 87
        '
        'GridColumnEmail
        '
        Me.GridColumnEmail.Caption = "Email"
        Me.GridColumnEmail.FieldName = "Email"
        Me.GridColumnEmail.MinWidth = 23
        Me.GridColumnEmail.Name = "GridColumnEmail"
        Me.GridColumnEmail.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Email", "{0}")})
        Me.GridColumnEmail.Visible = True
        Me.GridColumnEmail.VisibleIndex = 0
        Me.GridColumnEmail.Width = 87
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.MinWidth = 23
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        Me.GridColumnSerie.Width = 87
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.MinWidth = 23
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
        Me.GridColumnFolio.Width = 87
        '
        'UUIDGridColumn
        '
        Me.UUIDGridColumn.Caption = "UUID"
        Me.UUIDGridColumn.FieldName = "UUID"
        Me.UUIDGridColumn.MinWidth = 23
        Me.UUIDGridColumn.Name = "UUIDGridColumn"
        Me.UUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.UUIDGridColumn.OptionsColumn.AllowFocus = False
        Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.UUIDGridColumn.Visible = True
        Me.UUIDGridColumn.VisibleIndex = 3
        Me.UUIDGridColumn.Width = 87
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "G"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.MinWidth = 23
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 4
        Me.GridColumnFecha.Width = 87
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "Fecha Timbrado"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.MinWidth = 23
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 5
        Me.FechaTimbradoGridColumn.Width = 87
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.MinWidth = 23
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 6
        Me.GridColumnRfc.Width = 87
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.MinWidth = 23
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 7
        Me.GridColumnRazonSocial.Width = 87
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.MinWidth = 23
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 8
        Me.GridColumnSubtotal.Width = 87
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.MinWidth = 23
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 9
        Me.GridColumnIva.Width = 87
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.MinWidth = 23
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 10
        Me.GridColumnTotal.Width = 87
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "EstatusCancelado"
        Me.GridColumnCancelado.ColumnEdit = Me.IsCancelledRepositoryItemCheckEdit
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.MinWidth = 23
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelado.Width = 87
        '
        'IsCancelledRepositoryItemCheckEdit
        '
        Me.IsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.IsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit"
        '
        'GridColumnCancelledOnSAT
        '
        Me.GridColumnCancelledOnSAT.Caption = "CanceladoSAT"
        Me.GridColumnCancelledOnSAT.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.GridColumnCancelledOnSAT.FieldName = "isCancelledSAT"
        Me.GridColumnCancelledOnSAT.MinWidth = 23
        Me.GridColumnCancelledOnSAT.Name = "GridColumnCancelledOnSAT"
        Me.GridColumnCancelledOnSAT.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelledOnSAT.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelledOnSAT.Visible = True
        Me.GridColumnCancelledOnSAT.VisibleIndex = 11
        Me.GridColumnCancelledOnSAT.Width = 87
        '
        'IsCancelledSATRepositoryItemCheckEdit1
        '
        Me.IsCancelledSATRepositoryItemCheckEdit1.AutoHeight = False
        Me.IsCancelledSATRepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.IsCancelledSATRepositoryItemCheckEdit1.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.IsCancelledSATRepositoryItemCheckEdit1.Name = "IsCancelledSATRepositoryItemCheckEdit1"
        '
        'GridColumnEstatusCancelacion
        '
        Me.GridColumnEstatusCancelacion.Caption = "EstatusCancelación"
        Me.GridColumnEstatusCancelacion.FieldName = "eCancelacion"
        Me.GridColumnEstatusCancelacion.MinWidth = 23
        Me.GridColumnEstatusCancelacion.Name = "GridColumnEstatusCancelacion"
        Me.GridColumnEstatusCancelacion.OptionsColumn.AllowEdit = False
        Me.GridColumnEstatusCancelacion.OptionsColumn.ReadOnly = True
        Me.GridColumnEstatusCancelacion.Visible = True
        Me.GridColumnEstatusCancelacion.VisibleIndex = 12
        Me.GridColumnEstatusCancelacion.Width = 87
        '
        'GridColumnCxcFolioPoliza
        '
        Me.GridColumnCxcFolioPoliza.Caption = "cxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.FieldName = "cxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.MinWidth = 23
        Me.GridColumnCxcFolioPoliza.Name = "GridColumnCxcFolioPoliza"
        Me.GridColumnCxcFolioPoliza.OptionsColumn.AllowEdit = False
        Me.GridColumnCxcFolioPoliza.OptionsColumn.ReadOnly = True
        Me.GridColumnCxcFolioPoliza.Visible = True
        Me.GridColumnCxcFolioPoliza.VisibleIndex = 16
        Me.GridColumnCxcFolioPoliza.Width = 87
        '
        'GridColumnCxcFolioPolizaCanc
        '
        Me.GridColumnCxcFolioPolizaCanc.Caption = "cxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.FieldName = "cxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.MinWidth = 23
        Me.GridColumnCxcFolioPolizaCanc.Name = "GridColumnCxcFolioPolizaCanc"
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.AllowEdit = False
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.AllowFocus = False
        Me.GridColumnCxcFolioPolizaCanc.OptionsColumn.ReadOnly = True
        Me.GridColumnCxcFolioPolizaCanc.Visible = True
        Me.GridColumnCxcFolioPolizaCanc.VisibleIndex = 17
        Me.GridColumnCxcFolioPolizaCanc.Width = 87
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.MinWidth = 23
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.ReadOnly = True
        Me.GridColumnUsuario.Width = 87
        '
        'GridColumnNoControl
        '
        Me.GridColumnNoControl.Caption = "No. Control"
        Me.GridColumnNoControl.FieldName = "NoControl"
        Me.GridColumnNoControl.MinWidth = 23
        Me.GridColumnNoControl.Name = "GridColumnNoControl"
        Me.GridColumnNoControl.OptionsColumn.AllowEdit = False
        Me.GridColumnNoControl.OptionsColumn.ReadOnly = True
        Me.GridColumnNoControl.Width = 87
        '
        'GridColumnNoOrden
        '
        Me.GridColumnNoOrden.Caption = "No. Orden"
        Me.GridColumnNoOrden.FieldName = "NoDeOrden"
        Me.GridColumnNoOrden.MinWidth = 23
        Me.GridColumnNoOrden.Name = "GridColumnNoOrden"
        Me.GridColumnNoOrden.OptionsColumn.AllowEdit = False
        Me.GridColumnNoOrden.OptionsColumn.ReadOnly = True
        Me.GridColumnNoOrden.Width = 87
        '
        'GridColumnNoRemision
        '
        Me.GridColumnNoRemision.Caption = "No. Remision"
        Me.GridColumnNoRemision.FieldName = "NoRemision"
        Me.GridColumnNoRemision.MinWidth = 23
        Me.GridColumnNoRemision.Name = "GridColumnNoRemision"
        Me.GridColumnNoRemision.OptionsColumn.AllowEdit = False
        Me.GridColumnNoRemision.OptionsColumn.ReadOnly = True
        Me.GridColumnNoRemision.Width = 87
        '
        'CurrencyGridColumn
        '
        Me.CurrencyGridColumn.Caption = "Moneda"
        Me.CurrencyGridColumn.FieldName = "Moneda"
        Me.CurrencyGridColumn.MinWidth = 23
        Me.CurrencyGridColumn.Name = "CurrencyGridColumn"
        Me.CurrencyGridColumn.OptionsColumn.AllowEdit = False
        Me.CurrencyGridColumn.OptionsColumn.ReadOnly = True
        Me.CurrencyGridColumn.Width = 87
        '
        'CashGridColumn
        '
        Me.CashGridColumn.Caption = "Tipo de Cambio"
        Me.CashGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.CashGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.CashGridColumn.FieldName = "Paridad"
        Me.CashGridColumn.MinWidth = 23
        Me.CashGridColumn.Name = "CashGridColumn"
        Me.CashGridColumn.OptionsColumn.AllowEdit = False
        Me.CashGridColumn.OptionsColumn.ReadOnly = True
        Me.CashGridColumn.Width = 87
        '
        'IsInZalrevikGridColumn
        '
        Me.IsInZalrevikGridColumn.Caption = "En Zalrevik"
        Me.IsInZalrevikGridColumn.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.IsInZalrevikGridColumn.FieldName = "IsInZalrevik"
        Me.IsInZalrevikGridColumn.MinWidth = 23
        Me.IsInZalrevikGridColumn.Name = "IsInZalrevikGridColumn"
        Me.IsInZalrevikGridColumn.OptionsColumn.AllowEdit = False
        Me.IsInZalrevikGridColumn.OptionsColumn.ReadOnly = True
        Me.IsInZalrevikGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsInZalrevik", "{0:c2}")})
        Me.IsInZalrevikGridColumn.Visible = True
        Me.IsInZalrevikGridColumn.VisibleIndex = 15
        Me.IsInZalrevikGridColumn.Width = 87
        '
        'GridColumnUltimoUSR
        '
        Me.GridColumnUltimoUSR.Caption = "UltimoUSR"
        Me.GridColumnUltimoUSR.FieldName = "UltimoUsr"
        Me.GridColumnUltimoUSR.MinWidth = 23
        Me.GridColumnUltimoUSR.Name = "GridColumnUltimoUSR"
        Me.GridColumnUltimoUSR.Width = 87
        '
        'IsCancelledInZalrevikGridColumn
        '
        Me.IsCancelledInZalrevikGridColumn.Caption = "Cancelado en Zalrevik"
        Me.IsCancelledInZalrevikGridColumn.ColumnEdit = Me.IsCancelledSATRepositoryItemCheckEdit1
        Me.IsCancelledInZalrevikGridColumn.FieldName = "IsCancelledInZalrevik"
        Me.IsCancelledInZalrevikGridColumn.MinWidth = 23
        Me.IsCancelledInZalrevikGridColumn.Name = "IsCancelledInZalrevikGridColumn"
        Me.IsCancelledInZalrevikGridColumn.OptionsColumn.AllowEdit = False
        Me.IsCancelledInZalrevikGridColumn.OptionsColumn.ReadOnly = True
        Me.IsCancelledInZalrevikGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsCancelledInZalrevik", "{0:c2}")})
        Me.IsCancelledInZalrevikGridColumn.Visible = True
        Me.IsCancelledInZalrevikGridColumn.VisibleIndex = 18
        Me.IsCancelledInZalrevikGridColumn.Width = 87
        '
        'SaldoGridColumn
        '
        Me.SaldoGridColumn.Caption = "Saldo"
        Me.SaldoGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.SaldoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SaldoGridColumn.FieldName = "Saldo"
        Me.SaldoGridColumn.MinWidth = 23
        Me.SaldoGridColumn.Name = "SaldoGridColumn"
        Me.SaldoGridColumn.OptionsColumn.AllowEdit = False
        Me.SaldoGridColumn.OptionsColumn.ReadOnly = True
        Me.SaldoGridColumn.Visible = True
        Me.SaldoGridColumn.VisibleIndex = 19
        Me.SaldoGridColumn.Width = 87
        '
        'LiquidadoGridColumn
        '
        Me.LiquidadoGridColumn.Caption = "Liquidado"
        Me.LiquidadoGridColumn.ColumnEdit = Me.LiquidadoRepositoryItemCheckEdit
        Me.LiquidadoGridColumn.FieldName = "Liquidado"
        Me.LiquidadoGridColumn.MinWidth = 23
        Me.LiquidadoGridColumn.Name = "LiquidadoGridColumn"
        Me.LiquidadoGridColumn.OptionsColumn.AllowEdit = False
        Me.LiquidadoGridColumn.OptionsColumn.ReadOnly = True
        Me.LiquidadoGridColumn.Visible = True
        Me.LiquidadoGridColumn.VisibleIndex = 20
        Me.LiquidadoGridColumn.Width = 87
        '
        'LiquidadoRepositoryItemCheckEdit
        '
        Me.LiquidadoRepositoryItemCheckEdit.AutoHeight = False
        Me.LiquidadoRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Warning
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Disable
        Me.LiquidadoRepositoryItemCheckEdit.Name = "LiquidadoRepositoryItemCheckEdit"
        '
        'OperacionIdGridColumn
        '
        Me.OperacionIdGridColumn.Caption = "ComprobanteId"
        Me.OperacionIdGridColumn.FieldName = "OperationId"
        Me.OperacionIdGridColumn.MinWidth = 23
        Me.OperacionIdGridColumn.Name = "OperacionIdGridColumn"
        Me.OperacionIdGridColumn.Width = 87
        '
        'OperationBookIdGridColumn
        '
        Me.OperationBookIdGridColumn.Caption = "OperationBookId"
        Me.OperationBookIdGridColumn.FieldName = "OperationBookId"
        Me.OperationBookIdGridColumn.MinWidth = 23
        Me.OperationBookIdGridColumn.Name = "OperationBookIdGridColumn"
        Me.OperationBookIdGridColumn.Width = 87
        '
        'GridColumnECancelacion
        '
        Me.GridColumnECancelacion.Caption = "EstatusCancelacion"
        Me.GridColumnECancelacion.FieldName = "EstatusCancelacion"
        Me.GridColumnECancelacion.MinWidth = 23
        Me.GridColumnECancelacion.Name = "GridColumnECancelacion"
        Me.GridColumnECancelacion.OptionsColumn.ReadOnly = True
        Me.GridColumnECancelacion.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumnECancelacion.Width = 87
        '
        'MotivoSATGridColumn
        '
        Me.MotivoSATGridColumn.Caption = "Motivo Cancelación SAT"
        Me.MotivoSATGridColumn.ColumnEdit = Me.MotivoSATRepositoryItemLookUpEdit
        Me.MotivoSATGridColumn.FieldName = "MotivoSAT"
        Me.MotivoSATGridColumn.MinWidth = 23
        Me.MotivoSATGridColumn.Name = "MotivoSATGridColumn"
        Me.MotivoSATGridColumn.OptionsColumn.AllowEdit = False
        Me.MotivoSATGridColumn.OptionsColumn.ReadOnly = True
        Me.MotivoSATGridColumn.Visible = True
        Me.MotivoSATGridColumn.VisibleIndex = 13
        Me.MotivoSATGridColumn.Width = 87
        '
        'MotivoSATRepositoryItemLookUpEdit
        '
        Me.MotivoSATRepositoryItemLookUpEdit.AutoHeight = False
        Me.MotivoSATRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MotivoSATRepositoryItemLookUpEdit.Name = "MotivoSATRepositoryItemLookUpEdit"
        Me.MotivoSATRepositoryItemLookUpEdit.NullText = " "
        '
        'FolioSustitucionGridColumn
        '
        Me.FolioSustitucionGridColumn.Caption = "Folio Sustitución"
        Me.FolioSustitucionGridColumn.FieldName = "FolioSustitucion"
        Me.FolioSustitucionGridColumn.MinWidth = 23
        Me.FolioSustitucionGridColumn.Name = "FolioSustitucionGridColumn"
        Me.FolioSustitucionGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioSustitucionGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioSustitucionGridColumn.Visible = True
        Me.FolioSustitucionGridColumn.VisibleIndex = 14
        Me.FolioSustitucionGridColumn.Width = 87
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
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
        Me.LargeImage.Images.SetKeyName(29, "Documents Refresh 2.png")
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(560, 146)
        Me.XtraProgressControl1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(147, 149)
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
        Me.FilterPanelControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.FilterPanelControl.Name = "FilterPanelControl"
        Me.FilterPanelControl.Size = New System.Drawing.Size(1585, 33)
        Me.FilterPanelControl.TabIndex = 10
        '
        'MonthComboBoxEdit
        '
        Me.MonthComboBoxEdit.Location = New System.Drawing.Point(175, 2)
        Me.MonthComboBoxEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MonthComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MonthComboBoxEdit.Name = "MonthComboBoxEdit"
        Me.MonthComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthComboBoxEdit.Size = New System.Drawing.Size(117, 22)
        Me.MonthComboBoxEdit.TabIndex = 6
        '
        'MonthLabelControl
        '
        Me.MonthLabelControl.Location = New System.Drawing.Point(143, 7)
        Me.MonthLabelControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MonthLabelControl.Name = "MonthLabelControl"
        Me.MonthLabelControl.Size = New System.Drawing.Size(28, 16)
        Me.MonthLabelControl.TabIndex = 5
        Me.MonthLabelControl.Text = "Mes:"
        '
        'YearSpinEdit
        '
        Me.YearSpinEdit.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Location = New System.Drawing.Point(48, 2)
        Me.YearSpinEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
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
        Me.YearSpinEdit.Size = New System.Drawing.Size(71, 24)
        Me.YearSpinEdit.TabIndex = 4
        '
        'YearLabelControl
        '
        Me.YearLabelControl.Location = New System.Drawing.Point(14, 7)
        Me.YearLabelControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.YearLabelControl.Name = "YearLabelControl"
        Me.YearLabelControl.Size = New System.Drawing.Size(27, 16)
        Me.YearLabelControl.TabIndex = 3
        Me.YearLabelControl.Text = "Año:"
        '
        'SearchSimpleButton
        '
        Me.SearchSimpleButton.Location = New System.Drawing.Point(313, 1)
        Me.SearchSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SearchSimpleButton.Name = "SearchSimpleButton"
        Me.SearchSimpleButton.Size = New System.Drawing.Size(87, 28)
        Me.SearchSimpleButton.TabIndex = 2
        Me.SearchSimpleButton.Text = "Buscar"
        '
        'ViewBarButtonItem
        '
        Me.ViewBarButtonItem.Caption = "Visualizar"
        Me.ViewBarButtonItem.Description = "Visualizar la factura seleccionada"
        Me.ViewBarButtonItem.Id = 7
        Me.ViewBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.ViewBarButtonItem.Name = "ViewBarButtonItem"
        ToolTipTitleItem102.Text = "Visualizar"
        ToolTipItem53.LeftIndent = 6
        ToolTipItem53.Text = "Visualizar la factura seleccionada"
        ToolTipTitleItem103.LeftIndent = 6
        ToolTipTitleItem103.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem102)
        SuperToolTip1.Items.Add(ToolTipItem53)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem101)
        SuperToolTip1.Items.Add(ToolTipTitleItem103)
        Me.ViewBarButtonItem.SuperTip = SuperToolTip1
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.GeneralRibbonPageGroup, Me.DigitalizadorRibbonPageGroup, Me.ZalrevikRibbonPageGroup, Me.RibbonPageGroup1, Me.OtherToolsRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'GeneralRibbonPageGroup
        '
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.ViewBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.ReSendBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.CopyOperationBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.RefacturacionBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.CancelBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.XMLViewerBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.VerPDFFileBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.VerAcuseBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.BuscarXFolioBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.AddAddendaBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.AgendarBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.DigitalizacionBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.ValidarVsSATBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.PagarFacturaBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.BarButtonItemFactoraje)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.CancelacionesPendientesBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.DetalleSaldoBarButtonItem)
        Me.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup"
        Me.GeneralRibbonPageGroup.Text = "General"
        '
        'ReSendBarButtonItem
        '
        Me.ReSendBarButtonItem.Caption = "Reenviar"
        Me.ReSendBarButtonItem.Description = "Reenviar las facturas seleccionadas por correo electrónico a su respectivo desti" &
    "natario."
        Me.ReSendBarButtonItem.Id = 8
        Me.ReSendBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.ReSendBarButtonItem.Name = "ReSendBarButtonItem"
        ToolTipTitleItem104.Text = "Reenviar"
        ToolTipItem54.LeftIndent = 6
        ToolTipItem54.Text = "Reenviar las facturas seleccionadas por correo electrónico a su respectivo desti" &
    "natario."
        ToolTipTitleItem105.LeftIndent = 6
        ToolTipTitleItem105.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem104)
        SuperToolTip2.Items.Add(ToolTipItem54)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem102)
        SuperToolTip2.Items.Add(ToolTipTitleItem105)
        Me.ReSendBarButtonItem.SuperTip = SuperToolTip2
        '
        'CopyOperationBarButtonItem
        '
        Me.CopyOperationBarButtonItem.Caption = "Copiar Prefactura"
        Me.CopyOperationBarButtonItem.Description = "Copiar las prefacturas de las facturas seleccionadas"
        Me.CopyOperationBarButtonItem.Id = 9
        Me.CopyOperationBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CopyOperationBarButtonItem.Name = "CopyOperationBarButtonItem"
        ToolTipTitleItem106.Text = "Copiar Prefactura"
        ToolTipItem55.LeftIndent = 6
        ToolTipItem55.Text = "Copiar las prefacturas de las facturas seleccionadas"
        ToolTipTitleItem107.LeftIndent = 6
        ToolTipTitleItem107.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem106)
        SuperToolTip3.Items.Add(ToolTipItem55)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem103)
        SuperToolTip3.Items.Add(ToolTipTitleItem107)
        Me.CopyOperationBarButtonItem.SuperTip = SuperToolTip3
        '
        'RefacturacionBarButtonItem
        '
        Me.RefacturacionBarButtonItem.Caption = "Refacturación"
        Me.RefacturacionBarButtonItem.Id = 34
        Me.RefacturacionBarButtonItem.ImageOptions.LargeImageIndex = 29
        Me.RefacturacionBarButtonItem.Name = "RefacturacionBarButtonItem"
        ToolTipTitleItem108.Text = "Refacturación"
        ToolTipItem56.LeftIndent = 6
        ToolTipItem56.Text = "Permite cancelar y refacturar en la fecha actual la factura seleccionada."
        ToolTipTitleItem109.LeftIndent = 6
        ToolTipTitleItem109.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem108)
        SuperToolTip4.Items.Add(ToolTipItem56)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem104)
        SuperToolTip4.Items.Add(ToolTipTitleItem109)
        Me.RefacturacionBarButtonItem.SuperTip = SuperToolTip4
        '
        'CancelBarButtonItem
        '
        Me.CancelBarButtonItem.Caption = "Cancelar"
        Me.CancelBarButtonItem.Description = "Cancelar la factura seleccionada."
        Me.CancelBarButtonItem.Id = 10
        Me.CancelBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.CancelBarButtonItem.Name = "CancelBarButtonItem"
        ToolTipTitleItem110.Text = "Cancelar"
        ToolTipItem57.LeftIndent = 6
        ToolTipItem57.Text = "Cancelar la factura seleccionada."
        ToolTipTitleItem111.LeftIndent = 6
        ToolTipTitleItem111.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem110)
        SuperToolTip5.Items.Add(ToolTipItem57)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem105)
        SuperToolTip5.Items.Add(ToolTipTitleItem111)
        Me.CancelBarButtonItem.SuperTip = SuperToolTip5
        '
        'XMLViewerBarButtonItem
        '
        Me.XMLViewerBarButtonItem.Caption = "Ver XML"
        Me.XMLViewerBarButtonItem.Description = "Visualizar el XML de la factura seleccionada."
        Me.XMLViewerBarButtonItem.Id = 11
        Me.XMLViewerBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.XMLViewerBarButtonItem.Name = "XMLViewerBarButtonItem"
        ToolTipTitleItem112.Text = "Ver XML"
        ToolTipItem58.LeftIndent = 6
        ToolTipItem58.Text = "Visualizar el XML de la factura seleccionada."
        ToolTipTitleItem113.LeftIndent = 6
        ToolTipTitleItem113.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem112)
        SuperToolTip6.Items.Add(ToolTipItem58)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem106)
        SuperToolTip6.Items.Add(ToolTipTitleItem113)
        Me.XMLViewerBarButtonItem.SuperTip = SuperToolTip6
        '
        'VerPDFFileBarButtonItem
        '
        Me.VerPDFFileBarButtonItem.Caption = "Ver PDF"
        Me.VerPDFFileBarButtonItem.Description = "Visualizar el PDF de la factura seleccionada."
        Me.VerPDFFileBarButtonItem.Id = 24
        Me.VerPDFFileBarButtonItem.ImageOptions.LargeImageIndex = 22
        Me.VerPDFFileBarButtonItem.Name = "VerPDFFileBarButtonItem"
        '
        'VerAcuseBarButtonItem
        '
        Me.VerAcuseBarButtonItem.Caption = "Ver Acuse"
        Me.VerAcuseBarButtonItem.Id = 27
        Me.VerAcuseBarButtonItem.ImageOptions.LargeImageIndex = 26
        Me.VerAcuseBarButtonItem.Name = "VerAcuseBarButtonItem"
        '
        'BuscarXFolioBarButtonItem
        '
        Me.BuscarXFolioBarButtonItem.Caption = "Buscar X Folio"
        Me.BuscarXFolioBarButtonItem.Id = 25
        Me.BuscarXFolioBarButtonItem.Name = "BuscarXFolioBarButtonItem"
        Me.BuscarXFolioBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'AddAddendaBarButtonItem
        '
        Me.AddAddendaBarButtonItem.Caption = "Addenda"
        Me.AddAddendaBarButtonItem.Description = "Agrega la addenda a la factura seleccionada."
        Me.AddAddendaBarButtonItem.Id = 15
        Me.AddAddendaBarButtonItem.ImageOptions.LargeImageIndex = 8
        Me.AddAddendaBarButtonItem.Name = "AddAddendaBarButtonItem"
        ToolTipTitleItem114.Text = "Addenda"
        ToolTipItem59.LeftIndent = 6
        ToolTipItem59.Text = "Agrega la addenda a la factura seleccionada."
        ToolTipTitleItem115.LeftIndent = 6
        ToolTipTitleItem115.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem114)
        SuperToolTip7.Items.Add(ToolTipItem59)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem107)
        SuperToolTip7.Items.Add(ToolTipTitleItem115)
        Me.AddAddendaBarButtonItem.SuperTip = SuperToolTip7
        '
        'AgendarBarButtonItem
        '
        Me.AgendarBarButtonItem.Caption = "Calendarizar Factura"
        Me.AgendarBarButtonItem.Id = 20
        Me.AgendarBarButtonItem.ImageOptions.LargeImageIndex = 16
        Me.AgendarBarButtonItem.Name = "AgendarBarButtonItem"
        ToolTipTitleItem116.Text = "Calendarizar Factura"
        ToolTipItem60.LeftIndent = 6
        ToolTipItem60.Text = "Mediante esta opción usted envia la factura a una sección especial de facturas c" &
    "alendarizadas que le permite llevar un control de cuando aplicar cada factura."
        ToolTipTitleItem117.LeftIndent = 6
        ToolTipTitleItem117.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem116)
        SuperToolTip8.Items.Add(ToolTipItem60)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem108)
        SuperToolTip8.Items.Add(ToolTipTitleItem117)
        Me.AgendarBarButtonItem.SuperTip = SuperToolTip8
        '
        'DigitalizacionBarButtonItem
        '
        Me.DigitalizacionBarButtonItem.Caption = "Digitalización"
        Me.DigitalizacionBarButtonItem.Id = 23
        Me.DigitalizacionBarButtonItem.Name = "DigitalizacionBarButtonItem"
        '
        'ValidarVsSATBarButtonItem
        '
        Me.ValidarVsSATBarButtonItem.Caption = "Validar en SAT"
        Me.ValidarVsSATBarButtonItem.Id = 29
        Me.ValidarVsSATBarButtonItem.ImageOptions.LargeImageIndex = 24
        Me.ValidarVsSATBarButtonItem.Name = "ValidarVsSATBarButtonItem"
        '
        'PagarFacturaBarButtonItem
        '
        Me.PagarFacturaBarButtonItem.Caption = "Pagar Factura"
        Me.PagarFacturaBarButtonItem.Id = 30
        Me.PagarFacturaBarButtonItem.ImageOptions.LargeImageIndex = 27
        Me.PagarFacturaBarButtonItem.Name = "PagarFacturaBarButtonItem"
        '
        'BarButtonItemFactoraje
        '
        Me.BarButtonItemFactoraje.Caption = "Pagar X Factoraje"
        Me.BarButtonItemFactoraje.Id = 32
        Me.BarButtonItemFactoraje.ImageOptions.LargeImageIndex = 28
        Me.BarButtonItemFactoraje.Name = "BarButtonItemFactoraje"
        '
        'CancelacionesPendientesBarButtonItem
        '
        Me.CancelacionesPendientesBarButtonItem.Caption = "Cancelaciones P."
        Me.CancelacionesPendientesBarButtonItem.Id = 33
        Me.CancelacionesPendientesBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.CancelacionesPendientesBarButtonItem.Name = "CancelacionesPendientesBarButtonItem"
        ToolTipTitleItem118.Text = "Cancelaciones pendientes"
        ToolTipItem61.LeftIndent = 6
        ToolTipItem61.Text = "Muestra los comprobantes que están en proceso de cancelación y que requieren una" &
    " respuesta de los clientes."
        ToolTipTitleItem119.LeftIndent = 6
        ToolTipTitleItem119.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem118)
        SuperToolTip9.Items.Add(ToolTipItem61)
        SuperToolTip9.Items.Add(ToolTipTitleItem119)
        Me.CancelacionesPendientesBarButtonItem.SuperTip = SuperToolTip9
        '
        'DetalleSaldoBarButtonItem
        '
        Me.DetalleSaldoBarButtonItem.Caption = "Detalle Saldo"
        Me.DetalleSaldoBarButtonItem.Id = 35
        Me.DetalleSaldoBarButtonItem.ImageOptions.LargeImage = My.Resources.Resources.cuentas_por_cobrar
        Me.DetalleSaldoBarButtonItem.Name = "DetalleSaldoBarButtonItem"
        '
        'DigitalizadorRibbonPageGroup
        '
        Me.DigitalizadorRibbonPageGroup.ItemLinks.Add(Me.DigitalizacionBarButtonItem)
        Me.DigitalizadorRibbonPageGroup.Name = "DigitalizadorRibbonPageGroup"
        Me.DigitalizadorRibbonPageGroup.Text = "Digitalizador"
        '
        'ZalrevikRibbonPageGroup
        '
        Me.ZalrevikRibbonPageGroup.ItemLinks.Add(Me.ZalrevikBarButtonItem)
        Me.ZalrevikRibbonPageGroup.Name = "ZalrevikRibbonPageGroup"
        Me.ZalrevikRibbonPageGroup.Text = "Zalrevik"
        Me.ZalrevikRibbonPageGroup.Visible = False
        '
        'ZalrevikBarButtonItem
        '
        Me.ZalrevikBarButtonItem.Caption = "Enviar a Zalrevik"
        Me.ZalrevikBarButtonItem.Id = 22
        Me.ZalrevikBarButtonItem.ImageOptions.LargeImageIndex = 23
        Me.ZalrevikBarButtonItem.Name = "ZalrevikBarButtonItem"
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
        ToolTipTitleItem120.Text = "Exportar a Excel"
        ToolTipItem62.LeftIndent = 6
        ToolTipItem62.Text = "Exportar la vista actual a una hoja de Excel."
        ToolTipTitleItem121.LeftIndent = 6
        ToolTipTitleItem121.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem120)
        SuperToolTip10.Items.Add(ToolTipItem62)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem110)
        SuperToolTip10.Items.Add(ToolTipTitleItem121)
        Me.ExportExcelBarButtonItem.SuperTip = SuperToolTip10
        '
        'FilterBarButtonItem
        '
        Me.FilterBarButtonItem.Caption = "Buscar"
        Me.FilterBarButtonItem.Description = "Muestra o esconde el renglón de filtrado rápido."
        Me.FilterBarButtonItem.Id = 16
        Me.FilterBarButtonItem.ImageOptions.LargeImageIndex = 19
        Me.FilterBarButtonItem.Name = "FilterBarButtonItem"
        ToolTipTitleItem122.Text = "Filtrar"
        ToolTipItem63.LeftIndent = 6
        ToolTipItem63.Text = "Muestra o esconde el renglón de filtrado rápido."
        ToolTipTitleItem123.LeftIndent = 6
        ToolTipTitleItem123.Text = "RalleNia"
        SuperToolTip11.Items.Add(ToolTipTitleItem122)
        SuperToolTip11.Items.Add(ToolTipItem63)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem111)
        SuperToolTip11.Items.Add(ToolTipTitleItem123)
        Me.FilterBarButtonItem.SuperTip = SuperToolTip11
        '
        'OtherToolsRibbonPageGroup
        '
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportWordBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportXMLBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportPDFBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.PrintBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.BarButtonItemHEB)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.BuscarXFolioBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportarAcuseBarButtonItem)
        Me.OtherToolsRibbonPageGroup.Name = "OtherToolsRibbonPageGroup"
        Me.OtherToolsRibbonPageGroup.Text = "Otras Herramientas"
        '
        'ExportWordBarButtonItem
        '
        Me.ExportWordBarButtonItem.Caption = "Exportar a Word"
        Me.ExportWordBarButtonItem.Id = 19
        Me.ExportWordBarButtonItem.ImageOptions.LargeImageIndex = 20
        Me.ExportWordBarButtonItem.Name = "ExportWordBarButtonItem"
        '
        'ExportXMLBarButtonItem
        '
        Me.ExportXMLBarButtonItem.Caption = "Exportar XML"
        Me.ExportXMLBarButtonItem.Description = "Exportar el xml de las facturas seleccionadas en un directorio en específico"
        Me.ExportXMLBarButtonItem.Id = 13
        Me.ExportXMLBarButtonItem.ImageOptions.LargeImageIndex = 21
        Me.ExportXMLBarButtonItem.Name = "ExportXMLBarButtonItem"
        ToolTipTitleItem124.Text = "Exportar XML"
        ToolTipItem64.LeftIndent = 6
        ToolTipItem64.Text = "Exportar el xml de las facturas seleccionadas en un directorio en específico"
        ToolTipTitleItem125.LeftIndent = 6
        ToolTipTitleItem125.Text = "RalleNia"
        SuperToolTip12.Items.Add(ToolTipTitleItem124)
        SuperToolTip12.Items.Add(ToolTipItem64)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem112)
        SuperToolTip12.Items.Add(ToolTipTitleItem125)
        Me.ExportXMLBarButtonItem.SuperTip = SuperToolTip12
        '
        'ExportPDFBarButtonItem
        '
        Me.ExportPDFBarButtonItem.Caption = "Exportar PDF"
        Me.ExportPDFBarButtonItem.Description = "Exportar el formato en PDF de las facturas seleccionadas en un directorio en esp" &
    "ecifico."
        Me.ExportPDFBarButtonItem.Id = 14
        Me.ExportPDFBarButtonItem.ImageOptions.LargeImageIndex = 22
        Me.ExportPDFBarButtonItem.Name = "ExportPDFBarButtonItem"
        ToolTipTitleItem126.Text = "Exportar PDF"
        ToolTipItem65.LeftIndent = 6
        ToolTipItem65.Text = "Exportar el formato en PDF de las facturas seleccionadas en un directorio en esp" &
    "ecifico."
        ToolTipTitleItem127.LeftIndent = 6
        ToolTipTitleItem127.Text = "RalleNia"
        SuperToolTip13.Items.Add(ToolTipTitleItem126)
        SuperToolTip13.Items.Add(ToolTipItem65)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem113)
        SuperToolTip13.Items.Add(ToolTipTitleItem127)
        Me.ExportPDFBarButtonItem.SuperTip = SuperToolTip13
        '
        'PrintBarButtonItem
        '
        Me.PrintBarButtonItem.Caption = "Imprimir PDF"
        Me.PrintBarButtonItem.Id = 17
        Me.PrintBarButtonItem.ImageOptions.LargeImageIndex = 14
        Me.PrintBarButtonItem.Name = "PrintBarButtonItem"
        ToolTipTitleItem128.Text = "Imprimir PDF"
        ToolTipItem66.LeftIndent = 6
        ToolTipItem66.Text = "Imprimir las facturas seleccionadas en la impresora predeterminada."
        ToolTipTitleItem129.LeftIndent = 6
        ToolTipTitleItem129.Text = "RalleNia"
        SuperToolTip14.Items.Add(ToolTipTitleItem128)
        SuperToolTip14.Items.Add(ToolTipItem66)
        SuperToolTip14.Items.Add(ToolTipTitleItem129)
        Me.PrintBarButtonItem.SuperTip = SuperToolTip14
        '
        'BarButtonItemHEB
        '
        Me.BarButtonItemHEB.Caption = "Mandar a HEB"
        Me.BarButtonItemHEB.Id = 18
        Me.BarButtonItemHEB.ImageOptions.LargeImageIndex = 5
        Me.BarButtonItemHEB.Name = "BarButtonItemHEB"
        Me.BarButtonItemHEB.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ExportarAcuseBarButtonItem
        '
        Me.ExportarAcuseBarButtonItem.Caption = "Exportar Acuse"
        Me.ExportarAcuseBarButtonItem.Id = 28
        Me.ExportarAcuseBarButtonItem.ImageOptions.LargeImageIndex = 26
        Me.ExportarAcuseBarButtonItem.Name = "ExportarAcuseBarButtonItem"
        '
        'xFEC540011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1585, 713)
        Me.DescripcionFormulario = "Formulario que permite visualizar las facturas emitidas"
        Me.FechaCreacionFormulario = New Date(2019, 5, 22, 12, 58, 23, 0)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC540011.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Name = "xFEC540011"
        Me.ProgramadorAutor = "Ing. Carlos Ruiz Medina"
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
        CType(Me.MotivoSATRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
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

#End Region

End Class
