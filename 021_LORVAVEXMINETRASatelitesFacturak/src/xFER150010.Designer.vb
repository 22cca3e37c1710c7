<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFER150010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFER150010))
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.Facturas = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.Polizas = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.TextEditPolizaCancelacion = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditPoliza = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditRFC = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditFolio = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditSaldoFactura = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditStatusCancelacion = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditFechaFactura = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditFechaTimbrado = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditUUID = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditSerie = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditRazonSocial = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.Razon = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Facturas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Polizas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.TextEditPolizaCancelacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditPoliza.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFolio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditSaldoFactura.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditStatusCancelacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFechaFactura.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFechaTimbrado.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditUUID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditSerie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditRazonSocial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Razon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Far
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1026, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.AutoSize = True
        Me.ClientPanel.Controls.Add(Me.PanelControl2)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1026, 358)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'Facturas
        '
        Me.Facturas.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn17, Me.GridColumn18, Me.GridColumn19})
        Me.Facturas.GridControl = Me.GridControl1
        Me.Facturas.Name = "Facturas"
        Me.Facturas.OptionsView.ShowGroupPanel = False
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = "FolioSerie"
        Me.GridColumn17.FieldName = "FolioSerie"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.OptionsColumn.ReadOnly = True
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 0
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = "FolioNumber"
        Me.GridColumn18.FieldName = "FolioNumber"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.OptionsColumn.ReadOnly = True
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 1
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = "UUID"
        Me.GridColumn19.FieldName = "UUID"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.OptionsColumn.ReadOnly = True
        Me.GridColumn19.Visible = True
        Me.GridColumn19.VisibleIndex = 2
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.Facturas
        GridLevelNode1.RelationName = "MovimientoPoliza"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.Polizas
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(1022, 237)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.Polizas, Me.Facturas})
        '
        'Polizas
        '
        Me.Polizas.Appearance.FooterPanel.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.Polizas.Appearance.FooterPanel.Options.UseFont = True
        Me.Polizas.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn7, Me.GridColumn3, Me.GridColumn2, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6})
        Me.Polizas.GridControl = Me.GridControl1
        Me.Polizas.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "cargo", Nothing, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "credito", Nothing, "")})
        Me.Polizas.Name = "Polizas"
        Me.Polizas.OptionsSelection.MultiSelect = True
        Me.Polizas.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.Polizas.OptionsView.ShowFooter = True
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Cuenta Contable"
        Me.GridColumn1.FieldName = "CVECTACONTABLE"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "FolioPoliza"
        Me.GridColumn7.FieldName = "FolioPoliza"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Folio Factura"
        Me.GridColumn3.FieldName = "NumReferencia"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "NumReferencia", "{0}")})
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Tipo"
        Me.GridColumn2.FieldName = "cvebusqueda1"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 3
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Descripción"
        Me.GridColumn4.FieldName = "ReferenciaMovto"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 4
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Cargo"
        Me.GridColumn5.DisplayFormat.FormatString = "c2"
        Me.GridColumn5.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn5.FieldName = "CARGO"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "CARGO", "SUMA={0:#.##}")})
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 5
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Credito"
        Me.GridColumn6.DisplayFormat.FormatString = "c2"
        Me.GridColumn6.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn6.FieldName = "CREDITO"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "CREDITO", "SUMA={0:#.##}")})
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 6
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1026, 117)
        Me.PanelControl1.TabIndex = 0
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.TextEditPolizaCancelacion)
        Me.LayoutControl1.Controls.Add(Me.TextEditPoliza)
        Me.LayoutControl1.Controls.Add(Me.TextEditRFC)
        Me.LayoutControl1.Controls.Add(Me.TextEditFolio)
        Me.LayoutControl1.Controls.Add(Me.TextEditSaldoFactura)
        Me.LayoutControl1.Controls.Add(Me.TextEditStatusCancelacion)
        Me.LayoutControl1.Controls.Add(Me.TextEditFechaFactura)
        Me.LayoutControl1.Controls.Add(Me.TextEditFechaTimbrado)
        Me.LayoutControl1.Controls.Add(Me.TextEditUUID)
        Me.LayoutControl1.Controls.Add(Me.TextEditSerie)
        Me.LayoutControl1.Controls.Add(Me.TextEditRazonSocial)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(56, 174, 650, 400))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1022, 121)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'TextEditPolizaCancelacion
        '
        Me.TextEditPolizaCancelacion.Location = New System.Drawing.Point(771, 60)
        Me.TextEditPolizaCancelacion.MenuManager = Me.RibbonControl
        Me.TextEditPolizaCancelacion.Name = "TextEditPolizaCancelacion"
        Me.TextEditPolizaCancelacion.Properties.ReadOnly = True
        Me.TextEditPolizaCancelacion.Size = New System.Drawing.Size(239, 20)
        Me.TextEditPolizaCancelacion.StyleController = Me.LayoutControl1
        Me.TextEditPolizaCancelacion.TabIndex = 17
        '
        'TextEditPoliza
        '
        Me.TextEditPoliza.Location = New System.Drawing.Point(602, 36)
        Me.TextEditPoliza.MenuManager = Me.RibbonControl
        Me.TextEditPoliza.Name = "TextEditPoliza"
        Me.TextEditPoliza.Properties.ReadOnly = True
        Me.TextEditPoliza.Size = New System.Drawing.Size(408, 20)
        Me.TextEditPoliza.StyleController = Me.LayoutControl1
        Me.TextEditPoliza.TabIndex = 16
        '
        'TextEditRFC
        '
        Me.TextEditRFC.Location = New System.Drawing.Point(102, 12)
        Me.TextEditRFC.MenuManager = Me.RibbonControl
        Me.TextEditRFC.Name = "TextEditRFC"
        Me.TextEditRFC.Properties.ReadOnly = True
        Me.TextEditRFC.Size = New System.Drawing.Size(406, 20)
        Me.TextEditRFC.StyleController = Me.LayoutControl1
        Me.TextEditRFC.TabIndex = 14
        '
        'TextEditFolio
        '
        Me.TextEditFolio.EditValue = ""
        Me.TextEditFolio.Location = New System.Drawing.Point(102, 60)
        Me.TextEditFolio.MenuManager = Me.RibbonControl
        Me.TextEditFolio.Name = "TextEditFolio"
        Me.TextEditFolio.Properties.ReadOnly = True
        Me.TextEditFolio.Size = New System.Drawing.Size(155, 20)
        Me.TextEditFolio.StyleController = Me.LayoutControl1
        Me.TextEditFolio.TabIndex = 13
        '
        'TextEditSaldoFactura
        '
        Me.TextEditSaldoFactura.Location = New System.Drawing.Point(602, 84)
        Me.TextEditSaldoFactura.MenuManager = Me.RibbonControl
        Me.TextEditSaldoFactura.Name = "TextEditSaldoFactura"
        Me.TextEditSaldoFactura.Properties.DisplayFormat.FormatString = "c2"
        Me.TextEditSaldoFactura.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TextEditSaldoFactura.Properties.ReadOnly = True
        Me.TextEditSaldoFactura.Size = New System.Drawing.Size(408, 20)
        Me.TextEditSaldoFactura.StyleController = Me.LayoutControl1
        Me.TextEditSaldoFactura.TabIndex = 12
        '
        'TextEditStatusCancelacion
        '
        Me.TextEditStatusCancelacion.Location = New System.Drawing.Point(602, 60)
        Me.TextEditStatusCancelacion.MenuManager = Me.RibbonControl
        Me.TextEditStatusCancelacion.Name = "TextEditStatusCancelacion"
        Me.TextEditStatusCancelacion.Properties.ReadOnly = True
        Me.TextEditStatusCancelacion.Size = New System.Drawing.Size(75, 20)
        Me.TextEditStatusCancelacion.StyleController = Me.LayoutControl1
        Me.TextEditStatusCancelacion.TabIndex = 11
        '
        'TextEditFechaFactura
        '
        Me.TextEditFechaFactura.Location = New System.Drawing.Point(586, 12)
        Me.TextEditFechaFactura.MenuManager = Me.RibbonControl
        Me.TextEditFechaFactura.Name = "TextEditFechaFactura"
        Me.TextEditFechaFactura.Properties.ReadOnly = True
        Me.TextEditFechaFactura.Size = New System.Drawing.Size(172, 20)
        Me.TextEditFechaFactura.StyleController = Me.LayoutControl1
        Me.TextEditFechaFactura.TabIndex = 10
        '
        'TextEditFechaTimbrado
        '
        Me.TextEditFechaTimbrado.Location = New System.Drawing.Point(843, 12)
        Me.TextEditFechaTimbrado.MenuManager = Me.RibbonControl
        Me.TextEditFechaTimbrado.Name = "TextEditFechaTimbrado"
        Me.TextEditFechaTimbrado.Properties.ReadOnly = True
        Me.TextEditFechaTimbrado.Size = New System.Drawing.Size(167, 20)
        Me.TextEditFechaTimbrado.StyleController = Me.LayoutControl1
        Me.TextEditFechaTimbrado.TabIndex = 9
        '
        'TextEditUUID
        '
        Me.TextEditUUID.Location = New System.Drawing.Point(42, 84)
        Me.TextEditUUID.MenuManager = Me.RibbonControl
        Me.TextEditUUID.Name = "TextEditUUID"
        Me.TextEditUUID.Properties.ReadOnly = True
        Me.TextEditUUID.Size = New System.Drawing.Size(466, 20)
        Me.TextEditUUID.StyleController = Me.LayoutControl1
        Me.TextEditUUID.TabIndex = 8
        '
        'TextEditSerie
        '
        Me.TextEditSerie.Location = New System.Drawing.Point(290, 60)
        Me.TextEditSerie.MenuManager = Me.RibbonControl
        Me.TextEditSerie.Name = "TextEditSerie"
        Me.TextEditSerie.Properties.ReadOnly = True
        Me.TextEditSerie.Size = New System.Drawing.Size(218, 20)
        Me.TextEditSerie.StyleController = Me.LayoutControl1
        Me.TextEditSerie.TabIndex = 7
        '
        'TextEditRazonSocial
        '
        Me.TextEditRazonSocial.Location = New System.Drawing.Point(77, 36)
        Me.TextEditRazonSocial.MenuManager = Me.RibbonControl
        Me.TextEditRazonSocial.Name = "TextEditRazonSocial"
        Me.TextEditRazonSocial.Properties.ReadOnly = True
        Me.TextEditRazonSocial.Size = New System.Drawing.Size(431, 20)
        Me.TextEditRazonSocial.StyleController = Me.LayoutControl1
        Me.TextEditRazonSocial.TabIndex = 5
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem6, Me.LayoutControlItem1, Me.LayoutControlItem8, Me.LayoutControlItem7, Me.Razon, Me.LayoutControlItem3, Me.LayoutControlItem5, Me.LayoutControlItem4, Me.LayoutControlItem9, Me.LayoutControlItem10})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1022, 121)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.TextEditSerie
        Me.LayoutControlItem2.Location = New System.Drawing.Point(249, 48)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(251, 24)
        Me.LayoutControlItem2.Text = "Serie"
        Me.LayoutControlItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(24, 13)
        Me.LayoutControlItem2.TextToControlDistance = 5
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.TextEditStatusCancelacion
        Me.LayoutControlItem6.Location = New System.Drawing.Point(500, 48)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(169, 24)
        Me.LayoutControlItem6.Text = "Cancelado"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(87, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.TextEditFolio
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(249, 24)
        Me.LayoutControlItem1.Text = "Folio Factura"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(87, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.TextEditRFC
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(500, 24)
        Me.LayoutControlItem8.Text = "RFC Receptor"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(87, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.TextEditSaldoFactura
        Me.LayoutControlItem7.Location = New System.Drawing.Point(500, 72)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(502, 29)
        Me.LayoutControlItem7.Text = "Saldo"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(87, 13)
        '
        'Razon
        '
        Me.Razon.Control = Me.TextEditRazonSocial
        Me.Razon.Location = New System.Drawing.Point(0, 24)
        Me.Razon.Name = "Razon"
        Me.Razon.Size = New System.Drawing.Size(500, 24)
        Me.Razon.Text = "Razón Social"
        Me.Razon.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.Razon.TextSize = New System.Drawing.Size(60, 13)
        Me.Razon.TextToControlDistance = 5
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.TextEditUUID
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(500, 29)
        Me.LayoutControlItem3.Text = "UUID"
        Me.LayoutControlItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(25, 13)
        Me.LayoutControlItem3.TextToControlDistance = 5
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.TextEditFechaFactura
        Me.LayoutControlItem5.Location = New System.Drawing.Point(500, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(250, 24)
        Me.LayoutControlItem5.Text = "Fecha Factura"
        Me.LayoutControlItem5.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(69, 13)
        Me.LayoutControlItem5.TextToControlDistance = 5
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.TextEditFechaTimbrado
        Me.LayoutControlItem4.Location = New System.Drawing.Point(750, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(252, 24)
        Me.LayoutControlItem4.Text = "Fecha Timbrado"
        Me.LayoutControlItem4.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(76, 13)
        Me.LayoutControlItem4.TextToControlDistance = 5
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.TextEditPoliza
        Me.LayoutControlItem9.Location = New System.Drawing.Point(500, 24)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(502, 24)
        Me.LayoutControlItem9.Text = "Poliza"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(87, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.TextEditPolizaCancelacion
        Me.LayoutControlItem10.Location = New System.Drawing.Point(669, 48)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(333, 24)
        Me.LayoutControlItem10.Text = "Poliza Cancelación"
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(87, 13)
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 117)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(1026, 241)
        Me.PanelControl2.TabIndex = 1
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "RibbonPage1"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Contabilizar Factura"
        Me.BarButtonItem1.Id = 9
        Me.BarButtonItem1.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem1.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'xFER150010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1026, 519)
        Me.IconOptions.Icon = CType(resources.GetObject("xFER150010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFER150010"
        Me.Text = "Movimientos de Poliza"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Facturas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Polizas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.TextEditPolizaCancelacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditPoliza.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFolio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditSaldoFactura.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditStatusCancelacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFechaFactura.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFechaTimbrado.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditUUID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditSerie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditRazonSocial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Razon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents Polizas As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Facturas As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn17 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn18 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn19 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents TextEditRazonSocial As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents Razon As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TextEditFechaTimbrado As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditUUID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditSerie As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TextEditStatusCancelacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditFechaFactura As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TextEditSaldoFactura As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents TextEditRFC As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditFolio As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents TextEditPolizaCancelacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditPoliza As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
End Class
