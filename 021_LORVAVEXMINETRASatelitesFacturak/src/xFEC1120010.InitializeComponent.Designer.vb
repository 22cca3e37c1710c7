Partial Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LayoutControlItemrelacionado = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemUUIDRel = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.RibbonPageGroupHerramientas = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.LugarExpedicionButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LugarExpedicionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.TipoCambioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CtaBeneficiarioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DocumentosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FechaPagoTextEdit = New DevExpress.XtraEditors.DateEdit()
        Me.CtaOrdenanteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DocumentsGrid = New DevExpress.XtraGrid.GridControl()
        Me.LayoutControlItem182 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.IdDocumentoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MonedaDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCambioDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumParcialidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpSaldoAntGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpPagadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpSaldoInsolutoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItem183 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.MontoSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.MontoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RazonSocialTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RazonSocialLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FormaPagoButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.FormaPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MonedaButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.MonedaLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SaldoAntRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.ImpPagadoRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.SaldoInsolutoRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.MetodoDePagoDRRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.MetodoDePagoDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MonedaRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.CuentaPagoButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.CuentaPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ResidenciaFiscalButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ResidenciaFiscalLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumRegIdTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EliminarGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.DeleteRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        Me.BarButtonItemReferencia = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.TextEditUUIDRelacionado = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditTipoRelacion = New DevExpress.XtraEditors.TextEdit()
        Me.NumOperacionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RfcEmisorCtaOrdTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NomBancoOrdExtTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RfcEmisorCtaBenTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TipoCadPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CertPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CadPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SelloPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.FechaPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumOperacionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RfcEmisorCtaOrdLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NomBancoOrdExtLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CtaOrdenanteLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RfcEmisorCtaBenLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CtaBeneficiarioLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TipoCadPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CertPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CadPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SelloPagoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.DocumentsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocumentosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem, Me.BarButtonItemReferencia})
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1000, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.DocumentsGrid)
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(1000, 560)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupHerramientas, Me.RibbonPageGroup2, Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroupHerramientas
        '
        Me.RibbonPageGroupHerramientas.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroupHerramientas.Name = "RibbonPageGroupHerramientas"
        Me.RibbonPageGroupHerramientas.Text = "Opciones"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemReferencia)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'BarButtonItemReferencia
        '
        Me.BarButtonItemReferencia.Caption = "Referencia"
        Me.BarButtonItemReferencia.Id = 10
        Me.BarButtonItemReferencia.Name = "BarButtonItemReferencia"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.RFCTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RazonSocialTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ResidenciaFiscalButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.NumRegIdTextEdit)
        Me.LayoutControl1.Controls.Add(Me.LugarExpedicionButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.FechaPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.FormaPagoButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.MonedaButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoCambioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MontoSpinEdit)
        Me.LayoutControl1.Controls.Add(Me.CuentaPagoButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.NumOperacionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RfcEmisorCtaOrdTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NomBancoOrdExtTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CtaOrdenanteTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RfcEmisorCtaBenTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CtaBeneficiarioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoCadPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CertPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CadPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SelloPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TextEditTipoRelacion)
        Me.LayoutControl1.Controls.Add(Me.TextEditUUIDRelacionado)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(996, 308)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(130, 12)
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.RFCTextEdit.StyleController = Me.LayoutControl1
        Me.RFCTextEdit.TabIndex = 1
        '
        'RazonSocialTextEdit
        '
        Me.RazonSocialTextEdit.Location = New System.Drawing.Point(628, 12)
        Me.RazonSocialTextEdit.Name = "RazonSocialTextEdit"
        Me.RazonSocialTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.RazonSocialTextEdit.StyleController = Me.LayoutControl1
        Me.RazonSocialTextEdit.TabIndex = 2
        '
        'ResidenciaFiscalButtonEdit
        '
        Me.ResidenciaFiscalButtonEdit.Location = New System.Drawing.Point(130, 36)
        Me.ResidenciaFiscalButtonEdit.Name = "ResidenciaFiscalButtonEdit"
        Me.ResidenciaFiscalButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ResidenciaFiscalButtonEdit.Size = New System.Drawing.Size(360, 20)
        Me.ResidenciaFiscalButtonEdit.StyleController = Me.LayoutControl1
        Me.ResidenciaFiscalButtonEdit.TabIndex = 3
        '
        'NumRegIdTextEdit
        '
        Me.NumRegIdTextEdit.Location = New System.Drawing.Point(628, 36)
        Me.NumRegIdTextEdit.Name = "NumRegIdTextEdit"
        Me.NumRegIdTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.NumRegIdTextEdit.StyleController = Me.LayoutControl1
        Me.NumRegIdTextEdit.TabIndex = 4
        '
        'LugarExpedicionButtonEdit
        '
        Me.LugarExpedicionButtonEdit.Location = New System.Drawing.Point(130, 60)
        Me.LugarExpedicionButtonEdit.Name = "LugarExpedicionButtonEdit"
        Me.LugarExpedicionButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.LugarExpedicionButtonEdit.Size = New System.Drawing.Size(360, 20)
        Me.LugarExpedicionButtonEdit.StyleController = Me.LayoutControl1
        Me.LugarExpedicionButtonEdit.TabIndex = 5
        '
        'FechaPagoTextEdit
        '
        Me.FechaPagoTextEdit.Location = New System.Drawing.Point(628, 60)
        Me.FechaPagoTextEdit.Name = "FechaPagoTextEdit"
        Me.FechaPagoTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FechaPagoTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.FechaPagoTextEdit.StyleController = Me.LayoutControl1
        Me.FechaPagoTextEdit.TabIndex = 6
        '
        'FormaPagoButtonEdit
        '
        Me.FormaPagoButtonEdit.Location = New System.Drawing.Point(130, 84)
        Me.FormaPagoButtonEdit.Name = "FormaPagoButtonEdit"
        Me.FormaPagoButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FormaPagoButtonEdit.Size = New System.Drawing.Size(360, 20)
        Me.FormaPagoButtonEdit.StyleController = Me.LayoutControl1
        Me.FormaPagoButtonEdit.TabIndex = 7
        '
        'MonedaButtonEdit
        '
        Me.MonedaButtonEdit.Location = New System.Drawing.Point(628, 84)
        Me.MonedaButtonEdit.Name = "MonedaButtonEdit"
        Me.MonedaButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.MonedaButtonEdit.Size = New System.Drawing.Size(360, 20)
        Me.MonedaButtonEdit.StyleController = Me.LayoutControl1
        Me.MonedaButtonEdit.TabIndex = 8
        '
        'TipoCambioTextEdit
        '
        Me.TipoCambioTextEdit.Location = New System.Drawing.Point(130, 108)
        Me.TipoCambioTextEdit.Name = "TipoCambioTextEdit"
        Me.TipoCambioTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.TipoCambioTextEdit.StyleController = Me.LayoutControl1
        Me.TipoCambioTextEdit.TabIndex = 9
        '
        'MontoSpinEdit
        '
        Me.MontoSpinEdit.Location = New System.Drawing.Point(628, 108)
        Me.MontoSpinEdit.Name = "MontoSpinEdit"
        Me.MontoSpinEdit.Size = New System.Drawing.Size(360, 20)
        Me.MontoSpinEdit.StyleController = Me.LayoutControl1
        Me.MontoSpinEdit.TabIndex = 10
        '
        'CuentaPagoButtonEdit
        '
        Me.CuentaPagoButtonEdit.Location = New System.Drawing.Point(130, 132)
        Me.CuentaPagoButtonEdit.Name = "CuentaPagoButtonEdit"
        Me.CuentaPagoButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.CuentaPagoButtonEdit.Size = New System.Drawing.Size(360, 20)
        Me.CuentaPagoButtonEdit.StyleController = Me.LayoutControl1
        Me.CuentaPagoButtonEdit.TabIndex = 11
        '
        'NumOperacionTextEdit
        '
        Me.NumOperacionTextEdit.Location = New System.Drawing.Point(628, 132)
        Me.NumOperacionTextEdit.Name = "NumOperacionTextEdit"
        Me.NumOperacionTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.NumOperacionTextEdit.StyleController = Me.LayoutControl1
        Me.NumOperacionTextEdit.TabIndex = 12
        '
        'RfcEmisorCtaOrdTextEdit
        '
        Me.RfcEmisorCtaOrdTextEdit.Location = New System.Drawing.Point(130, 156)
        Me.RfcEmisorCtaOrdTextEdit.Name = "RfcEmisorCtaOrdTextEdit"
        Me.RfcEmisorCtaOrdTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.RfcEmisorCtaOrdTextEdit.StyleController = Me.LayoutControl1
        Me.RfcEmisorCtaOrdTextEdit.TabIndex = 13
        '
        'NomBancoOrdExtTextEdit
        '
        Me.NomBancoOrdExtTextEdit.Location = New System.Drawing.Point(628, 156)
        Me.NomBancoOrdExtTextEdit.Name = "NomBancoOrdExtTextEdit"
        Me.NomBancoOrdExtTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.NomBancoOrdExtTextEdit.StyleController = Me.LayoutControl1
        Me.NomBancoOrdExtTextEdit.TabIndex = 14
        '
        'CtaOrdenanteTextEdit
        '
        Me.CtaOrdenanteTextEdit.Location = New System.Drawing.Point(130, 180)
        Me.CtaOrdenanteTextEdit.Name = "CtaOrdenanteTextEdit"
        Me.CtaOrdenanteTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.CtaOrdenanteTextEdit.StyleController = Me.LayoutControl1
        Me.CtaOrdenanteTextEdit.TabIndex = 15
        '
        'RfcEmisorCtaBenTextEdit
        '
        Me.RfcEmisorCtaBenTextEdit.Location = New System.Drawing.Point(628, 180)
        Me.RfcEmisorCtaBenTextEdit.Name = "RfcEmisorCtaBenTextEdit"
        Me.RfcEmisorCtaBenTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.RfcEmisorCtaBenTextEdit.StyleController = Me.LayoutControl1
        Me.RfcEmisorCtaBenTextEdit.TabIndex = 16
        '
        'CtaBeneficiarioTextEdit
        '
        Me.CtaBeneficiarioTextEdit.Location = New System.Drawing.Point(130, 204)
        Me.CtaBeneficiarioTextEdit.Name = "CtaBeneficiarioTextEdit"
        Me.CtaBeneficiarioTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.CtaBeneficiarioTextEdit.StyleController = Me.LayoutControl1
        Me.CtaBeneficiarioTextEdit.TabIndex = 17
        '
        'TipoCadPagoTextEdit
        '
        Me.TipoCadPagoTextEdit.Location = New System.Drawing.Point(628, 204)
        Me.TipoCadPagoTextEdit.Name = "TipoCadPagoTextEdit"
        Me.TipoCadPagoTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.TipoCadPagoTextEdit.StyleController = Me.LayoutControl1
        Me.TipoCadPagoTextEdit.TabIndex = 18
        '
        'CertPagoTextEdit
        '
        Me.CertPagoTextEdit.Location = New System.Drawing.Point(130, 228)
        Me.CertPagoTextEdit.Name = "CertPagoTextEdit"
        Me.CertPagoTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.CertPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CertPagoTextEdit.TabIndex = 19
        '
        'CadPagoTextEdit
        '
        Me.CadPagoTextEdit.Location = New System.Drawing.Point(628, 228)
        Me.CadPagoTextEdit.Name = "CadPagoTextEdit"
        Me.CadPagoTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.CadPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CadPagoTextEdit.TabIndex = 20
        '
        'SelloPagoTextEdit
        '
        Me.SelloPagoTextEdit.Location = New System.Drawing.Point(130, 252)
        Me.SelloPagoTextEdit.Name = "SelloPagoTextEdit"
        Me.SelloPagoTextEdit.Size = New System.Drawing.Size(360, 20)
        Me.SelloPagoTextEdit.StyleController = Me.LayoutControl1
        Me.SelloPagoTextEdit.TabIndex = 21
        '
        'TextEditTipoRelacion
        '
        Me.TextEditTipoRelacion.Location = New System.Drawing.Point(628, 252)
        Me.TextEditTipoRelacion.Name = "TextEditTipoRelacion"
        Me.TextEditTipoRelacion.Size = New System.Drawing.Size(360, 20)
        Me.TextEditTipoRelacion.StyleController = Me.LayoutControl1
        Me.TextEditTipoRelacion.TabIndex = 22
        '
        'TextEditUUIDRelacionado
        '
        Me.TextEditUUIDRelacionado.Location = New System.Drawing.Point(130, 276)
        Me.TextEditUUIDRelacionado.Name = "TextEditUUIDRelacionado"
        Me.TextEditUUIDRelacionado.Size = New System.Drawing.Size(360, 20)
        Me.TextEditUUIDRelacionado.StyleController = Me.LayoutControl1
        Me.TextEditUUIDRelacionado.TabIndex = 23
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem183, Me.RazonSocialLayoutControlItem, Me.ResidenciaFiscalLayoutControlItem, Me.LayoutControlItem5, Me.LugarExpedicionLayoutControlItem, Me.FechaPagoLayoutControlItem, Me.FormaPagoLayoutControlItem, Me.MonedaLayoutControlItem, Me.LayoutControlItem182, Me.MontoLayoutControlItem, Me.CuentaPagoLayoutControlItem, Me.NumOperacionLayoutControlItem, Me.RfcEmisorCtaOrdLayoutControlItem, Me.NomBancoOrdExtLayoutControlItem, Me.CtaOrdenanteLayoutControlItem, Me.RfcEmisorCtaBenLayoutControlItem, Me.CtaBeneficiarioLayoutControlItem, Me.TipoCadPagoLayoutControlItem, Me.CertPagoLayoutControlItem, Me.CadPagoLayoutControlItem, Me.SelloPagoLayoutControlItem, Me.LayoutControlItemrelacionado, Me.LayoutControlItemUUIDRel})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(996, 308)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem183
        '
        Me.LayoutControlItem183.Control = Me.RFCTextEdit
        Me.LayoutControlItem183.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem183.Name = "LayoutControlItem183"
        Me.LayoutControlItem183.Size = New System.Drawing.Size(498, 24)
        Me.LayoutControlItem183.Text = "RFC"
        Me.LayoutControlItem183.TextSize = New System.Drawing.Size(114, 13)
        '
        'RazonSocialLayoutControlItem
        '
        Me.RazonSocialLayoutControlItem.Control = Me.RazonSocialTextEdit
        Me.RazonSocialLayoutControlItem.Location = New System.Drawing.Point(498, 0)
        Me.RazonSocialLayoutControlItem.Name = "RazonSocialLayoutControlItem"
        Me.RazonSocialLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.RazonSocialLayoutControlItem.Text = "Razón social"
        Me.RazonSocialLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'ResidenciaFiscalLayoutControlItem
        '
        Me.ResidenciaFiscalLayoutControlItem.Control = Me.ResidenciaFiscalButtonEdit
        Me.ResidenciaFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ResidenciaFiscalLayoutControlItem.Name = "ResidenciaFiscalLayoutControlItem"
        Me.ResidenciaFiscalLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.ResidenciaFiscalLayoutControlItem.Text = "Residencia fiscal"
        Me.ResidenciaFiscalLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.NumRegIdTextEdit
        Me.LayoutControlItem5.Location = New System.Drawing.Point(498, 24)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(498, 24)
        Me.LayoutControlItem5.Text = "Núm. reg. id. trib."
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(114, 13)
        '
        'LugarExpedicionLayoutControlItem
        '
        Me.LugarExpedicionLayoutControlItem.Control = Me.LugarExpedicionButtonEdit
        Me.LugarExpedicionLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.LugarExpedicionLayoutControlItem.Name = "LugarExpedicionLayoutControlItem"
        Me.LugarExpedicionLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.LugarExpedicionLayoutControlItem.Text = "Lugar de expedición"
        Me.LugarExpedicionLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'FechaPagoLayoutControlItem
        '
        Me.FechaPagoLayoutControlItem.Control = Me.FechaPagoTextEdit
        Me.FechaPagoLayoutControlItem.Location = New System.Drawing.Point(498, 48)
        Me.FechaPagoLayoutControlItem.Name = "FechaPagoLayoutControlItem"
        Me.FechaPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.FechaPagoLayoutControlItem.Text = "Fecha de pago"
        Me.FechaPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'FormaPagoLayoutControlItem
        '
        Me.FormaPagoLayoutControlItem.Control = Me.FormaPagoButtonEdit
        Me.FormaPagoLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.FormaPagoLayoutControlItem.Name = "FormaPagoLayoutControlItem"
        Me.FormaPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.FormaPagoLayoutControlItem.Text = "Forma de pago"
        Me.FormaPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'MonedaLayoutControlItem
        '
        Me.MonedaLayoutControlItem.Control = Me.MonedaButtonEdit
        Me.MonedaLayoutControlItem.Location = New System.Drawing.Point(498, 72)
        Me.MonedaLayoutControlItem.Name = "MonedaLayoutControlItem"
        Me.MonedaLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.MonedaLayoutControlItem.Text = "Moneda"
        Me.MonedaLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItem182
        '
        Me.LayoutControlItem182.Control = Me.TipoCambioTextEdit
        Me.LayoutControlItem182.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem182.Name = "LayoutControlItem182"
        Me.LayoutControlItem182.Size = New System.Drawing.Size(498, 24)
        Me.LayoutControlItem182.Text = "Tipo de cambio"
        Me.LayoutControlItem182.TextSize = New System.Drawing.Size(114, 13)
        '
        'MontoLayoutControlItem
        '
        Me.MontoLayoutControlItem.Control = Me.MontoSpinEdit
        Me.MontoLayoutControlItem.Location = New System.Drawing.Point(498, 96)
        Me.MontoLayoutControlItem.Name = "MontoLayoutControlItem"
        Me.MontoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.MontoLayoutControlItem.Text = "Monto"
        Me.MontoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CuentaPagoLayoutControlItem
        '
        Me.CuentaPagoLayoutControlItem.Control = Me.CuentaPagoButtonEdit
        Me.CuentaPagoLayoutControlItem.Location = New System.Drawing.Point(0, 120)
        Me.CuentaPagoLayoutControlItem.Name = "CuentaPagoLayoutControlItem"
        Me.CuentaPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.CuentaPagoLayoutControlItem.Text = "Cuenta de pago"
        Me.CuentaPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'NumOperacionLayoutControlItem
        '
        Me.NumOperacionLayoutControlItem.Control = Me.NumOperacionTextEdit
        Me.NumOperacionLayoutControlItem.Location = New System.Drawing.Point(498, 120)
        Me.NumOperacionLayoutControlItem.Name = "NumOperacionLayoutControlItem"
        Me.NumOperacionLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.NumOperacionLayoutControlItem.Text = "Núm. operación"
        Me.NumOperacionLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'RfcEmisorCtaOrdLayoutControlItem
        '
        Me.RfcEmisorCtaOrdLayoutControlItem.Control = Me.RfcEmisorCtaOrdTextEdit
        Me.RfcEmisorCtaOrdLayoutControlItem.Location = New System.Drawing.Point(0, 144)
        Me.RfcEmisorCtaOrdLayoutControlItem.Name = "RfcEmisorCtaOrdLayoutControlItem"
        Me.RfcEmisorCtaOrdLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.RfcEmisorCtaOrdLayoutControlItem.Text = "RFC emisor cta. ord."
        Me.RfcEmisorCtaOrdLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'NomBancoOrdExtLayoutControlItem
        '
        Me.NomBancoOrdExtLayoutControlItem.Control = Me.NomBancoOrdExtTextEdit
        Me.NomBancoOrdExtLayoutControlItem.Location = New System.Drawing.Point(498, 144)
        Me.NomBancoOrdExtLayoutControlItem.Name = "NomBancoOrdExtLayoutControlItem"
        Me.NomBancoOrdExtLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.NomBancoOrdExtLayoutControlItem.Text = "Banco ordenante ext."
        Me.NomBancoOrdExtLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CtaOrdenanteLayoutControlItem
        '
        Me.CtaOrdenanteLayoutControlItem.Control = Me.CtaOrdenanteTextEdit
        Me.CtaOrdenanteLayoutControlItem.Location = New System.Drawing.Point(0, 168)
        Me.CtaOrdenanteLayoutControlItem.Name = "CtaOrdenanteLayoutControlItem"
        Me.CtaOrdenanteLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.CtaOrdenanteLayoutControlItem.Text = "Cuenta ordenante"
        Me.CtaOrdenanteLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'RfcEmisorCtaBenLayoutControlItem
        '
        Me.RfcEmisorCtaBenLayoutControlItem.Control = Me.RfcEmisorCtaBenTextEdit
        Me.RfcEmisorCtaBenLayoutControlItem.Location = New System.Drawing.Point(498, 168)
        Me.RfcEmisorCtaBenLayoutControlItem.Name = "RfcEmisorCtaBenLayoutControlItem"
        Me.RfcEmisorCtaBenLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.RfcEmisorCtaBenLayoutControlItem.Text = "RFC emisor cta. ben."
        Me.RfcEmisorCtaBenLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CtaBeneficiarioLayoutControlItem
        '
        Me.CtaBeneficiarioLayoutControlItem.Control = Me.CtaBeneficiarioTextEdit
        Me.CtaBeneficiarioLayoutControlItem.Location = New System.Drawing.Point(0, 192)
        Me.CtaBeneficiarioLayoutControlItem.Name = "CtaBeneficiarioLayoutControlItem"
        Me.CtaBeneficiarioLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.CtaBeneficiarioLayoutControlItem.Text = "Cuenta beneficiario"
        Me.CtaBeneficiarioLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'TipoCadPagoLayoutControlItem
        '
        Me.TipoCadPagoLayoutControlItem.Control = Me.TipoCadPagoTextEdit
        Me.TipoCadPagoLayoutControlItem.Location = New System.Drawing.Point(498, 192)
        Me.TipoCadPagoLayoutControlItem.Name = "TipoCadPagoLayoutControlItem"
        Me.TipoCadPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.TipoCadPagoLayoutControlItem.Text = "Tipo cadena de pago"
        Me.TipoCadPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CertPagoLayoutControlItem
        '
        Me.CertPagoLayoutControlItem.Control = Me.CertPagoTextEdit
        Me.CertPagoLayoutControlItem.Location = New System.Drawing.Point(0, 216)
        Me.CertPagoLayoutControlItem.Name = "CertPagoLayoutControlItem"
        Me.CertPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.CertPagoLayoutControlItem.Text = "Certificado de pago"
        Me.CertPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'CadPagoLayoutControlItem
        '
        Me.CadPagoLayoutControlItem.Control = Me.CadPagoTextEdit
        Me.CadPagoLayoutControlItem.Location = New System.Drawing.Point(498, 216)
        Me.CadPagoLayoutControlItem.Name = "CadPagoLayoutControlItem"
        Me.CadPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.CadPagoLayoutControlItem.Text = "Cadena de pago"
        Me.CadPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'SelloPagoLayoutControlItem
        '
        Me.SelloPagoLayoutControlItem.Control = Me.SelloPagoTextEdit
        Me.SelloPagoLayoutControlItem.Location = New System.Drawing.Point(0, 240)
        Me.SelloPagoLayoutControlItem.Name = "SelloPagoLayoutControlItem"
        Me.SelloPagoLayoutControlItem.Size = New System.Drawing.Size(498, 24)
        Me.SelloPagoLayoutControlItem.Text = "Sello de pago"
        Me.SelloPagoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItemrelacionado
        '
        Me.LayoutControlItemrelacionado.Control = Me.TextEditTipoRelacion
        Me.LayoutControlItemrelacionado.Location = New System.Drawing.Point(498, 240)
        Me.LayoutControlItemrelacionado.Name = "LayoutControlItemrelacionado"
        Me.LayoutControlItemrelacionado.Size = New System.Drawing.Size(498, 24)
        Me.LayoutControlItemrelacionado.Text = "Tipo de relación"
        Me.LayoutControlItemrelacionado.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItemUUIDRel
        '
        Me.LayoutControlItemUUIDRel.Control = Me.TextEditUUIDRelacionado
        Me.LayoutControlItemUUIDRel.Location = New System.Drawing.Point(0, 264)
        Me.LayoutControlItemUUIDRel.Name = "LayoutControlItemUUIDRel"
        Me.LayoutControlItemUUIDRel.Size = New System.Drawing.Size(498, 24)
        Me.LayoutControlItemUUIDRel.Text = "UUID relacionado"
        Me.LayoutControlItemUUIDRel.TextSize = New System.Drawing.Size(114, 13)
        '
        'DocumentsGrid
        '
        Me.DocumentsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentsGrid.Location = New System.Drawing.Point(2, 310)
        Me.DocumentsGrid.MainView = Me.DocumentosGridView
        Me.DocumentsGrid.MenuManager = Me.RibbonControl
        Me.DocumentsGrid.Name = "DocumentsGrid"
        Me.DocumentsGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5, Me.RepositoryItemTextEdit6, Me.SaldoAntRepositoryItemSpinEdit, Me.ImpPagadoRepositoryItemSpinEdit, Me.SaldoInsolutoRepositoryItemSpinEdit, Me.MetodoDePagoDRRepositoryItemLookUpEdit, Me.MonedaRepositoryItemLookUpEdit, Me.RepositoryItemButtonEdit1, Me.DeleteRepositoryItemCheckEdit})
        Me.DocumentsGrid.Size = New System.Drawing.Size(996, 248)
        Me.DocumentsGrid.TabIndex = 1
        Me.DocumentsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DocumentosGridView})
        '
        'DocumentosGridView
        '
        Me.DocumentosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdDocumentoGridColumn, Me.SerieGridColumn, Me.FolioGridColumn, Me.MonedaDRGridColumn, Me.TipoCambioDRGridColumn, Me.NumParcialidadGridColumn, Me.ImpSaldoAntGridColumn, Me.ImpPagadoGridColumn, Me.ImpSaldoInsolutoGridColumn, Me.IdGridColumn, Me.MetodoDePagoDRGridColumn, Me.EliminarGridColumn})
        Me.DocumentosGridView.GridControl = Me.DocumentsGrid
        Me.DocumentosGridView.Name = "DocumentosGridView"
        Me.DocumentosGridView.OptionsView.ShowGroupPanel = False
        '
        'IdDocumentoGridColumn
        '
        Me.IdDocumentoGridColumn.Caption = "UUID"
        Me.IdDocumentoGridColumn.FieldName = "IdDocumento"
        Me.IdDocumentoGridColumn.Name = "IdDocumentoGridColumn"
        Me.IdDocumentoGridColumn.Visible = True
        Me.IdDocumentoGridColumn.VisibleIndex = 0
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 1
        '
        'FolioGridColumn
        '
        Me.FolioGridColumn.Caption = "Folio"
        Me.FolioGridColumn.FieldName = "Folio"
        Me.FolioGridColumn.Name = "FolioGridColumn"
        Me.FolioGridColumn.Visible = True
        Me.FolioGridColumn.VisibleIndex = 2
        '
        'MonedaDRGridColumn
        '
        Me.MonedaDRGridColumn.Caption = "Moneda"
        Me.MonedaDRGridColumn.ColumnEdit = Me.MonedaRepositoryItemLookUpEdit
        Me.MonedaDRGridColumn.FieldName = "MonedaDR"
        Me.MonedaDRGridColumn.Name = "MonedaDRGridColumn"
        Me.MonedaDRGridColumn.Visible = True
        Me.MonedaDRGridColumn.VisibleIndex = 3
        '
        'TipoCambioDRGridColumn
        '
        Me.TipoCambioDRGridColumn.Caption = "Tipo de cambio"
        Me.TipoCambioDRGridColumn.FieldName = "TipoCambioDR"
        Me.TipoCambioDRGridColumn.Name = "TipoCambioDRGridColumn"
        Me.TipoCambioDRGridColumn.Visible = True
        Me.TipoCambioDRGridColumn.VisibleIndex = 4
        '
        'NumParcialidadGridColumn
        '
        Me.NumParcialidadGridColumn.Caption = "Parcialidad"
        Me.NumParcialidadGridColumn.FieldName = "NumParcialidad"
        Me.NumParcialidadGridColumn.Name = "NumParcialidadGridColumn"
        Me.NumParcialidadGridColumn.Visible = True
        Me.NumParcialidadGridColumn.VisibleIndex = 5
        '
        'ImpSaldoAntGridColumn
        '
        Me.ImpSaldoAntGridColumn.Caption = "Saldo anterior"
        Me.ImpSaldoAntGridColumn.ColumnEdit = Me.SaldoAntRepositoryItemSpinEdit
        Me.ImpSaldoAntGridColumn.FieldName = "ImpSaldoAnt"
        Me.ImpSaldoAntGridColumn.Name = "ImpSaldoAntGridColumn"
        Me.ImpSaldoAntGridColumn.Visible = True
        Me.ImpSaldoAntGridColumn.VisibleIndex = 6
        '
        'ImpPagadoGridColumn
        '
        Me.ImpPagadoGridColumn.Caption = "Importe pagado"
        Me.ImpPagadoGridColumn.ColumnEdit = Me.ImpPagadoRepositoryItemSpinEdit
        Me.ImpPagadoGridColumn.FieldName = "ImpPagado"
        Me.ImpPagadoGridColumn.Name = "ImpPagadoGridColumn"
        Me.ImpPagadoGridColumn.Visible = True
        Me.ImpPagadoGridColumn.VisibleIndex = 7
        '
        'ImpSaldoInsolutoGridColumn
        '
        Me.ImpSaldoInsolutoGridColumn.Caption = "Saldo insoluto"
        Me.ImpSaldoInsolutoGridColumn.ColumnEdit = Me.SaldoInsolutoRepositoryItemSpinEdit
        Me.ImpSaldoInsolutoGridColumn.FieldName = "ImpSaldoInsoluto"
        Me.ImpSaldoInsolutoGridColumn.Name = "ImpSaldoInsolutoGridColumn"
        Me.ImpSaldoInsolutoGridColumn.Visible = True
        Me.ImpSaldoInsolutoGridColumn.VisibleIndex = 8
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        '
        'MetodoDePagoDRGridColumn
        '
        Me.MetodoDePagoDRGridColumn.Caption = "Método de pago"
        Me.MetodoDePagoDRGridColumn.ColumnEdit = Me.MetodoDePagoDRRepositoryItemLookUpEdit
        Me.MetodoDePagoDRGridColumn.FieldName = "MetodoDePagoDR"
        Me.MetodoDePagoDRGridColumn.Name = "MetodoDePagoDRGridColumn"
        Me.MetodoDePagoDRGridColumn.Visible = True
        Me.MetodoDePagoDRGridColumn.VisibleIndex = 10
        '
        'EliminarGridColumn
        '
        Me.EliminarGridColumn.Caption = "Eliminar"
        Me.EliminarGridColumn.ColumnEdit = Me.DeleteRepositoryItemCheckEdit
        Me.EliminarGridColumn.FieldName = "Eliminar"
        Me.EliminarGridColumn.Name = "EliminarGridColumn"
        Me.EliminarGridColumn.Visible = True
        Me.EliminarGridColumn.VisibleIndex = 11
        '
        'xFEC1120010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 722)
        Me.Name = "xFEC1120010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Complemento de pago"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.DocumentsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocumentosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NumOperacionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RfcEmisorCtaOrdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NomBancoOrdExtTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RfcEmisorCtaBenTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TipoCadPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CertPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CadPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SelloPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents FechaPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumOperacionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RfcEmisorCtaOrdLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NomBancoOrdExtLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CtaOrdenanteLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RfcEmisorCtaBenLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CtaBeneficiarioLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TipoCadPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CertPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CadPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SelloPagoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
