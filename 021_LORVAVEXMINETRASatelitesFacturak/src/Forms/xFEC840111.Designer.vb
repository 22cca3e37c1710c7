Namespace Forms
Partial Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC840111))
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
        Me.PrefacturasGridControl = New DevExpress.XtraGrid.GridControl()
        Me.FacturasFijasBandedGridView = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.IdGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.FElaboracionGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RazonSocialGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.MunicipioGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.EstadoGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ExpedidoEnGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.SubtotalGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.IVAGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.TotalGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.IDClientBandedGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.Ejecutivo = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.EjecutivoCliente = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NotasGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RepositoryItemNotaTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GroupBandedGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.SiguienteFechaGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.UltimaEjecucionGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.Estatus = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RespuestaBandedGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemMemoExEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit()
        Me.RepositoryItemMRUEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMRUEdit()
        Me.FacturasFijasRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FacturasFijasRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NuevaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EliminarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AplicarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VisualizarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RemplaseBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReplaceBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemPopupContainerEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ChangeDescriptionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemPopupContainerEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.UpdateCustomerDataBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AllBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExpandBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.InitialDateBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.InitialDateRepositoryItemDateEdit = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.FinalDateBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.FinalDdateRepositoryItemDateEdit = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.ToolsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintPreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NotasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EstatusBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CustomServiceBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EmailClienteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ActualizarRespuestaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DescriptionRepositoryItemMemoExEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.RepositoryItemPopupContainerEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemPopupContainerEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.RepositoryItemRichTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemRichTextEdit()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrefacturasGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturasFijasBandedGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemNotaTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PeriodicidadRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PeriodicidadRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoExEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMRUEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateRepositoryItemDateEdit.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FinalDdateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FinalDdateRepositoryItemDateEdit.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescriptionRepositoryItemMemoExEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRichTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.NuevaBarButtonItem, Me.EditarBarButtonItem, Me.EliminarBarButtonItem, Me.SaveBarButtonItem, Me.AplicarBarButtonItem, Me.SearchBarButtonItem, Me.PrintPreviewBarButtonItem, Me.ExportExcelBarButtonItem, Me.AllBarButtonItem, Me.InitialDateBarEditItem, Me.FinalDateBarEditItem, Me.ExpandBarButtonItem, Me.ChangeDescriptionBarButtonItem, Me.BarEditItem1, Me.RemplaseBarButtonItem, Me.ReplaceBarEditItem, Me.NotasBarButtonItem, Me.VisualizarBarButtonItem, Me.EstatusBarButtonItem, Me.CustomServiceBarButtonItem, Me.EmailClienteBarButtonItem, Me.ActualizarRespuestaBarButtonItem, Me.UpdateCustomerDataBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 40
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.FacturasFijasRibbonPage})
        Me.RibbonControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.InitialDateRepositoryItemDateEdit, Me.FinalDdateRepositoryItemDateEdit, Me.RepositoryItemPopupContainerEdit1, Me.RepositoryItemTextEdit1, Me.DescriptionRepositoryItemMemoExEdit, Me.RepositoryItemPopupContainerEdit2, Me.RepositoryItemRichTextEdit1, Me.RepositoryItemMemoEdit1, Me.RepositoryItemPopupContainerEdit3, Me.RepositoryItemPopupContainerEdit4})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Far
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1121, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.PrefacturasGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1121, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'PrefacturasGridControl
        '
        Me.PrefacturasGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrefacturasGridControl.Location = New System.Drawing.Point(0, 0)
        Me.PrefacturasGridControl.MainView = Me.FacturasFijasBandedGridView
        Me.PrefacturasGridControl.MenuManager = Me.RibbonControl
        Me.PrefacturasGridControl.Name = "PrefacturasGridControl"
        Me.PrefacturasGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.PeriodicidadRepositoryItemComboBox, Me.PeriodicidadRepositoryItemLookUpEdit, Me.RepositoryItemMemoExEdit1, Me.RepositoryItemMRUEdit1, Me.RepositoryItemNotaTextEdit})
        Me.PrefacturasGridControl.Size = New System.Drawing.Size(1121, 418)
        Me.PrefacturasGridControl.TabIndex = 0
        Me.PrefacturasGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.FacturasFijasBandedGridView})
        '
        'FacturasFijasBandedGridView
        '
        Me.FacturasFijasBandedGridView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1, Me.gridBand2})
        Me.FacturasFijasBandedGridView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.IdGridColumn, Me.FElaboracionGridColumn, Me.RFCGridColumn, Me.RazonSocialGridColumn, Me.MunicipioGridColumn, Me.EstadoGridColumn, Me.ExpedidoEnGridColumn, Me.SubtotalGridColumn, Me.IVAGridColumn, Me.TotalGridColumn, Me.PeriodicidadGridColumn, Me.SiguienteFechaGridColumn, Me.UltimaEjecucionGridColumn, Me.GroupBandedGridColumn, Me.NotasGridColumn, Me.Ejecutivo, Me.EjecutivoCliente, Me.Estatus, Me.RespuestaBandedGridColumn, Me.IDClientBandedGridColumn})
        Me.FacturasFijasBandedGridView.CustomizationFormBounds = New System.Drawing.Rectangle(907, 461, 266, 208)
        Me.FacturasFijasBandedGridView.GridControl = Me.PrefacturasGridControl
        Me.FacturasFijasBandedGridView.GroupPanelText = "Arrastre una columna aqui para agrupar en base a esa columna"
        Me.FacturasFijasBandedGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOT_Importe", Me.SubtotalGridColumn, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IvaCalculado", Me.IVAGridColumn, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalAPagar", Me.TotalGridColumn, "{0:c2}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "RazonSocial", Me.RazonSocialGridColumn, "Registros {0}")})
        Me.FacturasFijasBandedGridView.Name = "FacturasFijasBandedGridView"
        Me.FacturasFijasBandedGridView.OptionsView.ShowFooter = True
        '
        'GridBand1
        '
        Me.GridBand1.Caption = "Datos Generales"
        Me.GridBand1.Columns.Add(Me.IdGridColumn)
        Me.GridBand1.Columns.Add(Me.FElaboracionGridColumn)
        Me.GridBand1.Columns.Add(Me.RFCGridColumn)
        Me.GridBand1.Columns.Add(Me.RazonSocialGridColumn)
        Me.GridBand1.Columns.Add(Me.MunicipioGridColumn)
        Me.GridBand1.Columns.Add(Me.EstadoGridColumn)
        Me.GridBand1.Columns.Add(Me.ExpedidoEnGridColumn)
        Me.GridBand1.Columns.Add(Me.SubtotalGridColumn)
        Me.GridBand1.Columns.Add(Me.IVAGridColumn)
        Me.GridBand1.Columns.Add(Me.TotalGridColumn)
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.VisibleIndex = 0
        Me.GridBand1.Width = 734
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "NUM_DOC"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.Width = 70
        '
        'FElaboracionGridColumn
        '
        Me.FElaboracionGridColumn.Caption = "F. Elaboración"
        Me.FElaboracionGridColumn.FieldName = "FHA_ALTA"
        Me.FElaboracionGridColumn.Name = "FElaboracionGridColumn"
        Me.FElaboracionGridColumn.OptionsColumn.ReadOnly = True
        Me.FElaboracionGridColumn.Visible = True
        '
        'RFCGridColumn
        '
        Me.RFCGridColumn.Caption = "RFC"
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCGridColumn.Visible = True
        Me.RFCGridColumn.Width = 70
        '
        'RazonSocialGridColumn
        '
        Me.RazonSocialGridColumn.Caption = "RazonSocial"
        Me.RazonSocialGridColumn.FieldName = "RazonSocial"
        Me.RazonSocialGridColumn.Name = "RazonSocialGridColumn"
        Me.RazonSocialGridColumn.OptionsColumn.ReadOnly = True
        Me.RazonSocialGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "RazonSocial", "Registros {0}")})
        Me.RazonSocialGridColumn.Visible = True
        Me.RazonSocialGridColumn.Width = 70
        '
        'MunicipioGridColumn
        '
        Me.MunicipioGridColumn.Caption = "Ciudad"
        Me.MunicipioGridColumn.FieldName = "Municipio"
        Me.MunicipioGridColumn.Name = "MunicipioGridColumn"
        Me.MunicipioGridColumn.OptionsColumn.ReadOnly = True
        Me.MunicipioGridColumn.Visible = True
        '
        'EstadoGridColumn
        '
        Me.EstadoGridColumn.Caption = "Estado"
        Me.EstadoGridColumn.FieldName = "Estado"
        Me.EstadoGridColumn.Name = "EstadoGridColumn"
        Me.EstadoGridColumn.OptionsColumn.ReadOnly = True
        Me.EstadoGridColumn.Visible = True
        '
        'ExpedidoEnGridColumn
        '
        Me.ExpedidoEnGridColumn.Caption = "ExpedidoEn"
        Me.ExpedidoEnGridColumn.FieldName = "ExpedidoEn"
        Me.ExpedidoEnGridColumn.Name = "ExpedidoEnGridColumn"
        Me.ExpedidoEnGridColumn.OptionsColumn.ReadOnly = True
        Me.ExpedidoEnGridColumn.Visible = True
        '
        'SubtotalGridColumn
        '
        Me.SubtotalGridColumn.Caption = "SubTotal"
        Me.SubtotalGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.SubtotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SubtotalGridColumn.FieldName = "TOT_Importe"
        Me.SubtotalGridColumn.Name = "SubtotalGridColumn"
        Me.SubtotalGridColumn.OptionsColumn.ReadOnly = True
        Me.SubtotalGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOT_Importe", "{0:c2}")})
        Me.SubtotalGridColumn.Visible = True
        Me.SubtotalGridColumn.Width = 70
        '
        'IVAGridColumn
        '
        Me.IVAGridColumn.Caption = "IVA"
        Me.IVAGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.IVAGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.IVAGridColumn.FieldName = "IVACalculado"
        Me.IVAGridColumn.Name = "IVAGridColumn"
        Me.IVAGridColumn.OptionsColumn.ReadOnly = True
        Me.IVAGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IvaCalculado", "{0:c2}")})
        Me.IVAGridColumn.Visible = True
        Me.IVAGridColumn.Width = 70
        '
        'TotalGridColumn
        '
        Me.TotalGridColumn.Caption = "Total"
        Me.TotalGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TotalGridColumn.FieldName = "TotalaPagar"
        Me.TotalGridColumn.Name = "TotalGridColumn"
        Me.TotalGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalAPagar", "{0:c2}")})
        Me.TotalGridColumn.Visible = True
        Me.TotalGridColumn.Width = 84
        '
        'gridBand2
        '
        Me.gridBand2.Caption = "Aplicacion de la Factura"
        Me.gridBand2.Columns.Add(Me.IDClientBandedGridColumn)
        Me.gridBand2.Columns.Add(Me.Ejecutivo)
        Me.gridBand2.Columns.Add(Me.EjecutivoCliente)
        Me.gridBand2.Columns.Add(Me.NotasGridColumn)
        Me.gridBand2.Columns.Add(Me.GroupBandedGridColumn)
        Me.gridBand2.Columns.Add(Me.PeriodicidadGridColumn)
        Me.gridBand2.Columns.Add(Me.SiguienteFechaGridColumn)
        Me.gridBand2.Columns.Add(Me.UltimaEjecucionGridColumn)
        Me.gridBand2.Columns.Add(Me.Estatus)
        Me.gridBand2.Columns.Add(Me.RespuestaBandedGridColumn)
        Me.gridBand2.Name = "gridBand2"
        Me.gridBand2.VisibleIndex = 1
        Me.gridBand2.Width = 691
        '
        'IDClientBandedGridColumn
        '
        Me.IDClientBandedGridColumn.Caption = "IDCliente"
        Me.IDClientBandedGridColumn.FieldName = "IDCliente"
        Me.IDClientBandedGridColumn.Name = "IDClientBandedGridColumn"
        Me.IDClientBandedGridColumn.Visible = True
        '
        'Ejecutivo
        '
        Me.Ejecutivo.Caption = "Ejecutivo"
        Me.Ejecutivo.FieldName = "Ejecutivo"
        Me.Ejecutivo.Name = "Ejecutivo"
        Me.Ejecutivo.OptionsColumn.ReadOnly = True
        Me.Ejecutivo.Visible = True
        '
        'EjecutivoCliente
        '
        Me.EjecutivoCliente.Caption = "Ejecutivo Cliente"
        Me.EjecutivoCliente.FieldName = "EjecutivoCliente"
        Me.EjecutivoCliente.Name = "EjecutivoCliente"
        Me.EjecutivoCliente.OptionsColumn.ReadOnly = True
        Me.EjecutivoCliente.Visible = True
        '
        'NotasGridColumn
        '
        Me.NotasGridColumn.Caption = "Notas"
        Me.NotasGridColumn.ColumnEdit = Me.RepositoryItemNotaTextEdit
        Me.NotasGridColumn.FieldName = "NOTA"
        Me.NotasGridColumn.Name = "NotasGridColumn"
        Me.NotasGridColumn.OptionsColumn.ReadOnly = True
        Me.NotasGridColumn.Visible = True
        Me.NotasGridColumn.Width = 61
        '
        'RepositoryItemNotaTextEdit
        '
        Me.RepositoryItemNotaTextEdit.AutoHeight = False
        Me.RepositoryItemNotaTextEdit.Name = "RepositoryItemNotaTextEdit"
        '
        'GroupBandedGridColumn
        '
        Me.GroupBandedGridColumn.Caption = "Grupo"
        Me.GroupBandedGridColumn.FieldName = "Observaciones9"
        Me.GroupBandedGridColumn.Name = "GroupBandedGridColumn"
        Me.GroupBandedGridColumn.OptionsColumn.ReadOnly = True
        Me.GroupBandedGridColumn.Visible = True
        Me.GroupBandedGridColumn.Width = 61
        '
        'PeriodicidadGridColumn
        '
        Me.PeriodicidadGridColumn.Caption = "Periodicidad"
        Me.PeriodicidadGridColumn.ColumnEdit = Me.PeriodicidadRepositoryItemLookUpEdit
        Me.PeriodicidadGridColumn.FieldName = "Periodicidad"
        Me.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn"
        Me.PeriodicidadGridColumn.OptionsColumn.ReadOnly = True
        Me.PeriodicidadGridColumn.Visible = True
        Me.PeriodicidadGridColumn.Width = 61
        '
        'PeriodicidadRepositoryItemLookUpEdit
        '
        Me.PeriodicidadRepositoryItemLookUpEdit.AutoHeight = False
        Me.PeriodicidadRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PeriodicidadRepositoryItemLookUpEdit.Name = "PeriodicidadRepositoryItemLookUpEdit"
        '
        'SiguienteFechaGridColumn
        '
        Me.SiguienteFechaGridColumn.Caption = "Siguiente Fecha"
        Me.SiguienteFechaGridColumn.FieldName = "SiguienteFecha"
        Me.SiguienteFechaGridColumn.Name = "SiguienteFechaGridColumn"
        Me.SiguienteFechaGridColumn.OptionsColumn.ReadOnly = True
        Me.SiguienteFechaGridColumn.Visible = True
        Me.SiguienteFechaGridColumn.Width = 61
        '
        'UltimaEjecucionGridColumn
        '
        Me.UltimaEjecucionGridColumn.Caption = "Ultima Ejecucion"
        Me.UltimaEjecucionGridColumn.FieldName = "UltimaEjecucion"
        Me.UltimaEjecucionGridColumn.Name = "UltimaEjecucionGridColumn"
        Me.UltimaEjecucionGridColumn.OptionsColumn.ReadOnly = True
        Me.UltimaEjecucionGridColumn.Visible = True
        Me.UltimaEjecucionGridColumn.Width = 72
        '
        'Estatus
        '
        Me.Estatus.Caption = "Estatus"
        Me.Estatus.FieldName = "StatusFFija"
        Me.Estatus.Name = "Estatus"
        Me.Estatus.OptionsColumn.ReadOnly = True
        Me.Estatus.Visible = True
        '
        'RespuestaBandedGridColumn
        '
        Me.RespuestaBandedGridColumn.Caption = "Respuesta"
        Me.RespuestaBandedGridColumn.FieldName = "Respuesta"
        Me.RespuestaBandedGridColumn.Name = "RespuestaBandedGridColumn"
        Me.RespuestaBandedGridColumn.OptionsColumn.ReadOnly = True
        Me.RespuestaBandedGridColumn.Visible = True
        '
        'PeriodicidadRepositoryItemComboBox
        '
        Me.PeriodicidadRepositoryItemComboBox.AutoHeight = False
        Me.PeriodicidadRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PeriodicidadRepositoryItemComboBox.Items.AddRange(New Object() {"Mensual", "Anual", "Unico"})
        Me.PeriodicidadRepositoryItemComboBox.Name = "PeriodicidadRepositoryItemComboBox"
        '
        'RepositoryItemMemoExEdit1
        '
        Me.RepositoryItemMemoExEdit1.AutoHeight = False
        Me.RepositoryItemMemoExEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OpenText)})
        Me.RepositoryItemMemoExEdit1.LookAndFeel.SkinName = "Office 2013"
        Me.RepositoryItemMemoExEdit1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.RepositoryItemMemoExEdit1.Name = "RepositoryItemMemoExEdit1"
        '
        'RepositoryItemMRUEdit1
        '
        Me.RepositoryItemMRUEdit1.AutoHeight = False
        Me.RepositoryItemMRUEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemMRUEdit1.Name = "RepositoryItemMRUEdit1"
        '
        'FacturasFijasRibbonPage
        '
        Me.FacturasFijasRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.FacturasFijasRibbonPageGroup, Me.RibbonPageGroup4, Me.RibbonPageGroup3, Me.RibbonPageGroup6, Me.RibbonPageGroup1, Me.ToolsRibbonPageGroup, Me.RibbonPageGroup5})
        Me.FacturasFijasRibbonPage.Name = "FacturasFijasRibbonPage"
        Me.FacturasFijasRibbonPage.Text = "Facturación Fija"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Guardar"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 11
        Me.SaveBarButtonItem.ImageOptions.LargeImageIndex = 8
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        ToolTipTitleItem1.Text = "Guardar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Guarda las modificaciones que ha realizado en la configuración de la aplicacion d" &
    "e la factura fija."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Ejemplo Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarButtonItem.SuperTip = SuperToolTip1
        '
        'FacturasFijasRibbonPageGroup
        '
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.NuevaBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.EliminarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.AplicarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.VisualizarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.Name = "FacturasFijasRibbonPageGroup"
        Me.FacturasFijasRibbonPageGroup.Text = "Facturación Fija"
        '
        'NuevaBarButtonItem
        '
        Me.NuevaBarButtonItem.Caption = "Nueva"
        Me.NuevaBarButtonItem.Id = 8
        Me.NuevaBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.NuevaBarButtonItem.Name = "NuevaBarButtonItem"
        ToolTipTitleItem3.Text = "Nueva"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Crear un nuevo documento de facturación fija"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Ejemplo Sistemas"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.NuevaBarButtonItem.SuperTip = SuperToolTip2
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 9
        Me.EditarBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem5.Text = "Editar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Editar los datos del documento de facturación fija"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Ejemplo Sistemas"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip3
        '
        'EliminarBarButtonItem
        '
        Me.EliminarBarButtonItem.Caption = "Eliminar"
        Me.EliminarBarButtonItem.Id = 10
        Me.EliminarBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.EliminarBarButtonItem.Name = "EliminarBarButtonItem"
        ToolTipTitleItem7.Text = "Eliminar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Eliminar el documento de facturación Fija"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Ejemplo Sistemas"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.EliminarBarButtonItem.SuperTip = SuperToolTip4
        '
        'AplicarBarButtonItem
        '
        Me.AplicarBarButtonItem.Caption = "Aplicar"
        Me.AplicarBarButtonItem.Id = 12
        Me.AplicarBarButtonItem.ImageOptions.LargeImageIndex = 4
        Me.AplicarBarButtonItem.Name = "AplicarBarButtonItem"
        ToolTipTitleItem9.Text = "Aplicar"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Aplica los documentos seleccionados para enviarlos a las facturas pendientes por " &
    "emitir."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Ejemplo Sistemas"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.AplicarBarButtonItem.SuperTip = SuperToolTip5
        '
        'VisualizarBarButtonItem
        '
        Me.VisualizarBarButtonItem.Caption = "Visualizar"
        Me.VisualizarBarButtonItem.Id = 33
        Me.VisualizarBarButtonItem.Name = "VisualizarBarButtonItem"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.RemplaseBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ReplaceBarEditItem)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Remplazar palabras"
        '
        'RemplaseBarButtonItem
        '
        Me.RemplaseBarButtonItem.Caption = "Reemplazar Texto"
        Me.RemplaseBarButtonItem.Id = 30
        Me.RemplaseBarButtonItem.ImageOptions.LargeImageIndex = 16
        Me.RemplaseBarButtonItem.Name = "RemplaseBarButtonItem"
        '
        'ReplaceBarEditItem
        '
        Me.ReplaceBarEditItem.Caption = "Buscar:"
        Me.ReplaceBarEditItem.Edit = Me.RepositoryItemPopupContainerEdit4
        Me.ReplaceBarEditItem.EditWidth = 200
        Me.ReplaceBarEditItem.Id = 31
        Me.ReplaceBarEditItem.Name = "ReplaceBarEditItem"
        Me.ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RepositoryItemPopupContainerEdit4
        '
        Me.RepositoryItemPopupContainerEdit4.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit4.Name = "RepositoryItemPopupContainerEdit4"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ChangeDescriptionBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarEditItem1)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Conceptos"
        '
        'ChangeDescriptionBarButtonItem
        '
        Me.ChangeDescriptionBarButtonItem.Caption = "Cambiar Descripcion"
        Me.ChangeDescriptionBarButtonItem.Id = 22
        Me.ChangeDescriptionBarButtonItem.ImageOptions.LargeImageIndex = 13
        Me.ChangeDescriptionBarButtonItem.Name = "ChangeDescriptionBarButtonItem"
        '
        'BarEditItem1
        '
        Me.BarEditItem1.Caption = "Descripcion"
        Me.BarEditItem1.Edit = Me.RepositoryItemPopupContainerEdit3
        Me.BarEditItem1.EditWidth = 200
        Me.BarEditItem1.Id = 29
        Me.BarEditItem1.Name = "BarEditItem1"
        Me.BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RepositoryItemPopupContainerEdit3
        '
        Me.RepositoryItemPopupContainerEdit3.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit3.Name = "RepositoryItemPopupContainerEdit3"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.UpdateCustomerDataBarButtonItem)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Utilerias"
        '
        'UpdateCustomerDataBarButtonItem
        '
        Me.UpdateCustomerDataBarButtonItem.Caption = "Actualizar datos del Cliente"
        Me.UpdateCustomerDataBarButtonItem.Id = 39
        Me.UpdateCustomerDataBarButtonItem.ImageOptions.Image = CType(resources.GetObject("UpdateCustomerDataBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.UpdateCustomerDataBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("UpdateCustomerDataBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.UpdateCustomerDataBarButtonItem.Name = "UpdateCustomerDataBarButtonItem"
        ToolTipTitleItem11.Text = "Actualizar datos del Cliente"
        ToolTipItem6.Text = "Permite actualizar el RFC, Razón social y Regimen Fiscal del receptor (Cliente) en" &
    " base a lo capturado en el integrador de eClient."
        ToolTipTitleItem12.Text = "Ejemplo Sistemas"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.UpdateCustomerDataBarButtonItem.SuperTip = SuperToolTip6
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AllBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExpandBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.InitialDateBarEditItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.FinalDateBarEditItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Filtros"
        '
        'AllBarButtonItem
        '
        Me.AllBarButtonItem.Caption = "Ver Todo"
        Me.AllBarButtonItem.Id = 16
        Me.AllBarButtonItem.ImageOptions.LargeImageIndex = 9
        Me.AllBarButtonItem.Name = "AllBarButtonItem"
        '
        'ExpandBarButtonItem
        '
        Me.ExpandBarButtonItem.Caption = "Expandir"
        Me.ExpandBarButtonItem.Id = 19
        Me.ExpandBarButtonItem.ImageOptions.LargeImageIndex = 12
        Me.ExpandBarButtonItem.Name = "ExpandBarButtonItem"
        '
        'InitialDateBarEditItem
        '
        Me.InitialDateBarEditItem.Caption = "Fecha Inicial"
        Me.InitialDateBarEditItem.Edit = Me.InitialDateRepositoryItemDateEdit
        Me.InitialDateBarEditItem.EditWidth = 100
        Me.InitialDateBarEditItem.Id = 17
        Me.InitialDateBarEditItem.Name = "InitialDateBarEditItem"
        '
        'InitialDateRepositoryItemDateEdit
        '
        Me.InitialDateRepositoryItemDateEdit.AutoHeight = False
        Me.InitialDateRepositoryItemDateEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.InitialDateRepositoryItemDateEdit.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.InitialDateRepositoryItemDateEdit.Name = "InitialDateRepositoryItemDateEdit"
        '
        'FinalDateBarEditItem
        '
        Me.FinalDateBarEditItem.Caption = "Fecha Final"
        Me.FinalDateBarEditItem.Edit = Me.FinalDdateRepositoryItemDateEdit
        Me.FinalDateBarEditItem.EditWidth = 100
        Me.FinalDateBarEditItem.Id = 18
        Me.FinalDateBarEditItem.Name = "FinalDateBarEditItem"
        '
        'FinalDdateRepositoryItemDateEdit
        '
        Me.FinalDdateRepositoryItemDateEdit.AutoHeight = False
        Me.FinalDdateRepositoryItemDateEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FinalDdateRepositoryItemDateEdit.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FinalDdateRepositoryItemDateEdit.Name = "FinalDdateRepositoryItemDateEdit"
        '
        'ToolsRibbonPageGroup
        '
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.PrintPreviewBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.ExportExcelBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.NotasBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.EstatusBarButtonItem)
        Me.ToolsRibbonPageGroup.Name = "ToolsRibbonPageGroup"
        Me.ToolsRibbonPageGroup.Text = "Herramientas"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 13
        Me.SearchBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        ToolTipTitleItem13.Text = "Buscar"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Activa el panel de búsqueda del grid."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Ejemplo Sistemas"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.SearchBarButtonItem.SuperTip = SuperToolTip7
        '
        'PrintPreviewBarButtonItem
        '
        Me.PrintPreviewBarButtonItem.Caption = "Vista Previa"
        Me.PrintPreviewBarButtonItem.Id = 14
        Me.PrintPreviewBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.PrintPreviewBarButtonItem.Name = "PrintPreviewBarButtonItem"
        ToolTipTitleItem15.Text = "Vista Previa"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Abre la pantalla de la vista previa a la facturación"
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Ejemplo Sistemas"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.PrintPreviewBarButtonItem.SuperTip = SuperToolTip8
        '
        'ExportExcelBarButtonItem
        '
        Me.ExportExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportExcelBarButtonItem.Id = 15
        Me.ExportExcelBarButtonItem.ImageOptions.LargeImageIndex = 5
        Me.ExportExcelBarButtonItem.Name = "ExportExcelBarButtonItem"
        ToolTipTitleItem17.Text = "Exportar a Excel"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Exporta la vista actual del grid a una hoja de Excel."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Ejemplo Sistemas"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ExportExcelBarButtonItem.SuperTip = SuperToolTip9
        '
        'NotasBarButtonItem
        '
        Me.NotasBarButtonItem.Caption = "Notas Factura"
        Me.NotasBarButtonItem.Id = 32
        Me.NotasBarButtonItem.ImageOptions.LargeImage = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.notes_32x32
        Me.NotasBarButtonItem.Name = "NotasBarButtonItem"
        '
        'EstatusBarButtonItem
        '
        Me.EstatusBarButtonItem.Caption = "Cambiar Estatus"
        Me.EstatusBarButtonItem.Id = 35
        Me.EstatusBarButtonItem.ImageOptions.LargeImage = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.Document_2_Edit_2
        Me.EstatusBarButtonItem.Name = "EstatusBarButtonItem"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.CustomServiceBarButtonItem)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.EmailClienteBarButtonItem)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.ActualizarRespuestaBarButtonItem)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Envio"
        '
        'CustomServiceBarButtonItem
        '
        Me.CustomServiceBarButtonItem.Caption = "Custom Service"
        Me.CustomServiceBarButtonItem.Id = 36
        Me.CustomServiceBarButtonItem.ImageOptions.Image = CType(resources.GetObject("CustomServiceBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.CustomServiceBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("CustomServiceBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.CustomServiceBarButtonItem.Name = "CustomServiceBarButtonItem"
        '
        'EmailClienteBarButtonItem
        '
        Me.EmailClienteBarButtonItem.Caption = "Correo de Cliente"
        Me.EmailClienteBarButtonItem.Id = 37
        Me.EmailClienteBarButtonItem.ImageOptions.Image = CType(resources.GetObject("EmailClienteBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.EmailClienteBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("EmailClienteBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.EmailClienteBarButtonItem.Name = "EmailClienteBarButtonItem"
        '
        'ActualizarRespuestaBarButtonItem
        '
        Me.ActualizarRespuestaBarButtonItem.Caption = "Actualizar Respuesta"
        Me.ActualizarRespuestaBarButtonItem.Id = 38
        Me.ActualizarRespuestaBarButtonItem.ImageOptions.Image = CType(resources.GetObject("ActualizarRespuestaBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.ActualizarRespuestaBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("ActualizarRespuestaBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.ActualizarRespuestaBarButtonItem.Name = "ActualizarRespuestaBarButtonItem"
        '
        'DescriptionRepositoryItemMemoExEdit
        '
        Me.DescriptionRepositoryItemMemoExEdit.AutoHeight = False
        Me.DescriptionRepositoryItemMemoExEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DescriptionRepositoryItemMemoExEdit.Name = "DescriptionRepositoryItemMemoExEdit"
        Me.DescriptionRepositoryItemMemoExEdit.PopupResizeMode = DevExpress.XtraEditors.Controls.ResizeMode.LiveResize
        Me.DescriptionRepositoryItemMemoExEdit.WordWrap = False
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'RepositoryItemPopupContainerEdit1
        '
        Me.RepositoryItemPopupContainerEdit1.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit1.Name = "RepositoryItemPopupContainerEdit1"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Documents Add.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Documents Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Documents Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Documents Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Excel.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Search.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Save.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "1383628054_filter.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "1383628480_view_text.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Contraer.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Expander.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "1391582312_accessories-text-editor.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "acceptl.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "check.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "1400014935_search_b.png")
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(322, 92)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 1
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemPopupContainerEdit2
        '
        Me.RepositoryItemPopupContainerEdit2.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit2.Name = "RepositoryItemPopupContainerEdit2"
        '
        'RepositoryItemRichTextEdit1
        '
        Me.RepositoryItemRichTextEdit1.Name = "RepositoryItemRichTextEdit1"
        Me.RepositoryItemRichTextEdit1.ShowCaretInReadOnly = False
        '
        'xFEC840111
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1121, 579)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC840111.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC840111"
        Me.Text = "PREFACTURAS FIJAS"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrefacturasGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasFijasBandedGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemNotaTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PeriodicidadRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PeriodicidadRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoExEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMRUEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateRepositoryItemDateEdit.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FinalDdateRepositoryItemDateEdit.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FinalDdateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescriptionRepositoryItemMemoExEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRichTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
