<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC590010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC590010))
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Id = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Serie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Folio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Moneda = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Paridad = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SubTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IVA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Total = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Monto = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MontoTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.KeepDetailCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.TipoCambioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.MonedaLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.DelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.AddSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SerieTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.FolioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TipoLabelControl_1 = New DevExpress.XtraEditors.LabelControl()
        Me.Tipo_LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SubTotalLabelControl_1 = New DevExpress.XtraEditors.LabelControl()
        Me.SerieLabelControl_1 = New DevExpress.XtraEditors.LabelControl()
        Me.RFCLabelControl_1 = New DevExpress.XtraEditors.LabelControl()
        Me.SubTotalLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.RFCLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SerieLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit()
        Me.TipoRelacionLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MontoTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.KeepDetailCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FolioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoRelacionLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(690, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl2)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(690, 369)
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
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.ImageOptions.LargeImageIndex = 4
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Principal"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Principal"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.MontoTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(686, 223)
        Me.GridControl1.TabIndex = 10
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Id, Me.Serie, Me.Folio, Me.ReceptorRFC, Me.ReceptorName, Me.UUID, Me.Moneda, Me.Paridad, Me.SubTotal, Me.IVA, Me.Total, Me.GridColumn1, Me.Monto})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'Id
        '
        Me.Id.Caption = "Id"
        Me.Id.FieldName = "Folio"
        Me.Id.Name = "Id"
        Me.Id.OptionsColumn.AllowEdit = False
        Me.Id.Visible = True
        Me.Id.VisibleIndex = 0
        '
        'Serie
        '
        Me.Serie.Caption = "Serie"
        Me.Serie.FieldName = "FolioSeries"
        Me.Serie.Name = "Serie"
        Me.Serie.OptionsColumn.AllowEdit = False
        Me.Serie.Visible = True
        Me.Serie.VisibleIndex = 1
        '
        'Folio
        '
        Me.Folio.Caption = "Folio"
        Me.Folio.FieldName = "FolioNumber"
        Me.Folio.Name = "Folio"
        Me.Folio.OptionsColumn.AllowEdit = False
        Me.Folio.Visible = True
        Me.Folio.VisibleIndex = 2
        '
        'ReceptorRFC
        '
        Me.ReceptorRFC.Caption = "ReceptorRFC"
        Me.ReceptorRFC.FieldName = "ReceptorRFC"
        Me.ReceptorRFC.Name = "ReceptorRFC"
        Me.ReceptorRFC.OptionsColumn.AllowEdit = False
        Me.ReceptorRFC.Visible = True
        Me.ReceptorRFC.VisibleIndex = 3
        '
        'ReceptorName
        '
        Me.ReceptorName.Caption = "ReceptorName"
        Me.ReceptorName.FieldName = "ReceptorName"
        Me.ReceptorName.Name = "ReceptorName"
        Me.ReceptorName.OptionsColumn.AllowEdit = False
        Me.ReceptorName.Visible = True
        Me.ReceptorName.VisibleIndex = 4
        '
        'UUID
        '
        Me.UUID.Caption = "UUID"
        Me.UUID.FieldName = "UUID"
        Me.UUID.Name = "UUID"
        Me.UUID.OptionsColumn.AllowEdit = False
        Me.UUID.Visible = True
        Me.UUID.VisibleIndex = 7
        '
        'Moneda
        '
        Me.Moneda.Caption = "Moneda"
        Me.Moneda.FieldName = "Moneda"
        Me.Moneda.Name = "Moneda"
        Me.Moneda.OptionsColumn.AllowEdit = False
        Me.Moneda.Visible = True
        Me.Moneda.VisibleIndex = 5
        '
        'Paridad
        '
        Me.Paridad.Caption = "Paridad"
        Me.Paridad.FieldName = "Paridad"
        Me.Paridad.Name = "Paridad"
        Me.Paridad.OptionsColumn.AllowEdit = False
        Me.Paridad.Visible = True
        Me.Paridad.VisibleIndex = 6
        '
        'SubTotal
        '
        Me.SubTotal.Caption = "SubTotal"
        Me.SubTotal.FieldName = "SubTotal"
        Me.SubTotal.Name = "SubTotal"
        Me.SubTotal.OptionsColumn.AllowEdit = False
        Me.SubTotal.Visible = True
        Me.SubTotal.VisibleIndex = 8
        '
        'IVA
        '
        Me.IVA.Caption = "IVA"
        Me.IVA.FieldName = "IVA"
        Me.IVA.Name = "IVA"
        Me.IVA.OptionsColumn.AllowEdit = False
        Me.IVA.Visible = True
        Me.IVA.VisibleIndex = 9
        '
        'Total
        '
        Me.Total.Caption = "Total"
        Me.Total.FieldName = "Total"
        Me.Total.Name = "Total"
        Me.Total.OptionsColumn.AllowEdit = False
        Me.Total.Visible = True
        Me.Total.VisibleIndex = 10
        '
        'Monto
        '
        Me.Monto.Caption = "Monto"
        Me.Monto.ColumnEdit = Me.MontoTextEdit1
        Me.Monto.DisplayFormat.FormatString = "c2"
        Me.Monto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.Monto.FieldName = "Monto"
        Me.Monto.GroupFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.Monto.GroupInterval = DevExpress.XtraGrid.ColumnGroupInterval.Value
        Me.Monto.Name = "Monto"
        Me.Monto.Visible = True
        Me.Monto.VisibleIndex = 11
        '
        'MontoTextEdit1
        '
        Me.MontoTextEdit1.AutoHeight = False
        Me.MontoTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.MontoTextEdit1.Name = "MontoTextEdit1"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Saldo"
        Me.GridColumn1.FieldName = "Saldo"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 12
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.KeepDetailCheckEdit)
        Me.PanelControl1.Controls.Add(Me.TipoCambioTextEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl5)
        Me.PanelControl1.Controls.Add(Me.MonedaLookUpEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.DelSimpleButton)
        Me.PanelControl1.Controls.Add(Me.AddSimpleButton)
        Me.PanelControl1.Controls.Add(Me.SerieTextEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.FolioTextEdit)
        Me.PanelControl1.Controls.Add(Me.TipoLabelControl_1)
        Me.PanelControl1.Controls.Add(Me.Tipo_LabelControl)
        Me.PanelControl1.Controls.Add(Me.SubTotalLabelControl_1)
        Me.PanelControl1.Controls.Add(Me.SerieLabelControl_1)
        Me.PanelControl1.Controls.Add(Me.RFCLabelControl_1)
        Me.PanelControl1.Controls.Add(Me.SubTotalLabelControl)
        Me.PanelControl1.Controls.Add(Me.RFCLabelControl)
        Me.PanelControl1.Controls.Add(Me.SerieLabelControl)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.MemoEdit1)
        Me.PanelControl1.Controls.Add(Me.TipoRelacionLookUpEdit)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(690, 142)
        Me.PanelControl1.TabIndex = 3
        '
        'KeepDetailCheckEdit
        '
        Me.KeepDetailCheckEdit.Location = New System.Drawing.Point(271, 115)
        Me.KeepDetailCheckEdit.MenuManager = Me.RibbonControl
        Me.KeepDetailCheckEdit.Name = "KeepDetailCheckEdit"
        Me.KeepDetailCheckEdit.Properties.Caption = "Mantener detalle"
        Me.KeepDetailCheckEdit.Size = New System.Drawing.Size(109, 19)
        Me.KeepDetailCheckEdit.TabIndex = 23
        '
        'TipoCambioTextEdit
        '
        Me.TipoCambioTextEdit.Location = New System.Drawing.Point(588, 111)
        Me.TipoCambioTextEdit.MenuManager = Me.RibbonControl
        Me.TipoCambioTextEdit.Name = "TipoCambioTextEdit"
        Me.TipoCambioTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TipoCambioTextEdit.Size = New System.Drawing.Size(90, 20)
        Me.TipoCambioTextEdit.TabIndex = 22
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(509, 118)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(73, 13)
        Me.LabelControl5.TabIndex = 21
        Me.LabelControl5.Text = "Tipo de Cambio"
        '
        'MonedaLookUpEdit
        '
        Me.MonedaLookUpEdit.Location = New System.Drawing.Point(440, 111)
        Me.MonedaLookUpEdit.MenuManager = Me.RibbonControl
        Me.MonedaLookUpEdit.Name = "MonedaLookUpEdit"
        Me.MonedaLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonedaLookUpEdit.Size = New System.Drawing.Size(63, 20)
        Me.MonedaLookUpEdit.TabIndex = 20
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(396, 118)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(38, 13)
        Me.LabelControl4.TabIndex = 18
        Me.LabelControl4.Text = "Moneda"
        '
        'DelSimpleButton
        '
        Me.DelSimpleButton.ImageOptions.ImageIndex = 3
        Me.DelSimpleButton.ImageOptions.ImageList = Me.ImageCollection1
        Me.DelSimpleButton.Location = New System.Drawing.Point(328, 72)
        Me.DelSimpleButton.Name = "DelSimpleButton"
        Me.DelSimpleButton.Size = New System.Drawing.Size(39, 34)
        Me.DelSimpleButton.TabIndex = 5
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Document 2 Add.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Document 2 Delete.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Symbol Add 2.png")
        Me.ImageCollection1.Images.SetKeyName(3, "Symbol Restricted.png")
        Me.ImageCollection1.Images.SetKeyName(4, "Perspective Save.png")
        '
        'AddSimpleButton
        '
        Me.AddSimpleButton.ImageOptions.ImageIndex = 2
        Me.AddSimpleButton.ImageOptions.ImageList = Me.ImageCollection1
        Me.AddSimpleButton.Location = New System.Drawing.Point(272, 72)
        Me.AddSimpleButton.Name = "AddSimpleButton"
        Me.AddSimpleButton.Size = New System.Drawing.Size(39, 34)
        Me.AddSimpleButton.TabIndex = 4
        '
        'SerieTextEdit
        '
        Me.SerieTextEdit.Location = New System.Drawing.Point(36, 75)
        Me.SerieTextEdit.MenuManager = Me.RibbonControl
        Me.SerieTextEdit.Name = "SerieTextEdit"
        Me.SerieTextEdit.Size = New System.Drawing.Size(60, 20)
        Me.SerieTextEdit.TabIndex = 2
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(111, 82)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(22, 13)
        Me.LabelControl3.TabIndex = 17
        Me.LabelControl3.Text = "Folio"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(6, 82)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(24, 13)
        Me.LabelControl2.TabIndex = 16
        Me.LabelControl2.Text = "Serie"
        '
        'FolioTextEdit
        '
        Me.FolioTextEdit.Location = New System.Drawing.Point(139, 77)
        Me.FolioTextEdit.MenuManager = Me.RibbonControl
        Me.FolioTextEdit.Name = "FolioTextEdit"
        Me.FolioTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.FolioTextEdit.TabIndex = 3
        '
        'TipoLabelControl_1
        '
        Me.TipoLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.TipoLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.TipoLabelControl_1.Appearance.Options.UseFont = True
        Me.TipoLabelControl_1.Appearance.Options.UseForeColor = True
        Me.TipoLabelControl_1.Location = New System.Drawing.Point(212, 6)
        Me.TipoLabelControl_1.Name = "TipoLabelControl_1"
        Me.TipoLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.TipoLabelControl_1.TabIndex = 13
        Me.TipoLabelControl_1.Text = "LabelControl2"
        '
        'Tipo_LabelControl
        '
        Me.Tipo_LabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Tipo_LabelControl.Appearance.Options.UseFont = True
        Me.Tipo_LabelControl.Location = New System.Drawing.Point(171, 6)
        Me.Tipo_LabelControl.Name = "Tipo_LabelControl"
        Me.Tipo_LabelControl.Size = New System.Drawing.Size(42, 19)
        Me.Tipo_LabelControl.TabIndex = 12
        Me.Tipo_LabelControl.Text = "Tipo:"
        '
        'SubTotalLabelControl_1
        '
        Me.SubTotalLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.SubTotalLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.SubTotalLabelControl_1.Appearance.Options.UseFont = True
        Me.SubTotalLabelControl_1.Appearance.Options.UseForeColor = True
        Me.SubTotalLabelControl_1.Location = New System.Drawing.Point(587, 7)
        Me.SubTotalLabelControl_1.Name = "SubTotalLabelControl_1"
        Me.SubTotalLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.SubTotalLabelControl_1.TabIndex = 11
        Me.SubTotalLabelControl_1.Text = "LabelControl4"
        '
        'SerieLabelControl_1
        '
        Me.SerieLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.SerieLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.SerieLabelControl_1.Appearance.Options.UseFont = True
        Me.SerieLabelControl_1.Appearance.Options.UseForeColor = True
        Me.SerieLabelControl_1.Location = New System.Drawing.Point(67, 6)
        Me.SerieLabelControl_1.Name = "SerieLabelControl_1"
        Me.SerieLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.SerieLabelControl_1.TabIndex = 10
        Me.SerieLabelControl_1.Text = "LabelControl3"
        '
        'RFCLabelControl_1
        '
        Me.RFCLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.RFCLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.RFCLabelControl_1.Appearance.Options.UseFont = True
        Me.RFCLabelControl_1.Appearance.Options.UseForeColor = True
        Me.RFCLabelControl_1.Location = New System.Drawing.Point(360, 7)
        Me.RFCLabelControl_1.Name = "RFCLabelControl_1"
        Me.RFCLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.RFCLabelControl_1.TabIndex = 9
        Me.RFCLabelControl_1.Text = "LabelControl2"
        '
        'SubTotalLabelControl
        '
        Me.SubTotalLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SubTotalLabelControl.Appearance.Options.UseFont = True
        Me.SubTotalLabelControl.Location = New System.Drawing.Point(497, 8)
        Me.SubTotalLabelControl.Name = "SubTotalLabelControl"
        Me.SubTotalLabelControl.Size = New System.Drawing.Size(84, 19)
        Me.SubTotalLabelControl.TabIndex = 8
        Me.SubTotalLabelControl.Text = "Sub Total:"
        '
        'RFCLabelControl
        '
        Me.RFCLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.RFCLabelControl.Appearance.Options.UseFont = True
        Me.RFCLabelControl.Location = New System.Drawing.Point(316, 7)
        Me.RFCLabelControl.Name = "RFCLabelControl"
        Me.RFCLabelControl.Size = New System.Drawing.Size(38, 19)
        Me.RFCLabelControl.TabIndex = 7
        Me.RFCLabelControl.Text = "RFC:"
        '
        'SerieLabelControl
        '
        Me.SerieLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SerieLabelControl.Appearance.Options.UseFont = True
        Me.SerieLabelControl.Location = New System.Drawing.Point(13, 6)
        Me.SerieLabelControl.Name = "SerieLabelControl"
        Me.SerieLabelControl.Size = New System.Drawing.Size(48, 19)
        Me.SerieLabelControl.TabIndex = 6
        Me.SerieLabelControl.Text = "Serie:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(5, 30)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(78, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "Tipo de Relación"
        '
        'MemoEdit1
        '
        Me.MemoEdit1.Enabled = False
        Me.MemoEdit1.Location = New System.Drawing.Point(384, 27)
        Me.MemoEdit1.MenuManager = Me.RibbonControl
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Size = New System.Drawing.Size(301, 78)
        Me.MemoEdit1.TabIndex = 4
        '
        'TipoRelacionLookUpEdit
        '
        Me.TipoRelacionLookUpEdit.Location = New System.Drawing.Point(5, 49)
        Me.TipoRelacionLookUpEdit.MenuManager = Me.RibbonControl
        Me.TipoRelacionLookUpEdit.Name = "TipoRelacionLookUpEdit"
        Me.TipoRelacionLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoRelacionLookUpEdit.Size = New System.Drawing.Size(375, 20)
        Me.TipoRelacionLookUpEdit.TabIndex = 1
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 142)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(690, 227)
        Me.PanelControl2.TabIndex = 4
        '
        'xFEC590010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(690, 530)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC590010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC590010"
        Me.Text = "Documentos Relación"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MontoTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.KeepDetailCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCambioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FolioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoRelacionLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents TipoRelacionLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents MemoEdit1 As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents Id As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Serie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Folio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Moneda As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Paridad As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SubTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IVA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Total As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SubTotalLabelControl_1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SerieLabelControl_1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCLabelControl_1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SubTotalLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SerieLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TipoLabelControl_1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tipo_LabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents FolioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SerieTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Monto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MontoTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents MonedaLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents KeepDetailCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
End Class
