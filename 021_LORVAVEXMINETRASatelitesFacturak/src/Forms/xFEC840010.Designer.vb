Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC840010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    'Form racreta a Dispose para limpiar la lista de componentes.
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
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC840010))
        Me.PrefacturasGridControl = New DevExpress.XtraGrid.GridControl()
        Me.FacturasFijasBandedGridView = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.IdGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ExpedidoEnBandedGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RazonSocialGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.SubtotalGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.IVAGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.TotalGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.NotasGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.RepositoryItemMemoExEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit()
        Me.GroupBandedGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.SiguienteFechaGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.UltimaEjecucionGridColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PeriodicidadRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemMRUEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMRUEdit()
        Me.FacturasFijasRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FacturasFijasRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NuevaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EliminarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AplicarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RemplaseBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReplaceBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemPopupContainerEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ChangeDescriptionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemPopupContainerEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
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
        Me.DescriptionRepositoryItemMemoExEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.RepositoryItemPopupContainerEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New MINETRA.WinForms.XtraProgressControl()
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
        CType(Me.RepositoryItemMemoExEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PeriodicidadRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PeriodicidadRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMRUEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateRepositoryItemDateEdit.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FinalDdateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FinalDdateRepositoryItemDateEdit.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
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
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.NuevaBarButtonItem, Me.EditarBarButtonItem, Me.EliminarBarButtonItem, Me.SaveBarButtonItem, Me.AplicarBarButtonItem, Me.SearchBarButtonItem, Me.PrintPreviewBarButtonItem, Me.ExportExcelBarButtonItem, Me.AllBarButtonItem, Me.InitialDateBarEditItem, Me.FinalDateBarEditItem, Me.ExpandBarButtonItem, Me.ChangeDescriptionBarButtonItem, Me.BarEditItem1, Me.RemplaseBarButtonItem, Me.ReplaceBarEditItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 32
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.FacturasFijasRibbonPage})
        Me.RibbonControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.InitialDateRepositoryItemDateEdit, Me.FinalDdateRepositoryItemDateEdit, Me.RepositoryItemPopupContainerEdit1, Me.RepositoryItemTextEdit1, Me.DescriptionRepositoryItemMemoExEdit, Me.RepositoryItemPopupContainerEdit2, Me.RepositoryItemRichTextEdit1, Me.RepositoryItemMemoEdit1, Me.RepositoryItemPopupContainerEdit3, Me.RepositoryItemPopupContainerEdit4})
        Me.RibbonControl.Size = New System.Drawing.Size(838, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.PrefacturasGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(838, 417)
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
        Me.PrefacturasGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.PeriodicidadRepositoryItemComboBox, Me.PeriodicidadRepositoryItemLookUpEdit, Me.RepositoryItemMemoExEdit1, Me.RepositoryItemMRUEdit1})
        Me.PrefacturasGridControl.Size = New System.Drawing.Size(838, 417)
        Me.PrefacturasGridControl.TabIndex = 0
        Me.PrefacturasGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.FacturasFijasBandedGridView})
        '
        'FacturasFijasBandedGridView
        '
        Me.FacturasFijasBandedGridView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1, Me.gridBand2})
        Me.FacturasFijasBandedGridView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.IdGridColumn, Me.ExpedidoEnBandedGridColumn, Me.RFCGridColumn, Me.RazonSocialGridColumn, Me.SubtotalGridColumn, Me.IVAGridColumn, Me.TotalGridColumn, Me.PeriodicidadGridColumn, Me.SiguienteFechaGridColumn, Me.UltimaEjecucionGridColumn, Me.GroupBandedGridColumn, Me.NotasGridColumn})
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
        Me.GridBand1.Columns.Add(Me.ExpedidoEnBandedGridColumn)
        Me.GridBand1.Columns.Add(Me.RFCGridColumn)
        Me.GridBand1.Columns.Add(Me.RazonSocialGridColumn)
        Me.GridBand1.Columns.Add(Me.SubtotalGridColumn)
        Me.GridBand1.Columns.Add(Me.IVAGridColumn)
        Me.GridBand1.Columns.Add(Me.TotalGridColumn)
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.Width = 525
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "NUM_DOC"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        '
        'ExpedidoEnBandedGridColumn
        '
        Me.ExpedidoEnBandedGridColumn.Caption = "Expedido En"
        Me.ExpedidoEnBandedGridColumn.FieldName = "ExpedidoEn"
        Me.ExpedidoEnBandedGridColumn.Name = "ExpedidoEnBandedGridColumn"
        Me.ExpedidoEnBandedGridColumn.OptionsColumn.ReadOnly = True
        Me.ExpedidoEnBandedGridColumn.Visible = True
        '
        'RFCGridColumn
        '
        Me.RFCGridColumn.Caption = "RFC"
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCGridColumn.Visible = True
        '
        'RazonSocialGridColumn
        '
        Me.RazonSocialGridColumn.Caption = "RazonSocial"
        Me.RazonSocialGridColumn.FieldName = "RazonSocial"
        Me.RazonSocialGridColumn.Name = "RazonSocialGridColumn"
        Me.RazonSocialGridColumn.OptionsColumn.ReadOnly = True
        Me.RazonSocialGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "RazonSocial", "Registros {0}")})
        Me.RazonSocialGridColumn.Visible = True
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
        '
        'IVAGridColumn
        '
        Me.IVAGridColumn.Caption = "IVA"
        Me.IVAGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.IVAGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.IVAGridColumn.FieldName = "IvaCalculado"
        Me.IVAGridColumn.Name = "IVAGridColumn"
        Me.IVAGridColumn.OptionsColumn.ReadOnly = True
        Me.IVAGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IvaCalculado", "{0:c2}")})
        Me.IVAGridColumn.Visible = True
        '
        'TotalGridColumn
        '
        Me.TotalGridColumn.Caption = "Total"
        Me.TotalGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TotalGridColumn.FieldName = "TotalAPagar"
        Me.TotalGridColumn.Name = "TotalGridColumn"
        Me.TotalGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalAPagar", "{0:c2}")})
        Me.TotalGridColumn.Visible = True
        '
        'gridBand2
        '
        Me.gridBand2.Caption = "Aplicacion de la Factura"
        Me.gridBand2.Columns.Add(Me.NotasGridColumn)
        Me.gridBand2.Columns.Add(Me.GroupBandedGridColumn)
        Me.gridBand2.Columns.Add(Me.PeriodicidadGridColumn)
        Me.gridBand2.Columns.Add(Me.SiguienteFechaGridColumn)
        Me.gridBand2.Columns.Add(Me.UltimaEjecucionGridColumn)
        Me.gridBand2.Name = "gridBand2"
        Me.gridBand2.Width = 375
        '
        'NotasGridColumn
        '
        Me.NotasGridColumn.Caption = "Notas"
        Me.NotasGridColumn.ColumnEdit = Me.RepositoryItemMemoExEdit1
        Me.NotasGridColumn.FieldName = "Observaciones10"
        Me.NotasGridColumn.Name = "NotasGridColumn"
        Me.NotasGridColumn.Visible = True
        '
        'RepositoryItemMemoExEdit1
        '
        Me.RepositoryItemMemoExEdit1.AutoHeight = False
        Me.RepositoryItemMemoExEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-1, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemMemoExEdit1.LookAndFeel.SkinName = "Office 2013"
        Me.RepositoryItemMemoExEdit1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.RepositoryItemMemoExEdit1.Name = "RepositoryItemMemoExEdit1"
        '
        'GroupBandedGridColumn
        '
        Me.GroupBandedGridColumn.Caption = "Grupo"
        Me.GroupBandedGridColumn.FieldName = "Observaciones9"
        Me.GroupBandedGridColumn.Name = "GroupBandedGridColumn"
        Me.GroupBandedGridColumn.Visible = True
        '
        'PeriodicidadGridColumn
        '
        Me.PeriodicidadGridColumn.Caption = "Periodicidad"
        Me.PeriodicidadGridColumn.ColumnEdit = Me.PeriodicidadRepositoryItemLookUpEdit
        Me.PeriodicidadGridColumn.FieldName = "Periodicidad"
        Me.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn"
        Me.PeriodicidadGridColumn.Visible = True
        '
        'PeriodicidadRepositoryItemLookUpEdit
        '
        Me.PeriodicidadRepositoryItemLookUpEdit.AutoHeight = False
        Me.PeriodicidadRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.PeriodicidadRepositoryItemLookUpEdit.Name = "PeriodicidadRepositoryItemLookUpEdit"
        '
        'SiguienteFechaGridColumn
        '
        Me.SiguienteFechaGridColumn.Caption = "Siguiente Fecha"
        Me.SiguienteFechaGridColumn.FieldName = "SiguienteFecha"
        Me.SiguienteFechaGridColumn.Name = "SiguienteFechaGridColumn"
        Me.SiguienteFechaGridColumn.Visible = True
        '
        'UltimaEjecucionGridColumn
        '
        Me.UltimaEjecucionGridColumn.Caption = "Ultima Ejecucion"
        Me.UltimaEjecucionGridColumn.FieldName = "UltimaEjecucion"
        Me.UltimaEjecucionGridColumn.Name = "UltimaEjecucionGridColumn"
        Me.UltimaEjecucionGridColumn.Visible = True
        '
        'PeriodicidadRepositoryItemComboBox
        '
        Me.PeriodicidadRepositoryItemComboBox.AutoHeight = False
        Me.PeriodicidadRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.PeriodicidadRepositoryItemComboBox.Items.AddRange(New Object() {"Mensual", "Anual", "Unico"})
        Me.PeriodicidadRepositoryItemComboBox.Name = "PeriodicidadRepositoryItemComboBox"
        '
        'RepositoryItemMRUEdit1
        '
        Me.RepositoryItemMRUEdit1.AutoHeight = False
        Me.RepositoryItemMRUEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemMRUEdit1.Name = "RepositoryItemMRUEdit1"
        '
        'FacturasFijasRibbonPage
        '
        Me.FacturasFijasRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.FacturasFijasRibbonPageGroup, Me.RibbonPageGroup4, Me.RibbonPageGroup3, Me.RibbonPageGroup1, Me.ToolsRibbonPageGroup})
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
        Me.SaveBarButtonItem.LargeImageIndex = 8
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        ToolTipTitleItem3.Text = "Guardar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Guarda las modificaciones que ha realizado en la configuración de la aplicacion d" &
    "e la factura fija."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Soluciones Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem3)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SaveBarButtonItem.SuperTip = SuperToolTip2
        '
        'FacturasFijasRibbonPageGroup
        '
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.NuevaBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.EliminarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.ItemLinks.Add(Me.AplicarBarButtonItem)
        Me.FacturasFijasRibbonPageGroup.Name = "FacturasFijasRibbonPageGroup"
        Me.FacturasFijasRibbonPageGroup.Text = "Facturación Fija"
        '
        'NuevaBarButtonItem
        '
        Me.NuevaBarButtonItem.Caption = "Nueva"
        Me.NuevaBarButtonItem.Id = 8
        Me.NuevaBarButtonItem.LargeImageIndex = 0
        Me.NuevaBarButtonItem.Name = "NuevaBarButtonItem"
        ToolTipTitleItem1.Text = "Nueva"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Crear un nuevo documento de facturación fija"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Soluciones Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.NuevaBarButtonItem.SuperTip = SuperToolTip1
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 9
        Me.EditarBarButtonItem.LargeImageIndex = 2
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem5.Text = "Editar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Editar los datos del documento de facturación fija"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Soluciones Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem4)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip3
        '
        'EliminarBarButtonItem
        '
        Me.EliminarBarButtonItem.Caption = "Eliminar"
        Me.EliminarBarButtonItem.Id = 10
        Me.EliminarBarButtonItem.LargeImageIndex = 1
        Me.EliminarBarButtonItem.Name = "EliminarBarButtonItem"
        ToolTipTitleItem7.Text = "Eliminar"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Eliminar el documento de facturación Fija"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Soluciones Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem5)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.EliminarBarButtonItem.SuperTip = SuperToolTip4
        '
        'AplicarBarButtonItem
        '
        Me.AplicarBarButtonItem.Caption = "Aplicar"
        Me.AplicarBarButtonItem.Id = 12
        Me.AplicarBarButtonItem.LargeImageIndex = 4
        Me.AplicarBarButtonItem.Name = "AplicarBarButtonItem"
        ToolTipTitleItem9.Text = "Aplicar"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Aplica los documentos seleccionados para enviarlos a las facturas pendientes por " &
    "emitir."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Soluciones Ejemplo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem6)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.AplicarBarButtonItem.SuperTip = SuperToolTip5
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
        Me.RemplaseBarButtonItem.LargeImageIndex = 16
        Me.RemplaseBarButtonItem.Name = "RemplaseBarButtonItem"
        '
        'ReplaceBarEditItem
        '
        Me.ReplaceBarEditItem.Caption = "Buscar:"
        Me.ReplaceBarEditItem.Edit = Me.RepositoryItemPopupContainerEdit4
        Me.ReplaceBarEditItem.Id = 31
        Me.ReplaceBarEditItem.Name = "ReplaceBarEditItem"
        Me.ReplaceBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        Me.ReplaceBarEditItem.Width = 200
        '
        'RepositoryItemPopupContainerEdit4
        '
        Me.RepositoryItemPopupContainerEdit4.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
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
        Me.ChangeDescriptionBarButtonItem.LargeImageIndex = 13
        Me.ChangeDescriptionBarButtonItem.Name = "ChangeDescriptionBarButtonItem"
        '
        'BarEditItem1
        '
        Me.BarEditItem1.Caption = "Descripcion"
        Me.BarEditItem1.Edit = Me.RepositoryItemPopupContainerEdit3
        Me.BarEditItem1.Id = 29
        Me.BarEditItem1.Name = "BarEditItem1"
        Me.BarEditItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        Me.BarEditItem1.Width = 200
        '
        'RepositoryItemPopupContainerEdit3
        '
        Me.RepositoryItemPopupContainerEdit3.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemPopupContainerEdit3.Name = "RepositoryItemPopupContainerEdit3"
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
        Me.AllBarButtonItem.LargeImageIndex = 9
        Me.AllBarButtonItem.Name = "AllBarButtonItem"
        '
        'ExpandBarButtonItem
        '
        Me.ExpandBarButtonItem.Caption = "Expandir"
        Me.ExpandBarButtonItem.Id = 19
        Me.ExpandBarButtonItem.LargeImageIndex = 12
        Me.ExpandBarButtonItem.Name = "ExpandBarButtonItem"
        '
        'InitialDateBarEditItem
        '
        Me.InitialDateBarEditItem.Caption = "Fecha Inicial"
        Me.InitialDateBarEditItem.Edit = Me.InitialDateRepositoryItemDateEdit
        Me.InitialDateBarEditItem.Id = 17
        Me.InitialDateBarEditItem.Name = "InitialDateBarEditItem"
        Me.InitialDateBarEditItem.Width = 100
        '
        'InitialDateRepositoryItemDateEdit
        '
        Me.InitialDateRepositoryItemDateEdit.AutoHeight = False
        Me.InitialDateRepositoryItemDateEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.InitialDateRepositoryItemDateEdit.Name = "InitialDateRepositoryItemDateEdit"
        Me.InitialDateRepositoryItemDateEdit.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'FinalDateBarEditItem
        '
        Me.FinalDateBarEditItem.Caption = "Fecha Final"
        Me.FinalDateBarEditItem.Edit = Me.FinalDdateRepositoryItemDateEdit
        Me.FinalDateBarEditItem.Id = 18
        Me.FinalDateBarEditItem.Name = "FinalDateBarEditItem"
        Me.FinalDateBarEditItem.Width = 100
        '
        'FinalDdateRepositoryItemDateEdit
        '
        Me.FinalDdateRepositoryItemDateEdit.AutoHeight = False
        Me.FinalDdateRepositoryItemDateEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.FinalDdateRepositoryItemDateEdit.Name = "FinalDdateRepositoryItemDateEdit"
        Me.FinalDdateRepositoryItemDateEdit.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'ToolsRibbonPageGroup
        '
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.PrintPreviewBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.ExportExcelBarButtonItem)
        Me.ToolsRibbonPageGroup.Name = "ToolsRibbonPageGroup"
        Me.ToolsRibbonPageGroup.Text = "Herramientas"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 13
        Me.SearchBarButtonItem.LargeImageIndex = 7
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        ToolTipTitleItem11.Text = "Buscar"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Activa el panel de búsqueda del grid."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Soluciones Ejemplo"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem7)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.SearchBarButtonItem.SuperTip = SuperToolTip6
        '
        'PrintPreviewBarButtonItem
        '
        Me.PrintPreviewBarButtonItem.Caption = "Vista Previa"
        Me.PrintPreviewBarButtonItem.Id = 14
        Me.PrintPreviewBarButtonItem.LargeImageIndex = 6
        Me.PrintPreviewBarButtonItem.Name = "PrintPreviewBarButtonItem"
        ToolTipTitleItem13.Text = "Vista Previa"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Abre la pantalla de la vista previa a la facturación"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Soluciones Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem8)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.PrintPreviewBarButtonItem.SuperTip = SuperToolTip7
        '
        'ExportExcelBarButtonItem
        '
        Me.ExportExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportExcelBarButtonItem.Id = 15
        Me.ExportExcelBarButtonItem.LargeImageIndex = 5
        Me.ExportExcelBarButtonItem.Name = "ExportExcelBarButtonItem"
        ToolTipTitleItem15.Text = "Exportar a Excel"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Exporta la vista actual del grid a una hoja de Excel."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Soluciones Ejemplo"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem9)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.ExportExcelBarButtonItem.SuperTip = SuperToolTip8
        '
        'DescriptionRepositoryItemMemoExEdit
        '
        Me.DescriptionRepositoryItemMemoExEdit.AutoHeight = False
        Me.DescriptionRepositoryItemMemoExEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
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
        Me.RepositoryItemPopupContainerEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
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
        Me.RepositoryItemPopupContainerEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemPopupContainerEdit2.Name = "RepositoryItemPopupContainerEdit2"
        '
        'RepositoryItemRichTextEdit1
        '
        Me.RepositoryItemRichTextEdit1.Name = "RepositoryItemRichTextEdit1"
        Me.RepositoryItemRichTextEdit1.ShowCaretInReadOnly = False
        '
        'xFEC840010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(838, 579)
        Me.Name = "xFEC840010"
        Me.Text = "PREFACTURAS FIJAS"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrefacturasGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasFijasBandedGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoExEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PeriodicidadRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PeriodicidadRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMRUEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateRepositoryItemDateEdit.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FinalDdateRepositoryItemDateEdit.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FinalDdateRepositoryItemDateEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescriptionRepositoryItemMemoExEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRichTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PrefacturasGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PeriodicidadRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents FacturasFijasRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents FacturasFijasRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents NuevaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EliminarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasFijasBandedGridView As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents RFCGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents RazonSocialGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SubtotalGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents IVAGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents TotalGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PeriodicidadGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SiguienteFechaGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents UltimaEjecucionGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PeriodicidadRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents AplicarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintPreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ToolsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExpedidoEnBandedGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents NotasGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GroupBandedGridColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents RepositoryItemMemoExEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit
    Friend WithEvents RepositoryItemMRUEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMRUEdit
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents AllBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents InitialDateBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents InitialDateRepositoryItemDateEdit As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents FinalDateBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents FinalDdateRepositoryItemDateEdit As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExpandBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents XtraProgressControl1 As MINETRA.WinForms.XtraProgressControl
    Friend WithEvents RepositoryItemPopupContainerEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents ChangeDescriptionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents DescriptionRepositoryItemMemoExEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents RepositoryItemPopupContainerEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents RepositoryItemRichTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemRichTextEdit
    Friend WithEvents BarEditItem1 As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemPopupContainerEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RemplaseBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReplaceBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemPopupContainerEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
End Namespace
