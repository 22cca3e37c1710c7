<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC550010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC550010))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.bbtnVistaPrevia = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.CopyOperationBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnExportarExcel = New DevExpress.XtraBars.BarLargeButtonItem
        Me.BarLargeButtonItemAyuda = New DevExpress.XtraBars.BarLargeButtonItem
        Me.BarLargeButtonItemSalir = New DevExpress.XtraBars.BarLargeButtonItem
        Me.Bar3 = New DevExpress.XtraBars.Bar
        Me.BarStaticItem3 = New DevExpress.XtraBars.BarStaticItem
        Me.sbpVersion = New DevExpress.XtraBars.BarStaticItem
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem
        Me.benumAnio = New DevExpress.XtraBars.BarEditItem
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
        Me.BarStaticItem2 = New DevExpress.XtraBars.BarStaticItem
        Me.becmbMes = New DevExpress.XtraBars.BarEditItem
        Me.cmbMes = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl
        Me.srcInformeInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn
        Me.FechaTimbradoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnFechaCancel = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnNombre = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnCancel = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnBookId = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3, Me.Bar1})
        Me.BarManager1.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Main", New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7"))})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.SmallImage
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnVistaPrevia, Me.bbtnExportarExcel, Me.BarStaticItem1, Me.benumAnio, Me.BarStaticItem2, Me.becmbMes, Me.BarButtonItem1, Me.BarStaticItem3, Me.sbpVersion, Me.CopyOperationBarLargeButtonItem, Me.BarLargeButtonItemSalir, Me.BarLargeButtonItemAyuda})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 15
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemSpinEdit1, Me.cmbMes})
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnVistaPrevia), New DevExpress.XtraBars.LinkPersistInfo(Me.CopyOperationBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnExportarExcel), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemAyuda), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemSalir)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'bbtnVistaPrevia
        '
        Me.bbtnVistaPrevia.Caption = "Visualizar"
        Me.bbtnVistaPrevia.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnVistaPrevia.Id = 0
        Me.bbtnVistaPrevia.LargeImageIndex = 0
        Me.bbtnVistaPrevia.Name = "bbtnVistaPrevia"
        '
        'CopyOperationBarLargeButtonItem
        '
        Me.CopyOperationBarLargeButtonItem.Caption = "Copiar PreFactura"
        Me.CopyOperationBarLargeButtonItem.Id = 12
        Me.CopyOperationBarLargeButtonItem.LargeImageIndex = 4
        Me.CopyOperationBarLargeButtonItem.Name = "CopyOperationBarLargeButtonItem"
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar Excel"
        Me.bbtnExportarExcel.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnExportarExcel.Id = 3
        Me.bbtnExportarExcel.LargeImageIndex = 3
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        '
        'BarLargeButtonItemAyuda
        '
        Me.BarLargeButtonItemAyuda.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemAyuda.Caption = "Ayuda"
        Me.BarLargeButtonItemAyuda.Id = 14
        Me.BarLargeButtonItemAyuda.LargeImageIndex = 5
        Me.BarLargeButtonItemAyuda.Name = "BarLargeButtonItemAyuda"
        Me.BarLargeButtonItemAyuda.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarLargeButtonItemSalir
        '
        Me.BarLargeButtonItemSalir.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemSalir.Caption = "Salir"
        Me.BarLargeButtonItemSalir.Id = 13
        Me.BarLargeButtonItemSalir.LargeImageIndex = 6
        Me.BarLargeButtonItemSalir.Name = "BarLargeButtonItemSalir"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem3), New DevExpress.XtraBars.LinkPersistInfo(Me.sbpVersion)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'BarStaticItem3
        '
        Me.BarStaticItem3.Caption = "xFEC550010"
        Me.BarStaticItem3.Id = 10
        Me.BarStaticItem3.Name = "BarStaticItem3"
        Me.BarStaticItem3.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'sbpVersion
        '
        Me.sbpVersion.Caption = "v2.0.0"
        Me.sbpVersion.Id = 11
        Me.sbpVersion.Name = "sbpVersion"
        Me.sbpVersion.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'Bar1
        '
        Me.Bar1.BarName = "Filtro"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 1
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem1), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.benumAnio, "", False, True, True, 69), New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem2), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.becmbMes, "", False, True, True, 118), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.AllowRename = True
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Filtro"
        Me.Bar1.Visible = False
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "Año:"
        Me.BarStaticItem1.Id = 5
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'benumAnio
        '
        Me.benumAnio.Caption = "anio"
        Me.benumAnio.Edit = Me.RepositoryItemSpinEdit1
        Me.benumAnio.Id = 6
        Me.benumAnio.Name = "benumAnio"
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.EditFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.IsFloatValue = False
        Me.RepositoryItemSpinEdit1.Mask.EditMask = "####"
        Me.RepositoryItemSpinEdit1.MaxLength = 4
        Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {2050, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.MinValue = New Decimal(New Integer() {2008, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'BarStaticItem2
        '
        Me.BarStaticItem2.Caption = "Mes:"
        Me.BarStaticItem2.Id = 7
        Me.BarStaticItem2.Name = "BarStaticItem2"
        Me.BarStaticItem2.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'becmbMes
        '
        Me.becmbMes.Caption = "mes"
        Me.becmbMes.Edit = Me.cmbMes
        Me.becmbMes.Id = 8
        Me.becmbMes.Name = "becmbMes"
        '
        'cmbMes
        '
        Me.cmbMes.AutoHeight = False
        Me.cmbMes.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbMes.DropDownRows = 12
        Me.cmbMes.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.cmbMes.Name = "cmbMes"
        Me.cmbMes.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Consultar"
        Me.BarButtonItem1.Id = 9
        Me.BarButtonItem1.ImageIndex = 0
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(777, 87)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 445)
        Me.barDockControlBottom.Size = New System.Drawing.Size(777, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 87)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 358)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(777, 87)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 358)
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Copy.png")
        Me.LargeImage.Images.SetKeyName(5, "Help.png")
        Me.LargeImage.Images.SetKeyName(6, "exit_32_hot.png")
        '
        'pnlHeader
        '
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 87)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(777, 31)
        Me.pnlHeader.TabIndex = 4
        Me.pnlHeader.Visible = False
        '
        'srcInformeInfoBindingSource
        '
        Me.srcInformeInfoBindingSource.DataSource = GetType(CLS_InformeInfo)
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(313, 162)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 6
        Me.XtraProgressControl1.Value = 0
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 118)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.BarManager1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(777, 327)
        Me.GridControl1.TabIndex = 7
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnFechaCancel, Me.GridColumnRfc, Me.GridColumnNombre, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancel, Me.GridColumnBookId, Me.GridColumnUsuario, Me.GridColumnNoControl})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Arrastre aqui la columna por la que desea agrupar"
        Me.GridView1.Name = "GridView1"
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.AllowFocus = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.AllowFocus = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 0
        Me.GridColumnSerie.Width = 54
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.AllowFocus = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 1
        Me.GridColumnFolio.Width = 54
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
        Me.UUIDGridColumn.VisibleIndex = 2
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "Fha Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.AllowFocus = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        Me.GridColumnFecha.Width = 81
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "Fecha Timbrado"
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 4
        '
        'GridColumnFechaCancel
        '
        Me.GridColumnFechaCancel.Caption = "FhaCancelac"
        Me.GridColumnFechaCancel.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFechaCancel.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnFechaCancel.FieldName = "CancelledOn"
        Me.GridColumnFechaCancel.Name = "GridColumnFechaCancel"
        Me.GridColumnFechaCancel.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaCancel.OptionsColumn.AllowFocus = False
        Me.GridColumnFechaCancel.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaCancel.Width = 90
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.AllowFocus = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 5
        Me.GridColumnRfc.Width = 95
        '
        'GridColumnNombre
        '
        Me.GridColumnNombre.Caption = "Razon Social"
        Me.GridColumnNombre.FieldName = "ReceptorName"
        Me.GridColumnNombre.Name = "GridColumnNombre"
        Me.GridColumnNombre.OptionsColumn.AllowEdit = False
        Me.GridColumnNombre.OptionsColumn.AllowFocus = False
        Me.GridColumnNombre.OptionsColumn.ReadOnly = True
        Me.GridColumnNombre.Visible = True
        Me.GridColumnNombre.VisibleIndex = 6
        Me.GridColumnNombre.Width = 95
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.AllowFocus = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 7
        Me.GridColumnSubtotal.Width = 86
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.AllowFocus = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 8
        Me.GridColumnIva.Width = 63
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.AllowFocus = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 9
        Me.GridColumnTotal.Width = 86
        '
        'GridColumnCancel
        '
        Me.GridColumnCancel.Caption = "Estatus"
        Me.GridColumnCancel.FieldName = "isCancelled"
        Me.GridColumnCancel.Name = "GridColumnCancel"
        Me.GridColumnCancel.OptionsColumn.AllowEdit = False
        Me.GridColumnCancel.OptionsColumn.AllowFocus = False
        Me.GridColumnCancel.OptionsColumn.ReadOnly = True
        Me.GridColumnCancel.Visible = True
        Me.GridColumnCancel.VisibleIndex = 10
        Me.GridColumnCancel.Width = 52
        '
        'GridColumnBookId
        '
        Me.GridColumnBookId.Caption = "BookId"
        Me.GridColumnBookId.FieldName = "BookId"
        Me.GridColumnBookId.Name = "GridColumnBookId"
        Me.GridColumnBookId.OptionsColumn.AllowEdit = False
        Me.GridColumnBookId.OptionsColumn.AllowFocus = False
        Me.GridColumnBookId.OptionsColumn.ReadOnly = True
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.AllowFocus = False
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
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC550010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(777, 474)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.XtraProgressControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC550010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturas Canceladas"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents bbtnVistaPrevia As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnExportarExcel As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents benumAnio As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents BarStaticItem2 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents becmbMes As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbMes As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents srcInformeInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNombre As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarStaticItem3 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents sbpVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CopyOperationBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents GridColumnFechaCancel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaTimbradoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarLargeButtonItemAyuda As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItemSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
