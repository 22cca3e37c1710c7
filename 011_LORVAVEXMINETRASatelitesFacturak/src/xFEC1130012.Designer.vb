<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1130012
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1130012))
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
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
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemModificar = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemTimbrar = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.LugarExpedicionButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LugarExpedicionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.TextEditRazon = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditNombre = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditRFC = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.LugarExpedicionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LugarExpedicionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.TextEditRazon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditNombre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemTimbrar, Me.BarButtonItemModificar})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1075, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1075, 500)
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
        'RepositoryItemProgressBar1
        '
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
        GridLevelNode1.LevelTemplate = Me.GridViewDocRel
        GridLevelNode1.RelationName = "Doc"
        Me.GridControlComplementos.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControlComplementos.Location = New System.Drawing.Point(12, 208)
        Me.GridControlComplementos.MainView = Me.GridViewComplementos
        Me.GridControlComplementos.MenuManager = Me.RibbonControl
        Me.GridControlComplementos.Name = "GridControlComplementos"
        Me.GridControlComplementos.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit2})
        Me.GridControlComplementos.Size = New System.Drawing.Size(1051, 280)
        Me.GridControlComplementos.TabIndex = 14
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
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemModificar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemTimbrar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'BarButtonItemModificar
        '
        Me.BarButtonItemModificar.Caption = "Editar Complemento"
        Me.BarButtonItemModificar.Id = 10
        Me.BarButtonItemModificar.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItemModificar.Name = "BarButtonItemModificar"
        Me.BarButtonItemModificar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem1.Text = "Editar Complemento"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Permite editar el contenido del complemento"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItemModificar.SuperTip = SuperToolTip1
        '
        'BarButtonItemTimbrar
        '
        Me.BarButtonItemTimbrar.Caption = "Timbrar Pago"
        Me.BarButtonItemTimbrar.Id = 9
        Me.BarButtonItemTimbrar.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItemTimbrar.Name = "BarButtonItemTimbrar"
        Me.BarButtonItemTimbrar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem3.Text = "Timbrar Pago"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Permite timbrar el pago con el PAC seleccionado"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarButtonItemTimbrar.SuperTip = SuperToolTip2
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Timbrar32x32.png")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.AddIcon, "AddIcon", GetType(My.Resources.Resources), 3)
        Me.ImageCollection1.Images.SetKeyName(3, "AddIcon")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.CollapeRigthIcon24x24, "CollapeRigthIcon24x24", GetType(My.Resources.Resources), 4)
        Me.ImageCollection1.Images.SetKeyName(4, "CollapeRigthIcon24x24")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.DelIcon, "DelIcon", GetType(My.Resources.Resources), 5)
        Me.ImageCollection1.Images.SetKeyName(5, "DelIcon")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.draw_24, "draw_24", GetType(My.Resources.Resources), 6)
        Me.ImageCollection1.Images.SetKeyName(6, "draw_24")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GroupControl2)
        Me.LayoutControl1.Controls.Add(Me.GridControlComplementos)
        Me.LayoutControl1.Controls.Add(Me.GroupControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(979, 246, 650, 400)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1075, 500)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.LayoutControl3)
        Me.GroupControl2.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(1051, 70)
        Me.GroupControl2.TabIndex = 15
        Me.GroupControl2.Text = "Datos Emisor"
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.LugarExpedicionButtonEdit)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(2, 20)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(784, 683, 650, 400)
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(1047, 48)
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
        Me.LugarExpedicionButtonEdit.Size = New System.Drawing.Size(922, 20)
        Me.LugarExpedicionButtonEdit.StyleController = Me.LayoutControl3
        ToolTipTitleItem5.Text = "Lugar Expedición"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Se selecciona una sucursal como lugar de expedición."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.LugarExpedicionButtonEdit.SuperTip = SuperToolTip3
        Me.LugarExpedicionButtonEdit.TabIndex = 4
        Me.LugarExpedicionButtonEdit.Tag = "SUCURSAL"
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LugarExpedicionLayoutControlItem})
        Me.LayoutControlGroup3.Name = "Root"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(1047, 48)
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
        Me.LugarExpedicionLayoutControlItem.Size = New System.Drawing.Size(1027, 28)
        Me.LugarExpedicionLayoutControlItem.Text = "Lugar Expedición:"
        Me.LugarExpedicionLayoutControlItem.TextSize = New System.Drawing.Size(98, 13)
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.LayoutControl2)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 86)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(1051, 118)
        Me.GroupControl1.TabIndex = 4
        Me.GroupControl1.Text = "Datos Receptor"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.TextEditRazon)
        Me.LayoutControl2.Controls.Add(Me.TextEditNombre)
        Me.LayoutControl2.Controls.Add(Me.TextEditRFC)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(2, 20)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(784, 683, 650, 400)
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(1047, 96)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'TextEditRazon
        '
        Me.TextEditRazon.Location = New System.Drawing.Point(105, 60)
        Me.TextEditRazon.MenuManager = Me.RibbonControl
        Me.TextEditRazon.Name = "TextEditRazon"
        Me.TextEditRazon.Size = New System.Drawing.Size(930, 20)
        Me.TextEditRazon.StyleController = Me.LayoutControl2
        ToolTipTitleItem7.Text = "Razón Social"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Se captura la Razón Social de la empresa de factoraje"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.TextEditRazon.SuperTip = SuperToolTip4
        Me.TextEditRazon.TabIndex = 6
        '
        'TextEditNombre
        '
        Me.TextEditNombre.Location = New System.Drawing.Point(105, 36)
        Me.TextEditNombre.MenuManager = Me.RibbonControl
        Me.TextEditNombre.Name = "TextEditNombre"
        Me.TextEditNombre.Size = New System.Drawing.Size(930, 20)
        Me.TextEditNombre.StyleController = Me.LayoutControl2
        ToolTipTitleItem9.Text = "Nombre Comercial"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Se captura el Nombre Comercial de la empresa de factoraje"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.TextEditNombre.SuperTip = SuperToolTip5
        Me.TextEditNombre.TabIndex = 5
        '
        'TextEditRFC
        '
        Me.TextEditRFC.Location = New System.Drawing.Point(105, 12)
        Me.TextEditRFC.MenuManager = Me.RibbonControl
        Me.TextEditRFC.Name = "TextEditRFC"
        Me.TextEditRFC.Size = New System.Drawing.Size(193, 20)
        Me.TextEditRFC.StyleController = Me.LayoutControl2
        ToolTipTitleItem11.Text = "RFC"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Se captura el RFC de la empresa de factoraje"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.TextEditRFC.SuperTip = SuperToolTip6
        Me.TextEditRFC.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem1})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(1047, 96)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.TextEditRFC
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(290, 24)
        Me.LayoutControlItem2.Text = "RFC:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(90, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.TextEditNombre
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(1027, 24)
        Me.LayoutControlItem3.Text = "Nombre Comercial:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(90, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.Control = Me.TextEditRazon
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(1027, 28)
        Me.LayoutControlItem4.Text = "Razón Social:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(90, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(290, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(737, 24)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem5, Me.LayoutControlItem9})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1075, 500)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GroupControl1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 74)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(1055, 122)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.GridControlComplementos
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 196)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(1055, 284)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.GroupControl2
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(1055, 74)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(278, 144)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(615, 142)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(1027, 24)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'xFEC1130012
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1075, 661)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC1130012"
        Me.Text = "Generar Pago por Factoraje"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.LugarExpedicionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LugarExpedicionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.TextEditRazon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditNombre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BarButtonItemTimbrar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItemModificar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents TextEditRazon As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditNombre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditRFC As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GridControlComplementos As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewDocRel As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnIdDocumento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonedaDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCambioDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMetodoDePagoDR As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNumParcialidad As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpSaldoAnt As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpPagado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpSaldoInsoluto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridViewComplementos As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCompl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCuentaPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFormaDePagoP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonedaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCambioP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNumOperacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfcEmisorCtaOrd As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNomBancoOrdExt As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCtaOrdenante As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfcEmisorCtaBen As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCtaBeneficiario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCadPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCertPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCadPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSelloPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFechaPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LugarExpedicionButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LugarExpedicionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem

End Class
