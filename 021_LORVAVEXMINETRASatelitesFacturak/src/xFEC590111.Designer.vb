<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC590111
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC590111))
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.Id = New DevExpress.XtraGrid.Columns.GridColumn
        Me.NoControl = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Serie = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Folio = New DevExpress.XtraGrid.Columns.GridColumn
        Me.ReceptorRFC = New DevExpress.XtraGrid.Columns.GridColumn
        Me.ReceptorName = New DevExpress.XtraGrid.Columns.GridColumn
        Me.UUID = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Moneda = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Paridad = New DevExpress.XtraGrid.Columns.GridColumn
        Me.SubTotal = New DevExpress.XtraGrid.Columns.GridColumn
        Me.IVA = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Total = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Propina = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GranTotal = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Saldo = New DevExpress.XtraGrid.Columns.GridColumn
        Me.SaldoTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.Monto = New DevExpress.XtraGrid.Columns.GridColumn
        Me.MontoTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.NodeOrden = New DevExpress.XtraGrid.Columns.GridColumn
        Me.Referencia = New DevExpress.XtraGrid.Columns.GridColumn
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.TotalLabelControl = New DevExpress.XtraEditors.LabelControl
        Me.TipoLabelControl_1 = New DevExpress.XtraEditors.LabelControl
        Me.Tipo_LabelControl = New DevExpress.XtraEditors.LabelControl
        Me.SubTotalLabelControl_1 = New DevExpress.XtraEditors.LabelControl
        Me.SerieLabelControl_1 = New DevExpress.XtraEditors.LabelControl
        Me.RFCLabelControl_1 = New DevExpress.XtraEditors.LabelControl
        Me.SubTotalLabelControl = New DevExpress.XtraEditors.LabelControl
        Me.RFCLabelControl = New DevExpress.XtraEditors.LabelControl
        Me.SerieLabelControl = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit
        Me.TipoRelacionLookUpEdit = New DevExpress.XtraEditors.LookUpEdit
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.GeneraNotaCheckEdit = New DevExpress.XtraEditors.CheckEdit
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SaldoTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MontoTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoRelacionLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GeneraNotaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(806, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl2)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(806, 437)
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
        Me.GuardarBarButtonItem.LargeImageIndex = 4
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
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.MontoTextEdit1, Me.SaldoTextEdit})
        Me.GridControl1.Size = New System.Drawing.Size(802, 319)
        Me.GridControl1.TabIndex = 10
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Id, Me.NoControl, Me.Serie, Me.Folio, Me.ReceptorRFC, Me.ReceptorName, Me.UUID, Me.Moneda, Me.Paridad, Me.SubTotal, Me.IVA, Me.Total, Me.Propina, Me.GranTotal, Me.Saldo, Me.Monto, Me.NodeOrden, Me.Referencia})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'Id
        '
        Me.Id.Caption = "Id"
        Me.Id.FieldName = "num_doc"
        Me.Id.Name = "Id"
        Me.Id.OptionsColumn.AllowEdit = False
        Me.Id.Visible = True
        Me.Id.VisibleIndex = 0
        Me.Id.Width = 25
        '
        'NoControl
        '
        Me.NoControl.Caption = "NoControl"
        Me.NoControl.FieldName = "NoControl"
        Me.NoControl.Name = "NoControl"
        Me.NoControl.Visible = True
        Me.NoControl.VisibleIndex = 1
        Me.NoControl.Width = 59
        '
        'Serie
        '
        Me.Serie.Caption = "Serie"
        Me.Serie.FieldName = "FolioSeries"
        Me.Serie.Name = "Serie"
        Me.Serie.OptionsColumn.AllowEdit = False
        Me.Serie.Visible = True
        Me.Serie.VisibleIndex = 3
        Me.Serie.Width = 39
        '
        'Folio
        '
        Me.Folio.Caption = "Folio"
        Me.Folio.FieldName = "FolioNumber"
        Me.Folio.Name = "Folio"
        Me.Folio.OptionsColumn.AllowEdit = False
        Me.Folio.Visible = True
        Me.Folio.VisibleIndex = 4
        Me.Folio.Width = 39
        '
        'ReceptorRFC
        '
        Me.ReceptorRFC.Caption = "ReceptorRFC"
        Me.ReceptorRFC.FieldName = "ReceptorRFC"
        Me.ReceptorRFC.Name = "ReceptorRFC"
        Me.ReceptorRFC.OptionsColumn.AllowEdit = False
        Me.ReceptorRFC.Visible = True
        Me.ReceptorRFC.VisibleIndex = 5
        Me.ReceptorRFC.Width = 39
        '
        'ReceptorName
        '
        Me.ReceptorName.Caption = "ReceptorName"
        Me.ReceptorName.FieldName = "ReceptorName"
        Me.ReceptorName.Name = "ReceptorName"
        Me.ReceptorName.OptionsColumn.AllowEdit = False
        Me.ReceptorName.Visible = True
        Me.ReceptorName.VisibleIndex = 6
        Me.ReceptorName.Width = 39
        '
        'UUID
        '
        Me.UUID.Caption = "UUID"
        Me.UUID.FieldName = "UUID"
        Me.UUID.Name = "UUID"
        Me.UUID.OptionsColumn.AllowEdit = False
        Me.UUID.Visible = True
        Me.UUID.VisibleIndex = 7
        Me.UUID.Width = 39
        '
        'Moneda
        '
        Me.Moneda.Caption = "Moneda"
        Me.Moneda.FieldName = "Moneda"
        Me.Moneda.Name = "Moneda"
        Me.Moneda.OptionsColumn.AllowEdit = False
        Me.Moneda.Visible = True
        Me.Moneda.VisibleIndex = 8
        Me.Moneda.Width = 39
        '
        'Paridad
        '
        Me.Paridad.Caption = "Paridad"
        Me.Paridad.FieldName = "Paridad"
        Me.Paridad.Name = "Paridad"
        Me.Paridad.OptionsColumn.AllowEdit = False
        Me.Paridad.Visible = True
        Me.Paridad.VisibleIndex = 9
        Me.Paridad.Width = 39
        '
        'SubTotal
        '
        Me.SubTotal.Caption = "SubTotal"
        Me.SubTotal.FieldName = "SubTotal"
        Me.SubTotal.Name = "SubTotal"
        Me.SubTotal.OptionsColumn.AllowEdit = False
        Me.SubTotal.Visible = True
        Me.SubTotal.VisibleIndex = 10
        Me.SubTotal.Width = 39
        '
        'IVA
        '
        Me.IVA.Caption = "IVA"
        Me.IVA.FieldName = "IVA"
        Me.IVA.Name = "IVA"
        Me.IVA.OptionsColumn.AllowEdit = False
        Me.IVA.Visible = True
        Me.IVA.VisibleIndex = 11
        Me.IVA.Width = 41
        '
        'Total
        '
        Me.Total.Caption = "Total"
        Me.Total.FieldName = "Total"
        Me.Total.Name = "Total"
        Me.Total.OptionsColumn.AllowEdit = False
        Me.Total.Visible = True
        Me.Total.VisibleIndex = 12
        Me.Total.Width = 52
        '
        'Propina
        '
        Me.Propina.Caption = "Propina"
        Me.Propina.FieldName = "Propina"
        Me.Propina.Name = "Propina"
        Me.Propina.Visible = True
        Me.Propina.VisibleIndex = 13
        Me.Propina.Width = 58
        '
        'GranTotal
        '
        Me.GranTotal.Caption = "GranTotal"
        Me.GranTotal.FieldName = "GranTotal"
        Me.GranTotal.Name = "GranTotal"
        Me.GranTotal.Visible = True
        Me.GranTotal.VisibleIndex = 14
        Me.GranTotal.Width = 60
        '
        'Saldo
        '
        Me.Saldo.Caption = "Saldo"
        Me.Saldo.ColumnEdit = Me.SaldoTextEdit
        Me.Saldo.FieldName = "Saldo"
        Me.Saldo.Name = "Saldo"
        Me.Saldo.OptionsColumn.AllowEdit = False
        Me.Saldo.Visible = True
        Me.Saldo.VisibleIndex = 15
        Me.Saldo.Width = 51
        '
        'SaldoTextEdit
        '
        Me.SaldoTextEdit.AutoHeight = False
        Me.SaldoTextEdit.Name = "SaldoTextEdit"
        '
        'Monto
        '
        Me.Monto.Caption = "Monto"
        Me.Monto.ColumnEdit = Me.MontoTextEdit1
        Me.Monto.FieldName = "Monto"
        Me.Monto.Name = "Monto"
        Me.Monto.Visible = True
        Me.Monto.VisibleIndex = 16
        Me.Monto.Width = 76
        '
        'MontoTextEdit1
        '
        Me.MontoTextEdit1.AutoHeight = False
        Me.MontoTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.MontoTextEdit1.Name = "MontoTextEdit1"
        '
        'NodeOrden
        '
        Me.NodeOrden.Caption = "NodeOrden"
        Me.NodeOrden.FieldName = "NodeOrden"
        Me.NodeOrden.Name = "NodeOrden"
        Me.NodeOrden.Width = 74
        '
        'Referencia
        '
        Me.Referencia.Caption = "Referencia"
        Me.Referencia.FieldName = "Referencia"
        Me.Referencia.Name = "Referencia"
        Me.Referencia.Visible = True
        Me.Referencia.VisibleIndex = 2
        Me.Referencia.Width = 66
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.GeneraNotaCheckEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.TotalLabelControl)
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
        Me.PanelControl1.Size = New System.Drawing.Size(806, 114)
        Me.PanelControl1.TabIndex = 3
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl2.Location = New System.Drawing.Point(13, 89)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(49, 19)
        Me.LabelControl2.TabIndex = 15
        Me.LabelControl2.Text = "Total:"
        '
        'TotalLabelControl
        '
        Me.TotalLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.TotalLabelControl.Appearance.ForeColor = System.Drawing.Color.Red
        Me.TotalLabelControl.Location = New System.Drawing.Point(70, 89)
        Me.TotalLabelControl.Name = "TotalLabelControl"
        Me.TotalLabelControl.Size = New System.Drawing.Size(98, 19)
        Me.TotalLabelControl.TabIndex = 14
        Me.TotalLabelControl.Text = "LabelControl3"
        '
        'TipoLabelControl_1
        '
        Me.TipoLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.TipoLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.TipoLabelControl_1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.TipoLabelControl_1.Location = New System.Drawing.Point(265, 6)
        Me.TipoLabelControl_1.Name = "TipoLabelControl_1"
        Me.TipoLabelControl_1.Size = New System.Drawing.Size(115, 19)
        Me.TipoLabelControl_1.TabIndex = 13
        Me.TipoLabelControl_1.Text = "LabelControl2"
        '
        'Tipo_LabelControl
        '
        Me.Tipo_LabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Tipo_LabelControl.Location = New System.Drawing.Point(217, 6)
        Me.Tipo_LabelControl.Name = "Tipo_LabelControl"
        Me.Tipo_LabelControl.Size = New System.Drawing.Size(42, 19)
        Me.Tipo_LabelControl.TabIndex = 12
        Me.Tipo_LabelControl.Text = "Tipo:"
        '
        'SubTotalLabelControl_1
        '
        Me.SubTotalLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.SubTotalLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.SubTotalLabelControl_1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.SubTotalLabelControl_1.Location = New System.Drawing.Point(691, 6)
        Me.SubTotalLabelControl_1.Name = "SubTotalLabelControl_1"
        Me.SubTotalLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.SubTotalLabelControl_1.TabIndex = 11
        Me.SubTotalLabelControl_1.Text = "LabelControl4"
        '
        'SerieLabelControl_1
        '
        Me.SerieLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.SerieLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.SerieLabelControl_1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.SerieLabelControl_1.Location = New System.Drawing.Point(67, 6)
        Me.SerieLabelControl_1.Name = "SerieLabelControl_1"
        Me.SerieLabelControl_1.Size = New System.Drawing.Size(101, 19)
        Me.SerieLabelControl_1.TabIndex = 10
        Me.SerieLabelControl_1.Text = "LabelControl3"
        '
        'RFCLabelControl_1
        '
        Me.RFCLabelControl_1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.RFCLabelControl_1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.RFCLabelControl_1.Location = New System.Drawing.Point(466, 6)
        Me.RFCLabelControl_1.Name = "RFCLabelControl_1"
        Me.RFCLabelControl_1.Size = New System.Drawing.Size(98, 19)
        Me.RFCLabelControl_1.TabIndex = 9
        Me.RFCLabelControl_1.Text = "LabelControl2"
        '
        'SubTotalLabelControl
        '
        Me.SubTotalLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SubTotalLabelControl.Location = New System.Drawing.Point(601, 6)
        Me.SubTotalLabelControl.Name = "SubTotalLabelControl"
        Me.SubTotalLabelControl.Size = New System.Drawing.Size(84, 19)
        Me.SubTotalLabelControl.TabIndex = 8
        Me.SubTotalLabelControl.Text = "Sub Total:"
        '
        'RFCLabelControl
        '
        Me.RFCLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.RFCLabelControl.Location = New System.Drawing.Point(409, 6)
        Me.RFCLabelControl.Name = "RFCLabelControl"
        Me.RFCLabelControl.Size = New System.Drawing.Size(38, 19)
        Me.RFCLabelControl.TabIndex = 7
        Me.RFCLabelControl.Text = "RFC:"
        '
        'SerieLabelControl
        '
        Me.SerieLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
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
        Me.MemoEdit1.Size = New System.Drawing.Size(301, 83)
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
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 114)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(806, 323)
        Me.PanelControl2.TabIndex = 4
        '
        'GeneraNotaCheckEdit
        '
        Me.GeneraNotaCheckEdit.Location = New System.Drawing.Point(217, 90)
        Me.GeneraNotaCheckEdit.MenuManager = Me.RibbonControl
        Me.GeneraNotaCheckEdit.Name = "GeneraNotaCheckEdit"
        Me.GeneraNotaCheckEdit.Properties.Caption = "Generar Nota de Crédito"
        Me.GeneraNotaCheckEdit.Size = New System.Drawing.Size(148, 19)
        Me.GeneraNotaCheckEdit.TabIndex = 16
        '
        'xFEC590111
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 599)
        Me.Name = "xFEC590111"
        Me.Text = "Documentos Relación"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SaldoTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MontoTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoRelacionLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.GeneraNotaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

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
    Friend WithEvents TotalLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Saldo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Monto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MontoTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents SaldoTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents NoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NodeOrden As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Referencia As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Propina As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GranTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GeneraNotaCheckEdit As DevExpress.XtraEditors.CheckEdit


End Class
