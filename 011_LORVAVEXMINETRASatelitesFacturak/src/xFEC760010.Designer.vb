<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEC760010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC760010))
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.beFechaInicial = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemDateEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.beFechaFinal = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemDateEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.bbtnBuscar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnSalir = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.chkbFiltro = New DevExpress.XtraEditors.CheckButton()
        Me.chkbErrores = New DevExpress.XtraEditors.CheckButton()
        Me.MonitorGridControl = New DevExpress.XtraGrid.GridControl()
        Me.MonitorGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnOrden = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRemision = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnReceptorRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnReceptorName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnError = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ErrorRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit1.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit2.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.MonitorGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonitorGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Symbol Restricted_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Logout.png")
        Me.LargeImage.Images.SetKeyName(3, "Search.png")
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.SmallImage
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnBuscar, Me.bbtnSalir, Me.beFechaInicial, Me.beFechaFinal, Me.FormNameBarStaticItem, Me.VersionBarStaticItem, Me.UserNameBarStaticItem})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MaxItemId = 8
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit1, Me.RepositoryItemDateEdit2})
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar1
        '
        Me.Bar1.BarName = "barTools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.beFechaInicial), New DevExpress.XtraBars.LinkPersistInfo(Me.beFechaFinal), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnBuscar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnSalir)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Herramientas"
        '
        'beFechaInicial
        '
        Me.beFechaInicial.Caption = "Desde:"
        Me.beFechaInicial.Edit = Me.RepositoryItemDateEdit1
        Me.beFechaInicial.Id = 3
        Me.beFechaInicial.Name = "beFechaInicial"
        Me.beFechaInicial.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.beFechaInicial.Width = 81
        '
        'RepositoryItemDateEdit1
        '
        Me.RepositoryItemDateEdit1.AutoHeight = False
        Me.RepositoryItemDateEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemDateEdit1.Name = "RepositoryItemDateEdit1"
        Me.RepositoryItemDateEdit1.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'beFechaFinal
        '
        Me.beFechaFinal.Caption = " a "
        Me.beFechaFinal.Edit = Me.RepositoryItemDateEdit2
        Me.beFechaFinal.Id = 4
        Me.beFechaFinal.Name = "beFechaFinal"
        Me.beFechaFinal.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.beFechaFinal.Width = 85
        '
        'RepositoryItemDateEdit2
        '
        Me.RepositoryItemDateEdit2.AutoHeight = False
        Me.RepositoryItemDateEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemDateEdit2.Name = "RepositoryItemDateEdit2"
        Me.RepositoryItemDateEdit2.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'bbtnBuscar
        '
        Me.bbtnBuscar.Caption = "Buscar"
        Me.bbtnBuscar.Id = 0
        Me.bbtnBuscar.LargeImageIndex = 3
        Me.bbtnBuscar.Name = "bbtnBuscar"
        '
        'bbtnSalir
        '
        Me.bbtnSalir.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbtnSalir.Caption = "Salir"
        Me.bbtnSalir.Id = 1
        Me.bbtnSalir.LargeImageIndex = 2
        Me.bbtnSalir.Name = "bbtnSalir"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Barra de estado"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormNameBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.VersionBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.UserNameBarStaticItem)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Barra de estado"
        '
        'FormNameBarStaticItem
        '
        Me.FormNameBarStaticItem.Caption = "FormName"
        Me.FormNameBarStaticItem.Id = 5
        Me.FormNameBarStaticItem.ImageIndex = 2
        Me.FormNameBarStaticItem.Name = "FormNameBarStaticItem"
        Me.FormNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.FormNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'VersionBarStaticItem
        '
        Me.VersionBarStaticItem.Caption = "Version 1.0.0"
        Me.VersionBarStaticItem.Id = 6
        Me.VersionBarStaticItem.Name = "VersionBarStaticItem"
        Me.VersionBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'UserNameBarStaticItem
        '
        Me.UserNameBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.UserNameBarStaticItem.Caption = "UserName"
        Me.UserNameBarStaticItem.Id = 7
        Me.UserNameBarStaticItem.ImageIndex = 3
        Me.UserNameBarStaticItem.Name = "UserNameBarStaticItem"
        Me.UserNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.UserNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        Me.UserNameBarStaticItem.Width = 32
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(752, 63)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 428)
        Me.barDockControlBottom.Size = New System.Drawing.Size(752, 31)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 63)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 365)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(752, 63)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 365)
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Error 3.png")
        Me.SmallImage.Images.SetKeyName(1, "Filter.png")
        Me.SmallImage.Images.SetKeyName(2, "Window.png")
        Me.SmallImage.Images.SetKeyName(3, "User 3.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.chkbFiltro)
        Me.PanelControl1.Controls.Add(Me.chkbErrores)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 63)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(752, 37)
        Me.PanelControl1.TabIndex = 4
        '
        'chkbFiltro
        '
        Me.chkbFiltro.ImageIndex = 1
        Me.chkbFiltro.ImageList = Me.SmallImage
        Me.chkbFiltro.Location = New System.Drawing.Point(118, 5)
        Me.chkbFiltro.Name = "chkbFiltro"
        Me.chkbFiltro.Size = New System.Drawing.Size(71, 25)
        Me.chkbFiltro.TabIndex = 1
        Me.chkbFiltro.Text = "Filtro"
        '
        'chkbErrores
        '
        Me.chkbErrores.ImageIndex = 0
        Me.chkbErrores.ImageList = Me.SmallImage
        Me.chkbErrores.Location = New System.Drawing.Point(5, 6)
        Me.chkbErrores.Name = "chkbErrores"
        Me.chkbErrores.Size = New System.Drawing.Size(107, 25)
        Me.chkbErrores.TabIndex = 0
        Me.chkbErrores.Text = "Solo Errores"
        '
        'MonitorGridControl
        '
        Me.MonitorGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MonitorGridControl.Location = New System.Drawing.Point(0, 100)
        Me.MonitorGridControl.MainView = Me.MonitorGridView
        Me.MonitorGridControl.MenuManager = Me.BarManager1
        Me.MonitorGridControl.Name = "MonitorGridControl"
        Me.MonitorGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ErrorRepositoryItemCheckEdit})
        Me.MonitorGridControl.Size = New System.Drawing.Size(752, 328)
        Me.MonitorGridControl.TabIndex = 5
        Me.MonitorGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.MonitorGridView})
        '
        'MonitorGridView
        '
        Me.MonitorGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnControl, Me.GridColumnOrden, Me.GridColumnRemision, Me.GridColumnRfc, Me.GridColumnSerie, Me.GridColumnFecha, Me.GridColumnReceptorRfc, Me.GridColumnReceptorName, Me.GridColumnError, Me.GridColumnMessage})
        Me.MonitorGridView.GridControl = Me.MonitorGridControl
        Me.MonitorGridView.Name = "MonitorGridView"
        Me.MonitorGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "#"
        Me.GridColumnId.FieldName = "ID"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        '
        'GridColumnControl
        '
        Me.GridColumnControl.Caption = "No. Control"
        Me.GridColumnControl.FieldName = "NoDeControl"
        Me.GridColumnControl.Name = "GridColumnControl"
        Me.GridColumnControl.OptionsColumn.AllowEdit = False
        Me.GridColumnControl.OptionsColumn.ReadOnly = True
        Me.GridColumnControl.Visible = True
        Me.GridColumnControl.VisibleIndex = 1
        '
        'GridColumnOrden
        '
        Me.GridColumnOrden.Caption = "No. Orden"
        Me.GridColumnOrden.FieldName = "NoDeOrden"
        Me.GridColumnOrden.Name = "GridColumnOrden"
        Me.GridColumnOrden.OptionsColumn.AllowEdit = False
        Me.GridColumnOrden.OptionsColumn.ReadOnly = True
        Me.GridColumnOrden.Visible = True
        Me.GridColumnOrden.VisibleIndex = 2
        '
        'GridColumnRemision
        '
        Me.GridColumnRemision.Caption = "No. Remision"
        Me.GridColumnRemision.FieldName = "NoDeRemision"
        Me.GridColumnRemision.Name = "GridColumnRemision"
        Me.GridColumnRemision.OptionsColumn.AllowEdit = False
        Me.GridColumnRemision.OptionsColumn.ReadOnly = True
        Me.GridColumnRemision.Visible = True
        Me.GridColumnRemision.VisibleIndex = 3
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "Emisor RFC"
        Me.GridColumnRfc.FieldName = "RFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 4
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Serie"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 5
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "Fecha"
        Me.GridColumnFecha.FieldName = "Fecha"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 6
        '
        'GridColumnReceptorRfc
        '
        Me.GridColumnReceptorRfc.Caption = "Receptor RFC"
        Me.GridColumnReceptorRfc.FieldName = "ReceptorRFC"
        Me.GridColumnReceptorRfc.Name = "GridColumnReceptorRfc"
        Me.GridColumnReceptorRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnReceptorRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnReceptorRfc.Visible = True
        Me.GridColumnReceptorRfc.VisibleIndex = 7
        '
        'GridColumnReceptorName
        '
        Me.GridColumnReceptorName.Caption = "Receptor "
        Me.GridColumnReceptorName.FieldName = "ReceptorRazonSocial"
        Me.GridColumnReceptorName.Name = "GridColumnReceptorName"
        Me.GridColumnReceptorName.OptionsColumn.AllowEdit = False
        Me.GridColumnReceptorName.OptionsColumn.ReadOnly = True
        Me.GridColumnReceptorName.Visible = True
        Me.GridColumnReceptorName.VisibleIndex = 8
        '
        'GridColumnError
        '
        Me.GridColumnError.Caption = "Error"
        Me.GridColumnError.ColumnEdit = Me.ErrorRepositoryItemCheckEdit
        Me.GridColumnError.FieldName = "FacturakError"
        Me.GridColumnError.Name = "GridColumnError"
        Me.GridColumnError.OptionsColumn.AllowEdit = False
        Me.GridColumnError.OptionsColumn.ReadOnly = True
        Me.GridColumnError.Visible = True
        Me.GridColumnError.VisibleIndex = 9
        '
        'ErrorRepositoryItemCheckEdit
        '
        Me.ErrorRepositoryItemCheckEdit.AutoHeight = False
        Me.ErrorRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.ErrorRepositoryItemCheckEdit.ImageIndexChecked = 3
        Me.ErrorRepositoryItemCheckEdit.Name = "ErrorRepositoryItemCheckEdit"
        Me.ErrorRepositoryItemCheckEdit.PictureChecked = My.Resources.Resources.Error1
        '
        'GridColumnMessage
        '
        Me.GridColumnMessage.Caption = "Error [Mensaje]"
        Me.GridColumnMessage.FieldName = "FacturakErrorMessage"
        Me.GridColumnMessage.Name = "GridColumnMessage"
        Me.GridColumnMessage.OptionsColumn.AllowEdit = False
        Me.GridColumnMessage.OptionsColumn.ReadOnly = True
        Me.GridColumnMessage.Visible = True
        Me.GridColumnMessage.VisibleIndex = 10
        '
        'xFEC760010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 459)
        Me.Controls.Add(Me.MonitorGridControl)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC760010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Monitor Interfaz"
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit1.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit2.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.MonitorGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonitorGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents bbtnBuscar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents MonitorGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents MonitorGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents chkbErrores As DevExpress.XtraEditors.CheckButton
    Friend WithEvents beFechaInicial As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemDateEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents beFechaFinal As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemDateEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents chkbFiltro As DevExpress.XtraEditors.CheckButton
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnReceptorRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnOrden As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRemision As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnReceptorName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnError As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMessage As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ErrorRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
