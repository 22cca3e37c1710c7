Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC570010
    Inherits eBookGeneralRibbonForm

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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC570010))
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
        Me.PagosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PUUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PFechaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PImporteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PSerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PFolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PIsCancelledGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PIsCancelledRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.InvoicesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.InvoicesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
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
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SaldoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LiquidadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LiquidadoRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.EstatusCancelacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FilterPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.SearchSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RFCClientTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ClientRFC = New DevExpress.XtraEditors.LabelControl()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ViewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.GeneralRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ResendBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CopyOperationBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CancelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XMLViewerBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AddAddendaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagoMultiBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemPagosXFactoraje = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.OtherToolsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ExportExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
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
        CType(Me.LiquidadoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterPanelControl.SuspendLayout()
        CType(Me.RFCClientTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ViewBarButtonItem, Me.ResendBarButtonItem, Me.CopyOperationBarButtonItem, Me.CancelBarButtonItem, Me.XMLViewerBarButtonItem, Me.AddAddendaBarButtonItem, Me.ExportExcelBarButtonItem, Me.ExportXMLBarButtonItem, Me.ExportPDFBarButtonItem, Me.PagoBarButtonItem, Me.PagoMultiBarButtonItem, Me.BarButtonItemPagosXFactoraje, Me.BarButtonItem1})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 21
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(1139, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.InvoicesGridControl)
        Me.ClientPanel.Controls.Add(Me.FilterPanelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1139, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'PagosGridView
        '
        Me.PagosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.PUUIDGridColumn, Me.PFechaGridColumn, Me.PImporteGridColumn, Me.PSerieGridColumn, Me.PFolioGridColumn, Me.PIsCancelledGridColumn})
        Me.PagosGridView.GridControl = Me.InvoicesGridControl
        Me.PagosGridView.Name = "PagosGridView"
        '
        'PUUIDGridColumn
        '
        Me.PUUIDGridColumn.Caption = "UUID"
        Me.PUUIDGridColumn.FieldName = "PUUID"
        Me.PUUIDGridColumn.Name = "PUUIDGridColumn"
        Me.PUUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.PUUIDGridColumn.OptionsColumn.AllowFocus = False
        Me.PUUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.PUUIDGridColumn.Visible = True
        Me.PUUIDGridColumn.VisibleIndex = 0
        '
        'PFechaGridColumn
        '
        Me.PFechaGridColumn.Caption = "Fecha Pago"
        Me.PFechaGridColumn.FieldName = "PFecha"
        Me.PFechaGridColumn.Name = "PFechaGridColumn"
        Me.PFechaGridColumn.OptionsColumn.AllowEdit = False
        Me.PFechaGridColumn.OptionsColumn.AllowFocus = False
        Me.PFechaGridColumn.OptionsColumn.ReadOnly = True
        Me.PFechaGridColumn.Visible = True
        Me.PFechaGridColumn.VisibleIndex = 1
        '
        'PImporteGridColumn
        '
        Me.PImporteGridColumn.Caption = "Importe Pagado"
        Me.PImporteGridColumn.DisplayFormat.FormatString = "c2"
        Me.PImporteGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PImporteGridColumn.FieldName = "PImporte"
        Me.PImporteGridColumn.Name = "PImporteGridColumn"
        Me.PImporteGridColumn.OptionsColumn.AllowEdit = False
        Me.PImporteGridColumn.OptionsColumn.AllowFocus = False
        Me.PImporteGridColumn.OptionsColumn.ReadOnly = True
        Me.PImporteGridColumn.Visible = True
        Me.PImporteGridColumn.VisibleIndex = 2
        '
        'PSerieGridColumn
        '
        Me.PSerieGridColumn.Caption = "Serie"
        Me.PSerieGridColumn.FieldName = "FolioSeries"
        Me.PSerieGridColumn.Name = "PSerieGridColumn"
        Me.PSerieGridColumn.OptionsColumn.AllowEdit = False
        Me.PSerieGridColumn.OptionsColumn.ReadOnly = True
        Me.PSerieGridColumn.Visible = True
        Me.PSerieGridColumn.VisibleIndex = 3
        '
        'PFolioGridColumn
        '
        Me.PFolioGridColumn.Caption = "Folio"
        Me.PFolioGridColumn.FieldName = "FolioNumber"
        Me.PFolioGridColumn.Name = "PFolioGridColumn"
        Me.PFolioGridColumn.OptionsColumn.AllowEdit = False
        Me.PFolioGridColumn.OptionsColumn.ReadOnly = True
        Me.PFolioGridColumn.Visible = True
        Me.PFolioGridColumn.VisibleIndex = 4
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
        Me.PIsCancelledGridColumn.VisibleIndex = 5
        '
        'PIsCancelledRepositoryItemCheckEdit
        '
        Me.PIsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.PIsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.PIsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.PIsCancelledRepositoryItemCheckEdit.Name = "PIsCancelledRepositoryItemCheckEdit"
        '
        'InvoicesGridControl
        '
        Me.InvoicesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.PagosGridView
        GridLevelNode1.RelationName = "Pagos"
        Me.InvoicesGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.InvoicesGridControl.Location = New System.Drawing.Point(0, 36)
        Me.InvoicesGridControl.MainView = Me.InvoicesGridView
        Me.InvoicesGridControl.Name = "InvoicesGridControl"
        Me.InvoicesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.IsCancelledRepositoryItemCheckEdit, Me.LiquidadoRepositoryItemCheckEdit, Me.PIsCancelledRepositoryItemCheckEdit})
        Me.InvoicesGridControl.Size = New System.Drawing.Size(1139, 382)
        Me.InvoicesGridControl.TabIndex = 6
        Me.InvoicesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.InvoicesGridView, Me.PagosGridView})
        '
        'InvoicesGridView
        '
        Me.InvoicesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnId, Me.SaldoGridColumn, Me.LiquidadoGridColumn, Me.EstatusCancelacion})
        Me.InvoicesGridView.CustomizationFormBounds = New System.Drawing.Rectangle(1098, 480, 216, 183)
        Me.InvoicesGridView.GridControl = Me.InvoicesGridControl
        Me.InvoicesGridView.GroupPanelText = "Arrastre la columna por la que desea agrupar."
        Me.InvoicesGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", Me.GridColumnIva, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", Me.GridColumnSubtotal, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.GridColumnTotal, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Saldo", Me.SaldoGridColumn, "{0:c2}")})
        Me.InvoicesGridView.Name = "InvoicesGridView"
        Me.InvoicesGridView.OptionsView.ColumnAutoWidth = False
        Me.InvoicesGridView.OptionsView.ShowFooter = True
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
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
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
        Me.UUIDGridColumn.VisibleIndex = 3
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
        Me.GridColumnFecha.VisibleIndex = 4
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
        Me.FechaTimbradoGridColumn.VisibleIndex = 5
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 6
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 7
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 8
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 9
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 10
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.ColumnEdit = Me.IsCancelledRepositoryItemCheckEdit
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 11
        '
        'IsCancelledRepositoryItemCheckEdit
        '
        Me.IsCancelledRepositoryItemCheckEdit.AutoHeight = False
        Me.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.IsCancelledRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Deleted
        Me.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit"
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
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        '
        'SaldoGridColumn
        '
        Me.SaldoGridColumn.Caption = "Saldo"
        Me.SaldoGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.SaldoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SaldoGridColumn.FieldName = "SALDO"
        Me.SaldoGridColumn.Name = "SaldoGridColumn"
        Me.SaldoGridColumn.OptionsColumn.AllowEdit = False
        Me.SaldoGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Saldo", "{0:c2}")})
        Me.SaldoGridColumn.Visible = True
        Me.SaldoGridColumn.VisibleIndex = 12
        '
        'LiquidadoGridColumn
        '
        Me.LiquidadoGridColumn.Caption = "Liquidado"
        Me.LiquidadoGridColumn.ColumnEdit = Me.LiquidadoRepositoryItemCheckEdit
        Me.LiquidadoGridColumn.FieldName = "LIQUIDADO"
        Me.LiquidadoGridColumn.Name = "LiquidadoGridColumn"
        Me.LiquidadoGridColumn.OptionsColumn.AllowEdit = False
        Me.LiquidadoGridColumn.OptionsColumn.ReadOnly = True
        Me.LiquidadoGridColumn.Visible = True
        Me.LiquidadoGridColumn.VisibleIndex = 13
        '
        'LiquidadoRepositoryItemCheckEdit
        '
        Me.LiquidadoRepositoryItemCheckEdit.AutoHeight = False
        Me.LiquidadoRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.LiquidadoRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Disable
        Me.LiquidadoRepositoryItemCheckEdit.Name = "LiquidadoRepositoryItemCheckEdit"
        '
        'EstatusCancelacion
        '
        Me.EstatusCancelacion.Caption = "Estatus Cancelacion"
        Me.EstatusCancelacion.FieldName = "EstatusCancelacion"
        Me.EstatusCancelacion.Name = "EstatusCancelacion"
        '
        'FilterPanelControl
        '
        Me.FilterPanelControl.Controls.Add(Me.SearchSimpleButton)
        Me.FilterPanelControl.Controls.Add(Me.RFCClientTextEdit)
        Me.FilterPanelControl.Controls.Add(Me.ClientRFC)
        Me.FilterPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.FilterPanelControl.Name = "FilterPanelControl"
        Me.FilterPanelControl.Size = New System.Drawing.Size(1139, 36)
        Me.FilterPanelControl.TabIndex = 7
        '
        'SearchSimpleButton
        '
        Me.SearchSimpleButton.Location = New System.Drawing.Point(174, 6)
        Me.SearchSimpleButton.Name = "SearchSimpleButton"
        Me.SearchSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.SearchSimpleButton.TabIndex = 2
        Me.SearchSimpleButton.Text = "Buscar"
        '
        'RFCClientTextEdit
        '
        Me.RFCClientTextEdit.Location = New System.Drawing.Point(52, 9)
        Me.RFCClientTextEdit.MenuManager = Me.RibbonControl
        Me.RFCClientTextEdit.Name = "RFCClientTextEdit"
        Me.RFCClientTextEdit.Size = New System.Drawing.Size(116, 20)
        Me.RFCClientTextEdit.TabIndex = 1
        '
        'ClientRFC
        '
        Me.ClientRFC.Location = New System.Drawing.Point(9, 12)
        Me.ClientRFC.Name = "ClientRFC"
        Me.ClientRFC.Size = New System.Drawing.Size(37, 13)
        Me.ClientRFC.TabIndex = 0
        Me.ClientRFC.Text = "Cliente:"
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
        Me.LargeImage.Images.SetKeyName(13, "Check Check .png")
        Me.LargeImage.Images.SetKeyName(14, "Factoraje.png")
        '
        'ViewBarButtonItem
        '
        Me.ViewBarButtonItem.Caption = "Visualizar"
        Me.ViewBarButtonItem.Description = "Visualizar una factura en su formato de impresión"
        Me.ViewBarButtonItem.Id = 7
        Me.ViewBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.ViewBarButtonItem.Name = "ViewBarButtonItem"
        ToolTipTitleItem1.Text = "Visualizar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Visualizar una factura en su formato de impresión."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soluciones Demo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ViewBarButtonItem.SuperTip = SuperToolTip1
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.GeneralRibbonPageGroup, Me.OtherToolsRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'GeneralRibbonPageGroup
        '
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.ViewBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.ResendBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.CopyOperationBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.CancelBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.XMLViewerBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.AddAddendaBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.PagoBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.PagoMultiBarButtonItem)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.BarButtonItemPagosXFactoraje)
        Me.GeneralRibbonPageGroup.ItemLinks.Add(Me.BarButtonItem1)
        Me.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup"
        Me.GeneralRibbonPageGroup.Text = "General"
        '
        'ResendBarButtonItem
        '
        Me.ResendBarButtonItem.Caption = "Reenviar"
        Me.ResendBarButtonItem.Description = "Reenviar las facturas seleccionadas al correo especificado en la columna Email."
        Me.ResendBarButtonItem.Id = 8
        Me.ResendBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.ResendBarButtonItem.Name = "ResendBarButtonItem"
        ToolTipTitleItem3.Text = "Reenviar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Reenviar las facturas seleccionadas al correo especificado en la columna Email."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Soluciones Demo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ResendBarButtonItem.SuperTip = SuperToolTip2
        '
        'CopyOperationBarButtonItem
        '
        Me.CopyOperationBarButtonItem.Caption = "Copiar Prefactura"
        Me.CopyOperationBarButtonItem.Id = 9
        Me.CopyOperationBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CopyOperationBarButtonItem.Name = "CopyOperationBarButtonItem"
        ToolTipTitleItem5.Text = "Copiar Prefactura"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Selecciona el/los Comprobantes que se desean copiar, para generar una prefactura " & _
    "con los mismos datos."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Soluciones Demo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CopyOperationBarButtonItem.SuperTip = SuperToolTip3
        '
        'CancelBarButtonItem
        '
        Me.CancelBarButtonItem.Caption = "Cancelar Factura"
        Me.CancelBarButtonItem.Description = "Cancelar los Comprobantes seleccionados."
        Me.CancelBarButtonItem.Id = 10
        Me.CancelBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.CancelBarButtonItem.Name = "CancelBarButtonItem"
        ToolTipTitleItem7.Text = "Cancelar Factura"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Cancelar los Comprobantes seleccionados."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Soluciones Demo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.CancelBarButtonItem.SuperTip = SuperToolTip4
        '
        'XMLViewerBarButtonItem
        '
        Me.XMLViewerBarButtonItem.Caption = "Visor XML"
        Me.XMLViewerBarButtonItem.Description = "Visualiza el XML del Comprobante seleccionado."
        Me.XMLViewerBarButtonItem.Id = 11
        Me.XMLViewerBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.XMLViewerBarButtonItem.Name = "XMLViewerBarButtonItem"
        ToolTipTitleItem9.Text = "Visor XML"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Visualiza el XML del Comprobante seleccionado."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Soluciones Demo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.XMLViewerBarButtonItem.SuperTip = SuperToolTip5
        '
        'AddAddendaBarButtonItem
        '
        Me.AddAddendaBarButtonItem.Caption = "Addenda"
        Me.AddAddendaBarButtonItem.Id = 12
        Me.AddAddendaBarButtonItem.ImageOptions.LargeImageIndex = 8
        Me.AddAddendaBarButtonItem.Name = "AddAddendaBarButtonItem"
        ToolTipTitleItem11.Text = "Addenda"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Selecciona el Comprobante del cual desea editar la addenda."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Soluciones Demo"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.AddAddendaBarButtonItem.SuperTip = SuperToolTip6
        '
        'PagoBarButtonItem
        '
        Me.PagoBarButtonItem.Caption = "Pagar Factura"
        Me.PagoBarButtonItem.Id = 17
        Me.PagoBarButtonItem.ImageOptions.LargeImageIndex = 13
        Me.PagoBarButtonItem.Name = "PagoBarButtonItem"
        '
        'PagoMultiBarButtonItem
        '
        Me.PagoMultiBarButtonItem.Caption = "Pagos Multiples"
        Me.PagoMultiBarButtonItem.Id = 18
        Me.PagoMultiBarButtonItem.ImageOptions.LargeImageIndex = 13
        Me.PagoMultiBarButtonItem.Name = "PagoMultiBarButtonItem"
        '
        'BarButtonItemPagosXFactoraje
        '
        Me.BarButtonItemPagosXFactoraje.Caption = "Pagos X Factoraje"
        Me.BarButtonItemPagosXFactoraje.Id = 19
        Me.BarButtonItemPagosXFactoraje.ImageOptions.LargeImageIndex = 14
        Me.BarButtonItemPagosXFactoraje.Name = "BarButtonItemPagosXFactoraje"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Detalle Saldo"
        Me.BarButtonItem1.Id = 20
        Me.BarButtonItem1.ImageOptions.Image = CType(resources.GetObject("BarButtonItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem1.ImageOptions.LargeImage = My.Resources.Resources.cuentas_por_cobrar
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'OtherToolsRibbonPageGroup
        '
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportExcelBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportXMLBarButtonItem)
        Me.OtherToolsRibbonPageGroup.ItemLinks.Add(Me.ExportPDFBarButtonItem)
        Me.OtherToolsRibbonPageGroup.Name = "OtherToolsRibbonPageGroup"
        Me.OtherToolsRibbonPageGroup.Text = "Otras Herramientas"
        '
        'ExportExcelBarButtonItem
        '
        Me.ExportExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportExcelBarButtonItem.Id = 13
        Me.ExportExcelBarButtonItem.ImageOptions.LargeImageIndex = 3
        Me.ExportExcelBarButtonItem.Name = "ExportExcelBarButtonItem"
        ToolTipTitleItem13.Text = "Exportar a Excel"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Exporta a Excel la vista de los comprobantes actuales."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Soluciones Demo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.ExportExcelBarButtonItem.SuperTip = SuperToolTip7
        '
        'ExportXMLBarButtonItem
        '
        Me.ExportXMLBarButtonItem.Caption = "Exportar XML"
        Me.ExportXMLBarButtonItem.Id = 14
        Me.ExportXMLBarButtonItem.ImageOptions.LargeImageIndex = 9
        Me.ExportXMLBarButtonItem.Name = "ExportXMLBarButtonItem"
        ToolTipTitleItem15.Text = "Exportar XML"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Exporta el XML de el/los Comprobantes seleccionados, a la ruta deseada."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Soluciones Demo"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.ExportXMLBarButtonItem.SuperTip = SuperToolTip8
        '
        'ExportPDFBarButtonItem
        '
        Me.ExportPDFBarButtonItem.Caption = "Exportar PDF"
        Me.ExportPDFBarButtonItem.Id = 15
        Me.ExportPDFBarButtonItem.ImageOptions.LargeImageIndex = 12
        Me.ExportPDFBarButtonItem.Name = "ExportPDFBarButtonItem"
        ToolTipTitleItem17.Text = "Exportar PDF"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Exporta el formato impreso en PDF de el/los Comprobantes seleccionados, a la rut" & _
    "a deseada."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Soluciones Demo"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ExportPDFBarButtonItem.SuperTip = SuperToolTip9
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(308, 91)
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
        'xFEC570010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1139, 579)
        Me.Name = "xFEC570010"
        Me.Text = "CONSULTA DE FACTURAS POR CLIENTE"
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
        CType(Me.LiquidadoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterPanelControl.ResumeLayout(False)
        Me.FilterPanelControl.PerformLayout()
        CType(Me.RFCClientTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InvoicesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents InvoicesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEmail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaTimbradoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FilterPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ClientRFC As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCClientTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SearchSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents IsCancelledRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LargeImage As ImageCollection
    Friend WithEvents ViewBarButtonItem As BarButtonItem
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents GeneralRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ResendBarButtonItem As BarButtonItem
    Friend WithEvents CopyOperationBarButtonItem As BarButtonItem
    Friend WithEvents CancelBarButtonItem As BarButtonItem
    Friend WithEvents XMLViewerBarButtonItem As BarButtonItem
    Friend WithEvents AddAddendaBarButtonItem As BarButtonItem
    Friend WithEvents ExportExcelBarButtonItem As BarButtonItem
    Friend WithEvents OtherToolsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExportXMLBarButtonItem As BarButtonItem
    Friend WithEvents ExportPDFBarButtonItem As BarButtonItem
    Friend WithEvents XtraProgressControl1 As XtraProgressControl
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents PagoBarButtonItem As BarButtonItem
    Friend WithEvents SaldoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LiquidadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LiquidadoRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents PagosGridView As GridView
    Friend WithEvents PUUIDGridColumn As GridColumn
    Friend WithEvents PFechaGridColumn As GridColumn
    Friend WithEvents PImporteGridColumn As GridColumn
    Friend WithEvents PSerieGridColumn As GridColumn
    Friend WithEvents PFolioGridColumn As GridColumn
    Friend WithEvents PIsCancelledGridColumn As GridColumn
    Friend WithEvents PIsCancelledRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents PagoMultiBarButtonItem As BarButtonItem
    Private WithEvents SplashScreenManager1 As SplashScreenManager
    Friend WithEvents BarButtonItemPagosXFactoraje As BarButtonItem
    Friend WithEvents BarButtonItem1 As BarButtonItem
    Friend WithEvents EstatusCancelacion As GridColumn
End Class
