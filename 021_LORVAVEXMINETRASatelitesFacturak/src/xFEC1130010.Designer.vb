<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1130010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1130010))
        Me.GridViewDocRel = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SelectDocRelGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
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
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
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
        Me.InvoicesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridViewFacturas = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnUUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolioSeries = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolioNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSaldo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEstatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnOperationBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnOperationId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.MonthComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.YearSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.SearchSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl4.SuspendLayout()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvoicesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        'RibbonControl.ExpandCollapseItem
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GurdarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1061, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.InvoicesGridControl)
        Me.ClientPanel.Controls.Add(Me.GridControlComplementos)
        Me.ClientPanel.Controls.Add(Me.LayoutControl4)
        Me.ClientPanel.Controls.Add(Me.LayoutControl3)
        Me.ClientPanel.Controls.Add(Me.LabelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(1061, 378)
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
        Me.GridViewDocRel.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SelectDocRelGridColumn, Me.GridColumnIdDocumento, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnMonedaDR, Me.GridColumnTipoCambioDR, Me.GridColumnMetodoDePagoDR, Me.GridColumnNumParcialidad, Me.GridColumnImpSaldoAnt, Me.GridColumnImpPagado, Me.GridColumnImpSaldoInsoluto})
        Me.GridViewDocRel.GridControl = Me.GridControlComplementos
        Me.GridViewDocRel.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        Me.GridViewDocRel.Name = "GridViewDocRel"
        Me.GridViewDocRel.OptionsView.ColumnAutoWidth = False
        '
        'SelectDocRelGridColumn
        '
        Me.SelectDocRelGridColumn.Caption = "Eliminar"
        Me.SelectDocRelGridColumn.ColumnEdit = Me.RepositoryItemCheckEdit2
        Me.SelectDocRelGridColumn.FieldName = "SelectDocRel"
        Me.SelectDocRelGridColumn.Name = "SelectDocRelGridColumn"
        Me.SelectDocRelGridColumn.Visible = True
        Me.SelectDocRelGridColumn.VisibleIndex = 0
        Me.SelectDocRelGridColumn.Width = 25
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'GridColumnIdDocumento
        '
        Me.GridColumnIdDocumento.Caption = "UUID"
        Me.GridColumnIdDocumento.FieldName = "IdDocumento"
        Me.GridColumnIdDocumento.Name = "GridColumnIdDocumento"
        Me.GridColumnIdDocumento.OptionsColumn.AllowEdit = False
        Me.GridColumnIdDocumento.Visible = True
        Me.GridColumnIdDocumento.VisibleIndex = 1
        Me.GridColumnIdDocumento.Width = 130
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Serie"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 2
        Me.GridColumnSerie.Width = 40
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "Folio"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 3
        Me.GridColumnFolio.Width = 40
        '
        'GridColumnMonedaDR
        '
        Me.GridColumnMonedaDR.Caption = "MonedaDR"
        Me.GridColumnMonedaDR.FieldName = "MonedaDR"
        Me.GridColumnMonedaDR.Name = "GridColumnMonedaDR"
        Me.GridColumnMonedaDR.OptionsColumn.AllowEdit = False
        Me.GridColumnMonedaDR.Width = 40
        '
        'GridColumnTipoCambioDR
        '
        Me.GridColumnTipoCambioDR.Caption = "TipoCambioDR"
        Me.GridColumnTipoCambioDR.FieldName = "TipoCambioDR"
        Me.GridColumnTipoCambioDR.Name = "GridColumnTipoCambioDR"
        Me.GridColumnTipoCambioDR.OptionsColumn.AllowEdit = False
        Me.GridColumnTipoCambioDR.Width = 40
        '
        'GridColumnMetodoDePagoDR
        '
        Me.GridColumnMetodoDePagoDR.Caption = "MetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.FieldName = "MetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.Name = "GridColumnMetodoDePagoDR"
        Me.GridColumnMetodoDePagoDR.OptionsColumn.AllowEdit = False
        Me.GridColumnMetodoDePagoDR.Width = 40
        '
        'GridColumnNumParcialidad
        '
        Me.GridColumnNumParcialidad.Caption = "NumParcialidad"
        Me.GridColumnNumParcialidad.DisplayFormat.FormatString = "N2"
        Me.GridColumnNumParcialidad.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnNumParcialidad.FieldName = "NumParcialidad"
        Me.GridColumnNumParcialidad.Name = "GridColumnNumParcialidad"
        Me.GridColumnNumParcialidad.OptionsColumn.AllowEdit = False
        Me.GridColumnNumParcialidad.Visible = True
        Me.GridColumnNumParcialidad.VisibleIndex = 4
        Me.GridColumnNumParcialidad.Width = 40
        '
        'GridColumnImpSaldoAnt
        '
        Me.GridColumnImpSaldoAnt.Caption = "ImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpSaldoAnt.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpSaldoAnt.FieldName = "ImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.Name = "GridColumnImpSaldoAnt"
        Me.GridColumnImpSaldoAnt.OptionsColumn.AllowEdit = False
        Me.GridColumnImpSaldoAnt.Visible = True
        Me.GridColumnImpSaldoAnt.VisibleIndex = 5
        Me.GridColumnImpSaldoAnt.Width = 80
        '
        'GridColumnImpPagado
        '
        Me.GridColumnImpPagado.Caption = "ImpPagado"
        Me.GridColumnImpPagado.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpPagado.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpPagado.FieldName = "ImpPagado"
        Me.GridColumnImpPagado.Name = "GridColumnImpPagado"
        Me.GridColumnImpPagado.OptionsColumn.AllowEdit = False
        Me.GridColumnImpPagado.Visible = True
        Me.GridColumnImpPagado.VisibleIndex = 6
        Me.GridColumnImpPagado.Width = 80
        '
        'GridColumnImpSaldoInsoluto
        '
        Me.GridColumnImpSaldoInsoluto.Caption = "ImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.DisplayFormat.FormatString = "N2"
        Me.GridColumnImpSaldoInsoluto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnImpSaldoInsoluto.FieldName = "ImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.Name = "GridColumnImpSaldoInsoluto"
        Me.GridColumnImpSaldoInsoluto.OptionsColumn.AllowEdit = False
        Me.GridColumnImpSaldoInsoluto.Visible = True
        Me.GridColumnImpSaldoInsoluto.VisibleIndex = 7
        Me.GridColumnImpSaldoInsoluto.Width = 80
        '
        'GridControlComplementos
        '
        Me.GridControlComplementos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        GridLevelNode1.LevelTemplate = Me.GridViewDocRel
        GridLevelNode1.RelationName = "Level1"
        Me.GridControlComplementos.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControlComplementos.Location = New System.Drawing.Point(520, 62)
        Me.GridControlComplementos.MainView = Me.GridViewComplementos
        Me.GridControlComplementos.MenuManager = Me.RibbonControl
        Me.GridControlComplementos.Name = "GridControlComplementos"
        Me.GridControlComplementos.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit2})
        Me.GridControlComplementos.Size = New System.Drawing.Size(530, 302)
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
        '
        'GridColumnCompl
        '
        Me.GridColumnCompl.Caption = "Complemento"
        Me.GridColumnCompl.FieldName = "Complemento"
        Me.GridColumnCompl.Name = "GridColumnCompl"
        Me.GridColumnCompl.OptionsColumn.AllowEdit = False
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
        '
        'GridColumnRfcEmisorCtaOrd
        '
        Me.GridColumnRfcEmisorCtaOrd.Caption = "RfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.FieldName = "RfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.Name = "GridColumnRfcEmisorCtaOrd"
        Me.GridColumnRfcEmisorCtaOrd.OptionsColumn.AllowEdit = False
        '
        'GridColumnNomBancoOrdExt
        '
        Me.GridColumnNomBancoOrdExt.Caption = "NomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.FieldName = "NomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.Name = "GridColumnNomBancoOrdExt"
        Me.GridColumnNomBancoOrdExt.OptionsColumn.AllowEdit = False
        '
        'GridColumnCtaOrdenante
        '
        Me.GridColumnCtaOrdenante.Caption = "CtaOrdenante"
        Me.GridColumnCtaOrdenante.FieldName = "CtaOrdenante"
        Me.GridColumnCtaOrdenante.Name = "GridColumnCtaOrdenante"
        Me.GridColumnCtaOrdenante.OptionsColumn.AllowEdit = False
        '
        'GridColumnRfcEmisorCtaBen
        '
        Me.GridColumnRfcEmisorCtaBen.Caption = "RfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.FieldName = "RfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.Name = "GridColumnRfcEmisorCtaBen"
        Me.GridColumnRfcEmisorCtaBen.OptionsColumn.AllowEdit = False
        '
        'GridColumnCtaBeneficiario
        '
        Me.GridColumnCtaBeneficiario.Caption = "CtaBeneficiario"
        Me.GridColumnCtaBeneficiario.FieldName = "CtaBeneficiario"
        Me.GridColumnCtaBeneficiario.Name = "GridColumnCtaBeneficiario"
        Me.GridColumnCtaBeneficiario.OptionsColumn.AllowEdit = False
        '
        'GridColumnTipoCadPago
        '
        Me.GridColumnTipoCadPago.Caption = "TipoCadPago"
        Me.GridColumnTipoCadPago.FieldName = "TipoCadPago"
        Me.GridColumnTipoCadPago.Name = "GridColumnTipoCadPago"
        Me.GridColumnTipoCadPago.OptionsColumn.AllowEdit = False
        '
        'GridColumnCertPago
        '
        Me.GridColumnCertPago.Caption = "CertPago"
        Me.GridColumnCertPago.FieldName = "CertPago"
        Me.GridColumnCertPago.Name = "GridColumnCertPago"
        Me.GridColumnCertPago.OptionsColumn.AllowEdit = False
        '
        'GridColumnCadPago
        '
        Me.GridColumnCadPago.Caption = "CadPago"
        Me.GridColumnCadPago.FieldName = "CadPago"
        Me.GridColumnCadPago.Name = "GridColumnCadPago"
        Me.GridColumnCadPago.OptionsColumn.AllowEdit = False
        '
        'GridColumnSelloPago
        '
        Me.GridColumnSelloPago.Caption = "SelloPago"
        Me.GridColumnSelloPago.FieldName = "SelloPago"
        Me.GridColumnSelloPago.Name = "GridColumnSelloPago"
        Me.GridColumnSelloPago.OptionsColumn.AllowEdit = False
        '
        'GridColumnRFC
        '
        Me.GridColumnRFC.Caption = "RFC"
        Me.GridColumnRFC.FieldName = "RFC"
        Me.GridColumnRFC.Name = "GridColumnRFC"
        Me.GridColumnRFC.OptionsColumn.AllowEdit = False
        '
        'GridColumnFechaPago
        '
        Me.GridColumnFechaPago.Caption = "FechaPago"
        Me.GridColumnFechaPago.DisplayFormat.FormatString = "G"
        Me.GridColumnFechaPago.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFechaPago.FieldName = "FechaPago"
        Me.GridColumnFechaPago.Name = "GridColumnFechaPago"
        Me.GridColumnFechaPago.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaPago.Visible = True
        Me.GridColumnFechaPago.VisibleIndex = 6
        Me.GridColumnFechaPago.Width = 72
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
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
        Me.GurdarBarButtonItem.LargeImageIndex = 2
        Me.GurdarBarButtonItem.Name = "GurdarBarButtonItem"
        '
        'SimpleButtonComplemento
        '
        Me.SimpleButtonComplemento.Image = My.Resources.Resources.AddIcon24x24
        Me.SimpleButtonComplemento.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonComplemento.Location = New System.Drawing.Point(12, 12)
        Me.SimpleButtonComplemento.Name = "SimpleButtonComplemento"
        Me.SimpleButtonComplemento.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonComplemento.StyleController = Me.LayoutControl4
        ToolTipTitleItem1.Text = "Insertar Complemento"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Inserta un complemento vacio."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Sistemas Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SimpleButtonComplemento.SuperTip = SuperToolTip1
        Me.SimpleButtonComplemento.TabIndex = 2
        '
        'LayoutControl4
        '
        Me.LayoutControl4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonComplemento)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonVistaPrevia)
        Me.LayoutControl4.Controls.Add(Me.SimpleButtonfactura)
        Me.LayoutControl4.Controls.Add(Me.DeleteButton)
        Me.LayoutControl4.Location = New System.Drawing.Point(468, 52)
        Me.LayoutControl4.Name = "LayoutControl4"
        Me.LayoutControl4.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1029, 151, 250, 350)
        Me.LayoutControl4.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl4.Root = Me.LayoutControlGroup4
        Me.LayoutControl4.Size = New System.Drawing.Size(58, 195)
        Me.LayoutControl4.TabIndex = 17
        Me.LayoutControl4.Text = "LayoutControl4"
        '
        'SimpleButtonVistaPrevia
        '
        Me.SimpleButtonVistaPrevia.Image = My.Resources.Resources.VerIcon24x24
        Me.SimpleButtonVistaPrevia.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonVistaPrevia.Location = New System.Drawing.Point(12, 153)
        Me.SimpleButtonVistaPrevia.Name = "SimpleButtonVistaPrevia"
        Me.SimpleButtonVistaPrevia.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonVistaPrevia.StyleController = Me.LayoutControl4
        ToolTipTitleItem3.Text = "Ver Complemento"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Visualiza el complemento seleccionado."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Sistemas Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SimpleButtonVistaPrevia.SuperTip = SuperToolTip2
        Me.SimpleButtonVistaPrevia.TabIndex = 2
        '
        'SimpleButtonfactura
        '
        Me.SimpleButtonfactura.Image = My.Resources.Resources.CollapeRigthIcon24x24
        Me.SimpleButtonfactura.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButtonfactura.Location = New System.Drawing.Point(12, 46)
        Me.SimpleButtonfactura.Name = "SimpleButtonfactura"
        Me.SimpleButtonfactura.Size = New System.Drawing.Size(34, 30)
        Me.SimpleButtonfactura.StyleController = Me.LayoutControl4
        ToolTipTitleItem5.Text = "Importar factura"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Importa documentos para el complemento seleccionado."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Sistemas Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.SimpleButtonfactura.SuperTip = SuperToolTip3
        Me.SimpleButtonfactura.TabIndex = 5
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = My.Resources.Resources.DelIcon24x24
        Me.DeleteButton.ImageList = Me.GeneralSmallImageCollection
        Me.DeleteButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.DeleteButton.Location = New System.Drawing.Point(12, 80)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(34, 30)
        Me.DeleteButton.StyleController = Me.LayoutControl4
        ToolTipTitleItem7.Text = "Eliminar Complemento"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Elimina el complemento seleccionado."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Sistemas Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.DeleteButton.SuperTip = SuperToolTip4
        Me.DeleteButton.TabIndex = 18
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup4.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup4.GroupBordersVisible = False
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem9, Me.LayoutControlItem4, Me.LayoutControlItem1, Me.LayoutControlItem8, Me.EmptySpaceItem2})
        Me.LayoutControlGroup4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup4.Name = "Root"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(58, 195)
        Me.LayoutControlGroup4.Text = "Root"
        Me.LayoutControlGroup4.TextVisible = False
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.DeleteButton
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 68)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem9.Text = "LayoutControlItem9"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextToControlDistance = 0
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SimpleButtonfactura
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 34)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SimpleButtonComplemento
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.SimpleButtonVistaPrevia
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 141)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(38, 34)
        Me.LayoutControlItem8.Text = "LayoutControlItem8"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextToControlDistance = 0
        Me.LayoutControlItem8.TextVisible = False
        Me.LayoutControlItem8.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.OnlyInCustomization
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 102)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(38, 39)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'InvoicesGridControl
        '
        Me.InvoicesGridControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InvoicesGridControl.Location = New System.Drawing.Point(9, 62)
        Me.InvoicesGridControl.MainView = Me.GridViewFacturas
        Me.InvoicesGridControl.MenuManager = Me.RibbonControl
        Me.InvoicesGridControl.Name = "InvoicesGridControl"
        Me.InvoicesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.InvoicesGridControl.Size = New System.Drawing.Size(464, 301)
        Me.InvoicesGridControl.TabIndex = 3
        Me.InvoicesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewFacturas})
        '
        'GridViewFacturas
        '
        Me.GridViewFacturas.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnUUID, Me.GridColumnFolioSeries, Me.GridColumnFolioNumber, Me.GridColumnTotal, Me.GridColumnSaldo, Me.GridColumnEstatus, Me.GridColumnBookId, Me.GridColumnOperationBookId, Me.GridColumnOperationId})
        Me.GridViewFacturas.GridControl = Me.InvoicesGridControl
        Me.GridViewFacturas.Name = "GridViewFacturas"
        Me.GridViewFacturas.OptionsView.ColumnAutoWidth = False
        '
        'GridColumnUUID
        '
        Me.GridColumnUUID.Caption = "UUID"
        Me.GridColumnUUID.FieldName = "UUID"
        Me.GridColumnUUID.Name = "GridColumnUUID"
        Me.GridColumnUUID.OptionsColumn.AllowEdit = False
        Me.GridColumnUUID.Visible = True
        Me.GridColumnUUID.VisibleIndex = 0
        Me.GridColumnUUID.Width = 170
        '
        'GridColumnFolioSeries
        '
        Me.GridColumnFolioSeries.Caption = "Series"
        Me.GridColumnFolioSeries.FieldName = "FolioSeries"
        Me.GridColumnFolioSeries.Name = "GridColumnFolioSeries"
        Me.GridColumnFolioSeries.OptionsColumn.AllowEdit = False
        Me.GridColumnFolioSeries.Visible = True
        Me.GridColumnFolioSeries.VisibleIndex = 1
        Me.GridColumnFolioSeries.Width = 45
        '
        'GridColumnFolioNumber
        '
        Me.GridColumnFolioNumber.Caption = "Folio"
        Me.GridColumnFolioNumber.FieldName = "FolioNumber"
        Me.GridColumnFolioNumber.Name = "GridColumnFolioNumber"
        Me.GridColumnFolioNumber.OptionsColumn.AllowEdit = False
        Me.GridColumnFolioNumber.Visible = True
        Me.GridColumnFolioNumber.VisibleIndex = 2
        Me.GridColumnFolioNumber.Width = 45
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 3
        Me.GridColumnTotal.Width = 55
        '
        'GridColumnSaldo
        '
        Me.GridColumnSaldo.Caption = "Saldo"
        Me.GridColumnSaldo.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSaldo.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnSaldo.FieldName = "Saldo"
        Me.GridColumnSaldo.Name = "GridColumnSaldo"
        Me.GridColumnSaldo.OptionsColumn.AllowEdit = False
        Me.GridColumnSaldo.Visible = True
        Me.GridColumnSaldo.VisibleIndex = 4
        Me.GridColumnSaldo.Width = 55
        '
        'GridColumnEstatus
        '
        Me.GridColumnEstatus.Caption = "Estatus"
        Me.GridColumnEstatus.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumnEstatus.FieldName = "IsCancelled"
        Me.GridColumnEstatus.Name = "GridColumnEstatus"
        Me.GridColumnEstatus.OptionsColumn.AllowEdit = False
        Me.GridColumnEstatus.Visible = True
        Me.GridColumnEstatus.VisibleIndex = 5
        Me.GridColumnEstatus.Width = 45
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.PictureChecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit1.PictureUnchecked = My.Resources.Resources.Check
        '
        'GridColumnBookId
        '
        Me.GridColumnBookId.Caption = "BookId"
        Me.GridColumnBookId.FieldName = "BookId"
        Me.GridColumnBookId.Name = "GridColumnBookId"
        Me.GridColumnBookId.OptionsColumn.AllowEdit = False
        Me.GridColumnBookId.Width = 45
        '
        'GridColumnOperationBookId
        '
        Me.GridColumnOperationBookId.Caption = "OperationBookId"
        Me.GridColumnOperationBookId.FieldName = "OperationBookId"
        Me.GridColumnOperationBookId.Name = "GridColumnOperationBookId"
        Me.GridColumnOperationBookId.OptionsColumn.AllowEdit = False
        Me.GridColumnOperationBookId.Width = 45
        '
        'GridColumnOperationId
        '
        Me.GridColumnOperationId.Caption = "OperationId"
        Me.GridColumnOperationId.FieldName = "OperationId"
        Me.GridColumnOperationId.Name = "GridColumnOperationId"
        Me.GridColumnOperationId.OptionsColumn.AllowEdit = False
        Me.GridColumnOperationId.Width = 45
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SimpleButton3)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1232, 22, 250, 350)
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
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(394, 97)
        Me.LayoutControlGroup1.Text = "Root"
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
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 51)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(282, 26)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'MonthComboBoxEdit
        '
        Me.MonthComboBoxEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MonthComboBoxEdit.Location = New System.Drawing.Point(135, 12)
        Me.MonthComboBoxEdit.Name = "MonthComboBoxEdit"
        Me.MonthComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthComboBoxEdit.Size = New System.Drawing.Size(95, 20)
        Me.MonthComboBoxEdit.StyleController = Me.LayoutControl3
        Me.MonthComboBoxEdit.TabIndex = 11
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutControl3.Controls.Add(Me.MonthComboBoxEdit)
        Me.LayoutControl3.Controls.Add(Me.YearSpinEdit)
        Me.LayoutControl3.Controls.Add(Me.SearchSimpleButton)
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 10)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(326, 46)
        Me.LayoutControl3.TabIndex = 16
        Me.LayoutControl3.Text = "LayoutControl3"
        '
        'YearSpinEdit
        '
        Me.YearSpinEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YearSpinEdit.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Location = New System.Drawing.Point(38, 12)
        Me.YearSpinEdit.Name = "YearSpinEdit"
        Me.YearSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearSpinEdit.Properties.IsFloatValue = False
        Me.YearSpinEdit.Properties.Mask.EditMask = "N00"
        Me.YearSpinEdit.Properties.MaxLength = 4
        Me.YearSpinEdit.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.YearSpinEdit.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearSpinEdit.Size = New System.Drawing.Size(67, 20)
        Me.YearSpinEdit.StyleController = Me.LayoutControl3
        Me.YearSpinEdit.TabIndex = 9
        '
        'SearchSimpleButton
        '
        Me.SearchSimpleButton.Location = New System.Drawing.Point(234, 12)
        Me.SearchSimpleButton.Name = "SearchSimpleButton"
        Me.SearchSimpleButton.Size = New System.Drawing.Size(80, 22)
        Me.SearchSimpleButton.StyleController = Me.LayoutControl3
        Me.SearchSimpleButton.TabIndex = 7
        Me.SearchSimpleButton.Text = "Buscar"
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "LayoutControlGroup3"
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(326, 46)
        Me.LayoutControlGroup3.Text = "LayoutControlGroup3"
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.YearSpinEdit
        Me.LayoutControlItem5.CustomizationFormText = "Año:"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(97, 26)
        Me.LayoutControlItem5.Text = "Año:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(23, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.MonthComboBoxEdit
        Me.LayoutControlItem6.CustomizationFormText = "Mes:"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(97, 0)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(125, 26)
        Me.LayoutControlItem6.Text = "Mes:"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(23, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SearchSimpleButton
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(222, 0)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(84, 26)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Location = New System.Drawing.Point(542, 17)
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
        '
        'xFEC1130010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1061, 540)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "xFEC1130010"
        Me.Text = "xFEC1130010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewDocRel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewComplementos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl4.ResumeLayout(False)
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvoicesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.YearSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SimpleButtonComplemento As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButtonfactura As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents InvoicesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewFacturas As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnUUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SimpleButton3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GridColumnSaldo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEstatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolioSeries As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolioNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents MonthComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents YearSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SearchSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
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
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridColumnBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnOperationBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnOperationId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GurdarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl4 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SimpleButtonVistaPrevia As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SelectDocRelGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DeleteButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
