Partial Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    
    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridLevelNode6 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1130011))
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GridViewDocRel = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnIdDocumento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMonedaDR = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipoCambioDR = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMetodoDePagoDR = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNumParcialidad = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnImpSaldoAnt = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnImpPagado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnImpSaldoInsoluto = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControlComplementos = New DevExpress.XtraGrid.GridControl()
        Me.GridViewComplementos = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCompl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCuentaPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFormaDePagoP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMonedaP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipoCambioP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMonto = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNumOperacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfcEmisorCtaOrd = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNomBancoOrdExt = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCtaOrdenante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfcEmisorCtaBen = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCtaBeneficiario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipoCadPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCertPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCadPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSelloPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFechaPago = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.EditComplementoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NewCompBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DelComplementoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GurdarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SimpleButtonComplemento = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControl4 = New DevExpress.XtraLayout.LayoutControl()
        Me.SimpleButtonVistaPrevia = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButtonfactura = New DevExpress.XtraEditors.SimpleButton()
        Me.DeleteButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.LugarExpedicionButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LugarExpedicionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl4.SuspendLayout()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.LugarExpedicionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LugarExpedicionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GurdarBarButtonItem, Me.EditComplementoBarButtonItem, Me.NewCompBarButtonItem, Me.DelComplementoBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1061, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GroupControl2)
        Me.ClientPanel.Controls.Add(Me.GridControlComplementos)
        Me.ClientPanel.Controls.Add(Me.LayoutControl4)
        Me.ClientPanel.Controls.Add(Me.LabelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1061, 475)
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
        'GridViewDocRel
        '
        Me.GridViewDocRel.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnIdDocumento, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnMonedaDR, Me.GridColumnTipoCambioDR, Me.GridColumnMetodoDePagoDR, Me.GridColumnNumParcialidad, Me.GridColumnImpSaldoAnt, Me.GridColumnImpPagado, Me.GridColumnImpSaldoInsoluto, Me.IDGridColumn})
        Me.GridViewDocRel.GridControl = Me.GridControlComplementos
        Me.GridViewDocRel.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        Me.GridViewDocRel.Name = "GridViewDocRel"
        Me.GridViewDocRel.OptionsView.ColumnAutoWidth = False
        '
        'GridColumnIdDocumento
        '
        Me.GridColumnIdDocumento.Caption = "UUID"
        Me.GridColumnIdDocumento.FieldName = "IdDocumento"
        Me.GridColumnIdDocumento.Name = "GridColumnIdDocumento"
        Me.GridColumnIdDocumento.OptionsColumn.AllowEdit = False
        Me.GridColumnIdDocumento.OptionsColumn.ReadOnly = True
        Me.GridColumnIdDocumento.Visible = True
        Me.GridColumnIdDocumento.VisibleIndex = 0
        Me.GridColumnIdDocumento.Width = 380
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Serie"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        Me.GridColumnSerie.Width = 65
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "Folio"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
        Me.GridColumnFolio.Width = 65
        '
        'GridColumnMonedaDR
        '
        Me.GridColumnMonedaDR.Caption = "MonedaDR"
        Me.GridColumnMonedaDR.FieldName = "MonedaDR"
        Me.GridColumnMonedaDR.Name = "GridColumnMonedaDR"
        Me.GridColumnMonedaDR.OptionsColumn.AllowEdit = False
        Me.GridColumnMonedaDR.OptionsColumn.ReadOnly = True
        Me.GridColumnMonedaDR.Width = 50
        '
        'GridColumnTipoCambioDR
        '
        Me.GridColumnTipoCambioDR.Caption = "TipoCambioDR"
        Me.GridColumnTipoCambioDR.FieldName = "TipoCambioDR"
        Me.GridColumnTipoCambioDR.Name = "GridColumnTipoCambioDR"
        Me.GridColumnTipoCambioDR.OptionsColumn.AllowEdit = False
        Me.GridColumnTipoCambioDR.OptionsColumn.ReadOnly = True
        Me.GridColumnTipoCambioDR.Width = 50
        '
        'GridColumnMetodoDePagoDR
        '
        Me.GridColumnMetodoDePagoDR.Caption = "MetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.FieldName = "MetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.Name = "GridColumnMetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.OptionsColumn.AllowEdit = False
        Me.GridColumnMetodoDePagoDR.OptionsColumn.ReadOnly = True
        Me.GridColumnMetodoDePagoDR.Width = 50
        '
        'GridColumnNumParcialidad
        '
        Me.GridColumnNumParcialidad.Caption = "NumParcialidad"
        Me.GridColumnNumParcialidad.DisplayFormat.FormatString = "N2"
        Me.GridColumnNumParcialidad.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnNumParcialidad.FieldName = "NumParcialidad"
        Me.GridColumnNumParcialidad.Name = "GridColumnNumParcialidad"
        Me.GridColumnNumParcialidad.OptionsColumn.AllowEdit = False
        Me.GridColumnNumParcialidad.OptionsColumn.ReadOnly = True
        Me.GridColumnNumParcialidad.Visible = True
        Me.GridColumnNumParcialidad.VisibleIndex = 3
        Me.GridColumnNumParcialidad.Width = 110
        '
        'GridColumnImpSaldoAnt
        '
        Me.GridColumnImpSaldoAnt.Caption = "ImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpSaldoAnt.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpSaldoAnt.FieldName = "ImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.Name = "GridColumnImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.OptionsColumn.AllowEdit = False
        Me.GridColumnImpSaldoAnt.OptionsColumn.ReadOnly = True
        Me.GridColumnImpSaldoAnt.Visible = True
        Me.GridColumnImpSaldoAnt.VisibleIndex = 4
        Me.GridColumnImpSaldoAnt.Width = 100
        '
        'GridColumnImpPagado
        '
        Me.GridColumnImpPagado.Caption = "ImpPagado"
        Me.GridColumnImpPagado.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpPagado.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpPagado.FieldName = "ImpPagado"
        Me.GridColumnImpPagado.Name = "GridColumnImpPagado"
        Me.GridColumnImpPagado.OptionsColumn.AllowEdit = False
        Me.GridColumnImpPagado.OptionsColumn.ReadOnly = True
        Me.GridColumnImpPagado.Visible = True
        Me.GridColumnImpPagado.VisibleIndex = 5
        Me.GridColumnImpPagado.Width = 100
        '
        'GridColumnImpSaldoInsoluto
        '
        Me.GridColumnImpSaldoInsoluto.Caption = "ImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpSaldoInsoluto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpSaldoInsoluto.FieldName = "ImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.Name = "GridColumnImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.OptionsColumn.AllowEdit = False
        Me.GridColumnImpSaldoInsoluto.OptionsColumn.ReadOnly = True
        Me.GridColumnImpSaldoInsoluto.Visible = True
        Me.GridColumnImpSaldoInsoluto.VisibleIndex = 6
        Me.GridColumnImpSaldoInsoluto.Width = 100
        '
        'IDGridColumn
        '
        Me.IDGridColumn.Caption = "ID"
        Me.IDGridColumn.FieldName = "ID"
        Me.IDGridColumn.Name = "IDGridColumn"
        Me.IDGridColumn.OptionsColumn.AllowEdit = False
        Me.IDGridColumn.OptionsColumn.ReadOnly = True
        '
        'GridControlComplementos
        '
        Me.GridControlComplementos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        GridLevelNode6.LevelTemplate = Me.GridViewDocRel
        GridLevelNode6.RelationName = "Doc"
        Me.GridControlComplementos.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode6})
        Me.GridControlComplementos.Location = New System.Drawing.Point(12, 116)
        Me.GridControlComplementos.MainView = Me.GridViewComplementos
        Me.GridControlComplementos.MenuManager = Me.RibbonControl
        Me.GridControlComplementos.Name = "GridControlComplementos"
        Me.GridControlComplementos.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit2})
        Me.GridControlComplementos.Size = New System.Drawing.Size(1032, 329)
        Me.GridControlComplementos.TabIndex = 13
        Me.GridControlComplementos.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewComplementos, Me.GridViewDocRel})
        '
        'GridViewComplementos
        '
        Me.GridViewComplementos.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnID, Me.GridColumnCompl, Me.GridColumnCuentaPago, Me.GridColumnFormaDePagoP, Me.GridColumnMonedaP, Me.GridColumnTipoCambioP, Me.GridColumnMonto, Me.GridColumnNumOperacion, Me.GridColumnRfcEmisorCtaOrd, Me.GridColumnNomBancoOrdExt, Me.GridColumnCtaOrdenante, Me.GridColumnRfcEmisorCtaBen, Me.GridColumnCtaBeneficiario, Me.GridColumnTipoCadPago, Me.GridColumnCertPago, Me.GridColumnCadPago, Me.GridColumnSelloPago, Me.GridColumnRFC, Me.GridColumnFechaPago})
        Me.GridViewComplementos.GridControl = Me.GridControlComplementos
        Me.GridViewComplementos.Name = "GridViewComplementos"
        '
        'GridColumnID
        '
        Me.GridColumnID.Caption = "ID"
        Me.GridColumnID.FieldName = "ID"
        Me.GridColumnID.Name = "GridColumnID"
        Me.GridColumnID.OptionsColumn.ReadOnly = True
        '
        'GridColumnCompl
        '
        Me.GridColumnCompl.Caption = "Complemento"
        Me.GridColumnCompl.FieldName = "Complemento"
        Me.GridColumnCompl.Name = "GridColumnCompl"
        Me.GridColumnCompl.OptionsColumn.AllowEdit = False
        Me.GridColumnCompl.OptionsColumn.ReadOnly = True
        Me.GridColumnCompl.Visible = True
        Me.GridColumnCompl.VisibleIndex = 0
        Me.GridColumnCompl.Width = 85
        '
        'GridColumnCuentaPago
        '
        Me.GridColumnCuentaPago.Caption = "CuentaPago"
        Me.GridColumnCuentaPago.FieldName = "CuentaPago"
        Me.GridColumnCuentaPago.Name = "GridColumnCuentaPago"
        Me.GridColumnCuentaPago.OptionsColumn.AllowEdit = False
        Me.GridColumnCuentaPago.OptionsColumn.ReadOnly = True
        Me.GridColumnCuentaPago.Visible = True
        Me.GridColumnCuentaPago.VisibleIndex = 1
        Me.GridColumnCuentaPago.Width = 71
        '
        'GridColumnFormaDePagoP
        '
        Me.GridColumnFormaDePagoP.Caption = "FormaDePagoP"
        Me.GridColumnFormaDePagoP.FieldName = "FormaDePagoP"
        Me.GridColumnFormaDePagoP.Name = "GridColumnFormaDePagoP"
        Me.GridColumnFormaDePagoP.OptionsColumn.AllowEdit = False
        Me.GridColumnFormaDePagoP.OptionsColumn.ReadOnly = True
        Me.GridColumnFormaDePagoP.Visible = True
        Me.GridColumnFormaDePagoP.VisibleIndex = 2
        Me.GridColumnFormaDePagoP.Width = 71
        '
        'GridColumnMonedaP
        '
        Me.GridColumnMonedaP.Caption = "MonedaP"
        Me.GridColumnMonedaP.FieldName = "MonedaP"
        Me.GridColumnMonedaP.Name = "GridColumnMonedaP"
        Me.GridColumnMonedaP.OptionsColumn.AllowEdit = False
        Me.GridColumnMonedaP.OptionsColumn.ReadOnly = True
        Me.GridColumnMonedaP.Visible = True
        Me.GridColumnMonedaP.VisibleIndex = 3
        Me.GridColumnMonedaP.Width = 71
        '
        'GridColumnTipoCambioP
        '
        Me.GridColumnTipoCambioP.Caption = "TipoCambioP"
        Me.GridColumnTipoCambioP.FieldName = "TipoCambioP"
        Me.GridColumnTipoCambioP.Name = "GridColumnTipoCambioP"
        Me.GridColumnTipoCambioP.OptionsColumn.AllowEdit = False
        Me.GridColumnTipoCambioP.OptionsColumn.ReadOnly = True
        Me.GridColumnTipoCambioP.Visible = True
        Me.GridColumnTipoCambioP.VisibleIndex = 4
        Me.GridColumnTipoCambioP.Width = 71
        '
        'GridColumnMonto
        '
        Me.GridColumnMonto.Caption = "Monto"
        Me.GridColumnMonto.DisplayFormat.FormatString = "N2"
        Me.GridColumnMonto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnMonto.FieldName = "Monto"
        Me.GridColumnMonto.Name = "GridColumnMonto"
        Me.GridColumnMonto.OptionsColumn.ReadOnly = True
        Me.GridColumnMonto.Visible = True
        Me.GridColumnMonto.VisibleIndex = 5
        Me.GridColumnMonto.Width = 71
        '
        'GridColumnNumOperacion
        '
        Me.GridColumnNumOperacion.Caption = "NumOperacion"
        Me.GridColumnNumOperacion.FieldName = "NumOperacion"
        Me.GridColumnNumOperacion.Name = "GridColumnNumOperacion"
        Me.GridColumnNumOperacion.OptionsColumn.AllowEdit = False
        Me.GridColumnNumOperacion.OptionsColumn.ReadOnly = True
        '
        'GridColumnRfcEmisorCtaOrd
        '
        Me.GridColumnRfcEmisorCtaOrd.Caption = "RfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.FieldName = "RfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.Name = "GridColumnRfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.OptionsColumn.AllowEdit = False
        Me.GridColumnRfcEmisorCtaOrd.OptionsColumn.ReadOnly = True
        '
        'GridColumnNomBancoOrdExt
        '
        Me.GridColumnNomBancoOrdExt.Caption = "NomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.FieldName = "NomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.Name = "GridColumnNomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.OptionsColumn.AllowEdit = False
        Me.GridColumnNomBancoOrdExt.OptionsColumn.ReadOnly = True
        '
        'GridColumnCtaOrdenante
        '
        Me.GridColumnCtaOrdenante.Caption = "CtaOrdenante"
        Me.GridColumnCtaOrdenante.FieldName = "CtaOrdenante"
        Me.GridColumnCtaOrdenante.Name = "GridColumnCtaOrdenante"
        Me.GridColumnCtaOrdenante.OptionsColumn.AllowEdit = False
        Me.GridColumnCtaOrdenante.OptionsColumn.ReadOnly = True
        '
        'GridColumnRfcEmisorCtaBen
        '
        Me.GridColumnRfcEmisorCtaBen.Caption = "RfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.FieldName = "RfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.Name = "GridColumnRfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.OptionsColumn.AllowEdit = False
        Me.GridColumnRfcEmisorCtaBen.OptionsColumn.ReadOnly = True
        '
        'GridColumnCtaBeneficiario
        '
        Me.GridColumnCtaBeneficiario.Caption = "CtaBeneficiario"
        Me.GridColumnCtaBeneficiario.FieldName = "CtaBeneficiario"
        Me.GridColumnCtaBeneficiario.Name = "GridColumnCtaBeneficiario"
        Me.GridColumnCtaBeneficiario.OptionsColumn.AllowEdit = False
        Me.GridColumnCtaBeneficiario.OptionsColumn.ReadOnly = True
        '
        'GridColumnTipoCadPago
        '
        Me.GridColumnTipoCadPago.Caption = "TipoCadPago"
        Me.GridColumnTipoCadPago.FieldName = "TipoCadPago"
        Me.GridColumnTipoCadPago.Name = "GridColumnTipoCadPago"
        Me.GridColumnTipoCadPago.OptionsColumn.AllowEdit = False
        Me.GridColumnTipoCadPago.OptionsColumn.ReadOnly = True
        '
        'GridColumnCertPago
        '
        Me.GridColumnCertPago.Caption = "CertPago"
        Me.GridColumnCertPago.FieldName = "CertPago"
        Me.GridColumnCertPago.Name = "GridColumnCertPago"
        Me.GridColumnCertPago.OptionsColumn.AllowEdit = False
        Me.GridColumnCertPago.OptionsColumn.ReadOnly = True
        '
        'GridColumnCadPago
        '
        Me.GridColumnCadPago.Caption = "CadPago"
        Me.GridColumnCadPago.FieldName = "CadPago"
        Me.GridColumnCadPago.Name = "GridColumnCadPago"
        Me.GridColumnCadPago.OptionsColumn.AllowEdit = False
        Me.GridColumnCadPago.OptionsColumn.ReadOnly = True
        '
        'GridColumnSelloPago
        '
        Me.GridColumnSelloPago.Caption = "SelloPago"
        Me.GridColumnSelloPago.FieldName = "SelloPago"
        Me.GridColumnSelloPago.Name = "GridColumnSelloPago"
        Me.GridColumnSelloPago.OptionsColumn.AllowEdit = False
        Me.GridColumnSelloPago.OptionsColumn.ReadOnly = True
        '
        'GridColumnRFC
        '
        Me.GridColumnRFC.Caption = "RFC"
        Me.GridColumnRFC.FieldName = "RFC"
        Me.GridColumnRFC.Name = "GridColumnRFC"
        Me.GridColumnRFC.OptionsColumn.AllowEdit = False
        Me.GridColumnRFC.OptionsColumn.ReadOnly = True
        '
        'GridColumnFechaPago
        '
        Me.GridColumnFechaPago.Caption = "FechaPago"
        Me.GridColumnFechaPago.DisplayFormat.FormatString = "G"
        Me.GridColumnFechaPago.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFechaPago.FieldName = "FechaPago"
        Me.GridColumnFechaPago.Name = "GridColumnFechaPago"
        Me.GridColumnFechaPago.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaPago.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaPago.Visible = True
        Me.GridColumnFechaPago.VisibleIndex = 6
        Me.GridColumnFechaPago.Width = 72
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.EditComplementoBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.NewCompBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.DelComplementoBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Procesos"
        '
        'EditComplementoBarButtonItem
        '
        Me.EditComplementoBarButtonItem.Caption = "Editar Complemento"
        Me.EditComplementoBarButtonItem.Id = 10
        Me.EditComplementoBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.EditComplementoBarButtonItem.Name = "EditComplementoBarButtonItem"
        '
        'NewCompBarButtonItem
        '
        Me.NewCompBarButtonItem.Caption = "Nuevo Complemento"
        Me.NewCompBarButtonItem.Id = 11
        Me.NewCompBarButtonItem.ImageOptions.LargeImageIndex = 3
        Me.NewCompBarButtonItem.Name = "NewCompBarButtonItem"
        '
        'DelComplementoBarButtonItem
        '
        Me.DelComplementoBarButtonItem.Caption = "Eliminar Complemento"
        Me.DelComplementoBarButtonItem.Id = 12
        Me.DelComplementoBarButtonItem.ImageOptions.LargeImageIndex = 5
        Me.DelComplementoBarButtonItem.Name = "DelComplementoBarButtonItem"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GurdarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'GurdarBarButtonItem
        '
        Me.GurdarBarButtonItem.Caption = "Timbrar Pago"
        Me.GurdarBarButtonItem.Id = 9
        Me.GurdarBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.GurdarBarButtonItem.Name = "GurdarBarButtonItem"
        '
        'SimpleButtonComplemento
        '
        Me.SimpleButtonComplemento.ImageOptions.Image = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.AddIcon24x24
        Me.SimpleButtonComplemento.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonComplemento.Location = New System.Drawing.Point(12, 12)
        Me.SimpleButtonComplemento.Name = "SimpleButtonComplemento"
        Me.SimpleButtonComplemento.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonComplemento.StyleController = Me.LayoutControl4
        ToolTipTitleItem17.Text = "Insertar Complemento"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Inserta un complemento vacio."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Northwind Sistemas"
        SuperToolTip6.Items.Add(ToolTipTitleItem17)
        SuperToolTip6.Items.Add(ToolTipItem17)
        SuperToolTip6.Items.Add(ToolTipTitleItem18)
        Me.SimpleButtonComplemento.SuperTip = SuperToolTip6
        Me.SimpleButtonComplemento.TabIndex = 2
        '
        'LayoutControl4
        '
        Me.LayoutControl4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonComplemento)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonVistaPrevia)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonfactura)
        Me.LayoutControl4.Controls.Add(Me.DeleteButton)
        Me.LayoutControl4.Location = New System.Drawing.Point(1050, 17)
        Me.LayoutControl4.Name = "LayoutControl4"
        Me.LayoutControl4.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(1029, 151, 250, 350))
        Me.LayoutControl4.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl4.Root = Me.LayoutControlGroup4
        Me.LayoutControl4.Size = New System.Drawing.Size(58, 195)
        Me.LayoutControl4.TabIndex = 17
        Me.LayoutControl4.Text = "LayoutControl4"
        '
        'SimpleButtonVistaPrevia
        '
        Me.SimpleButtonVistaPrevia.ImageOptions.Image = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.VerIcon24x24
        Me.SimpleButtonVistaPrevia.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonVistaPrevia.Location = New System.Drawing.Point(12, 153)
        Me.SimpleButtonVistaPrevia.Name = "SimpleButtonVistaPrevia"
        Me.SimpleButtonVistaPrevia.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonVistaPrevia.StyleController = Me.LayoutControl4
        ToolTipTitleItem5.Text = "Ver Complemento"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Visualiza el complemento seleccionado."
        ToolTipTitleItem19.LeftIndent = 6
        ToolTipTitleItem19.Text = "Northwind Sistemas"
        SuperToolTip7.Items.Add(ToolTipTitleItem5)
        SuperToolTip7.Items.Add(ToolTipItem5)
        SuperToolTip7.Items.Add(ToolTipTitleItem19)
        Me.SimpleButtonVistaPrevia.SuperTip = SuperToolTip7
        Me.SimpleButtonVistaPrevia.TabIndex = 2
        '
        'SimpleButtonfactura
        '
        Me.SimpleButtonfactura.ImageOptions.Image = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.CollapeRigthIcon24x24
        Me.SimpleButtonfactura.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonfactura.Location = New System.Drawing.Point(12, 46)
        Me.SimpleButtonfactura.Name = "SimpleButtonfactura"
        Me.SimpleButtonfactura.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonfactura.StyleController = Me.LayoutControl4
        ToolTipTitleItem6.Text = "Importar factura"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Importa documentos para el complemento seleccionado."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Northwind Sistemas"
        SuperToolTip8.Items.Add(ToolTipTitleItem6)
        SuperToolTip8.Items.Add(ToolTipItem6)
        SuperToolTip8.Items.Add(ToolTipTitleItem20)
        Me.SimpleButtonfactura.SuperTip = SuperToolTip8
        Me.SimpleButtonfactura.TabIndex = 5
        '
        'DeleteButton
        '
        Me.DeleteButton.ImageOptions.Image = Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.DelIcon24x24
        Me.DeleteButton.ImageOptions.ImageList = Me.GeneralSmallImageCollection
        Me.DeleteButton.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.DeleteButton.Location = New System.Drawing.Point(12, 80)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(34, 30)
        Me.DeleteButton.StyleController = Me.LayoutControl4
        ToolTipTitleItem7.Text = "Eliminar Complemento"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Elimina el complemento seleccionado."
        ToolTipTitleItem21.LeftIndent = 6
        ToolTipTitleItem21.Text = "Northwind Sistemas"
        SuperToolTip9.Items.Add(ToolTipTitleItem7)
        SuperToolTip9.Items.Add(ToolTipItem7)
        SuperToolTip9.Items.Add(ToolTipTitleItem21)
        Me.DeleteButton.SuperTip = SuperToolTip9
        Me.DeleteButton.TabIndex = 18
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup4.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup4.GroupBordersVisible = False
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem9, Me.LayoutControlItem4, Me.LayoutControlItem1, Me.LayoutControlItem8, Me.EmptySpaceItem2})
        Me.LayoutControlGroup4.Name = "Root"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(58, 195)
        Me.LayoutControlGroup4.TextVisible = False
        Me.LayoutControlGroup4.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.DeleteButton
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 68)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SimpleButtonfactura
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 34)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SimpleButtonComplemento
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.SimpleButtonVistaPrevia
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 141)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextVisible = False
        Me.LayoutControlItem8.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 102)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(38, 39)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SimpleButton3)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(1232, 22, 250, 350))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(394, 97)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'SimpleButton3
        '
        Me.SimpleButton3.Location = New System.Drawing.Point(294, 63)
        Me.SimpleButton3.Name = "SimpleButton3"
        Me.SimpleButton3.Size = New System.Drawing.Size(88, 22)
        Me.SimpleButton3.StyleController = Me.LayoutControl1
        Me.SimpleButton3.TabIndex = 6
        Me.SimpleButton3.Text = "SimpleButton3"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem3, Me.EmptySpaceItem1})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(394, 97)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.CustomizationFormText = "Fecha Fin"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(374, 51)
        Me.LayoutControlItem2.Text = "Fecha Fin"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(46, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SimpleButton3
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(282, 51)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(92, 26)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 51)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(282, 26)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 6)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(225, 23)
        Me.LabelControl1.TabIndex = 14
        Me.LabelControl1.Text = "Complementos de Pago"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Timbrar32x32.png")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.AddIcon, "AddIcon", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 3)
        Me.ImageCollection1.Images.SetKeyName(3, "AddIcon")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.CollapeRigthIcon24x24, "CollapeRigthIcon24x24", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 4)
        Me.ImageCollection1.Images.SetKeyName(4, "CollapeRigthIcon24x24")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.DelIcon, "DelIcon", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 5)
        Me.ImageCollection1.Images.SetKeyName(5, "DelIcon")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.draw_24, "draw_24", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 6)
        Me.ImageCollection1.Images.SetKeyName(6, "draw_24")
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.LayoutControl3)
        Me.GroupControl2.Location = New System.Drawing.Point(12, 35)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(1022, 70)
        Me.GroupControl2.TabIndex = 18
        Me.GroupControl2.Text = "Datos Emisor"
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.LugarExpedicionButtonEdit)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(2, 20)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(784, 683, 650, 400))
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(1018, 48)
        Me.LayoutControl3.TabIndex = 0
        Me.LayoutControl3.Text = "LayoutControl3"
        '
        'LugarExpedicionButtonEdit
        '
        Me.LugarExpedicionButtonEdit.Location = New System.Drawing.Point(113, 12)
        Me.LugarExpedicionButtonEdit.MenuManager = Me.RibbonControl
        Me.LugarExpedicionButtonEdit.Name = "LugarExpedicionButtonEdit"
        Me.LugarExpedicionButtonEdit.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.LugarExpedicionButtonEdit.Properties.Appearance.Options.UseBackColor = True
        Me.LugarExpedicionButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.LugarExpedicionButtonEdit.Size = New System.Drawing.Size(893, 20)
        Me.LugarExpedicionButtonEdit.StyleController = Me.LayoutControl3
        ToolTipTitleItem22.Text = "Lugar Expedición"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Se selecciona una sucursal como lugar de expedición."
        ToolTipTitleItem23.LeftIndent = 6
        ToolTipTitleItem23.Text = "Northwind Sistemas"
        SuperToolTip10.Items.Add(ToolTipTitleItem22)
        SuperToolTip10.Items.Add(ToolTipItem8)
        SuperToolTip10.Items.Add(ToolTipTitleItem23)
        Me.LugarExpedicionButtonEdit.SuperTip = SuperToolTip10
        Me.LugarExpedicionButtonEdit.TabIndex = 4
        Me.LugarExpedicionButtonEdit.Tag = "SUCURSAL"
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LugarExpedicionLayoutControlItem})
        Me.LayoutControlGroup3.Name = "Root"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(1018, 48)
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LugarExpedicionLayoutControlItem
        '
        Me.LugarExpedicionLayoutControlItem.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.LugarExpedicionLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LugarExpedicionLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.LugarExpedicionLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.LugarExpedicionLayoutControlItem.Control = Me.LugarExpedicionButtonEdit
        Me.LugarExpedicionLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.LugarExpedicionLayoutControlItem.Name = "LugarExpedicionLayoutControlItem"
        Me.LugarExpedicionLayoutControlItem.Size = New System.Drawing.Size(998, 28)
        Me.LugarExpedicionLayoutControlItem.Text = "Lugar Expedición:"
        Me.LugarExpedicionLayoutControlItem.TextSize = New System.Drawing.Size(98, 13)
        '
        'xFEC1130011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1061, 636)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "xFEC1130011"
        Me.Text = "xFEC1130011"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl4.ResumeLayout(False)
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.LugarExpedicionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LugarExpedicionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
