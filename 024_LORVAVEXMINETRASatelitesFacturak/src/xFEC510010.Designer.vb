<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC510010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC510010))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.srcInformeInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaTimbradoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.bbtnPreview = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnEnviar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnDescartar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ViewXMLBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.AddendaBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemAyuda = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemSalir = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.sbpVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.barFiltro = New DevExpress.XtraBars.Bar()
        Me.bbtnAutoFiltro = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.bbtnExportar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 85)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(784, 45)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Visible = False
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Controls.Add(Me.XtraProgressControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 130)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(784, 373)
        Me.PanelControl2.TabIndex = 1
        '
        'GridControl1
        '
        Me.GridControl1.DataSource = Me.srcInformeInfoBindingSource
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.BarManager1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(780, 369)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'srcInformeInfoBindingSource
        '
        Me.srcInformeInfoBindingSource.DataSource = GetType(CLS_InformeInfo)
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnMail, Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnBookId, Me.GridColumnUsuario, Me.GridColumnNoControl})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Arrastre aqui la columna por la que desea agrupar"
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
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
        'GridColumnMail
        '
        Me.GridColumnMail.Caption = "Email"
        Me.GridColumnMail.FieldName = "Email"
        Me.GridColumnMail.Name = "GridColumnMail"
        Me.GridColumnMail.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Email", "{0}")})
        Me.GridColumnMail.Visible = True
        Me.GridColumnMail.VisibleIndex = 0
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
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
        Me.UUIDGridColumn.VisibleIndex = 3
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 4
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "Fecha Timbrado"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G"
        Me.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 5
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 6
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 7
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 8
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 9
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 10
        '
        'GridColumnBookId
        '
        Me.GridColumnBookId.Caption = "BookId"
        Me.GridColumnBookId.FieldName = "BookId"
        Me.GridColumnBookId.Name = "GridColumnBookId"
        Me.GridColumnBookId.OptionsColumn.AllowEdit = False
        Me.GridColumnBookId.OptionsColumn.ReadOnly = True
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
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
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3, Me.barFiltro})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.SmallImage
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnPreview, Me.bbtnEnviar, Me.bbtnExportar, Me.bbtnDescartar, Me.BarStaticItem1, Me.sbpVersion, Me.ViewXMLBarLargeButtonItem, Me.AddendaBarLargeButtonItem, Me.bbtnAutoFiltro, Me.BarLargeButtonItemAyuda, Me.BarLargeButtonItemSalir})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 11
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnPreview), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnEnviar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnDescartar), New DevExpress.XtraBars.LinkPersistInfo(Me.ViewXMLBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.AddendaBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemAyuda, True), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemSalir)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'bbtnPreview
        '
        Me.bbtnPreview.Caption = "Vista Previa"
        Me.bbtnPreview.Id = 0
        Me.bbtnPreview.LargeImageIndex = 0
        Me.bbtnPreview.Name = "bbtnPreview"
        ToolTipTitleItem1.Text = "Vista Previa:"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Permite visualizar el formato impreso del" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comprobante seleccionado."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.bbtnPreview.SuperTip = SuperToolTip1
        '
        'bbtnEnviar
        '
        Me.bbtnEnviar.Caption = "Enviar"
        Me.bbtnEnviar.Id = 1
        Me.bbtnEnviar.LargeImageIndex = 1
        Me.bbtnEnviar.Name = "bbtnEnviar"
        ToolTipTitleItem2.Text = "Enviar:"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Realiza el envio de correo electronico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de los Comprobantes seleccionados."
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem2)
        Me.bbtnEnviar.SuperTip = SuperToolTip2
        '
        'bbtnDescartar
        '
        Me.bbtnDescartar.Caption = "Descartar"
        Me.bbtnDescartar.Id = 3
        Me.bbtnDescartar.LargeImageIndex = 3
        Me.bbtnDescartar.Name = "bbtnDescartar"
        ToolTipTitleItem3.Text = "Descartar:"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Descarta el envio de los Comprobantes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "seleccionados."
        SuperToolTip3.Items.Add(ToolTipTitleItem3)
        SuperToolTip3.Items.Add(ToolTipItem3)
        Me.bbtnDescartar.SuperTip = SuperToolTip3
        '
        'ViewXMLBarLargeButtonItem
        '
        Me.ViewXMLBarLargeButtonItem.Caption = "Visor XML"
        Me.ViewXMLBarLargeButtonItem.Id = 6
        Me.ViewXMLBarLargeButtonItem.LargeImageIndex = 4
        Me.ViewXMLBarLargeButtonItem.Name = "ViewXMLBarLargeButtonItem"
        '
        'AddendaBarLargeButtonItem
        '
        Me.AddendaBarLargeButtonItem.Caption = "Addenda"
        Me.AddendaBarLargeButtonItem.Id = 7
        Me.AddendaBarLargeButtonItem.LargeImageIndex = 5
        Me.AddendaBarLargeButtonItem.Name = "AddendaBarLargeButtonItem"
        '
        'BarLargeButtonItemAyuda
        '
        Me.BarLargeButtonItemAyuda.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemAyuda.Caption = "Ayuda"
        Me.BarLargeButtonItemAyuda.Id = 9
        Me.BarLargeButtonItemAyuda.LargeImageIndex = 7
        Me.BarLargeButtonItemAyuda.Name = "BarLargeButtonItemAyuda"
        Me.BarLargeButtonItemAyuda.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'BarLargeButtonItemSalir
        '
        Me.BarLargeButtonItemSalir.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemSalir.Caption = "Salir"
        Me.BarLargeButtonItemSalir.Id = 10
        Me.BarLargeButtonItemSalir.LargeImageIndex = 8
        Me.BarLargeButtonItemSalir.Name = "BarLargeButtonItemSalir"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.sbpVersion)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "xFEC510010"
        Me.BarStaticItem1.Id = 4
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'sbpVersion
        '
        Me.sbpVersion.Caption = "v2.0.0"
        Me.sbpVersion.Id = 5
        Me.sbpVersion.Name = "sbpVersion"
        Me.sbpVersion.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barFiltro
        '
        Me.barFiltro.BarName = "Filters"
        Me.barFiltro.DockCol = 0
        Me.barFiltro.DockRow = 1
        Me.barFiltro.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barFiltro.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnAutoFiltro)})
        Me.barFiltro.OptionsBar.AllowQuickCustomization = False
        Me.barFiltro.OptionsBar.AllowRename = True
        Me.barFiltro.OptionsBar.UseWholeRow = True
        Me.barFiltro.Text = "Filtro"
        '
        'bbtnAutoFiltro
        '
        Me.bbtnAutoFiltro.Caption = "Filtro"
        Me.bbtnAutoFiltro.Id = 8
        Me.bbtnAutoFiltro.ImageIndex = 1
        Me.bbtnAutoFiltro.Name = "bbtnAutoFiltro"
        ToolTipTitleItem4.Text = "Filtro"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Activa/Desactiva el auto-filtrado"
        SuperToolTip4.Items.Add(ToolTipTitleItem4)
        SuperToolTip4.Items.Add(ToolTipItem4)
        Me.bbtnAutoFiltro.SuperTip = SuperToolTip4
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(784, 85)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 503)
        Me.barDockControlBottom.Size = New System.Drawing.Size(784, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 85)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 418)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(784, 85)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 418)
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        Me.SmallImage.Images.SetKeyName(1, "FilterStart_16x16.png")
        '
        'bbtnExportar
        '
        Me.bbtnExportar.Caption = "Exportar Excel"
        Me.bbtnExportar.Id = 2
        Me.bbtnExportar.LargeImageIndex = 2
        Me.bbtnExportar.Name = "bbtnExportar"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Send Email_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "Email Read_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "XML Data 1.png")
        Me.LargeImage.Images.SetKeyName(5, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(6, "Table View.png")
        Me.LargeImage.Images.SetKeyName(7, "Help.png")
        Me.LargeImage.Images.SetKeyName(8, "exit_32_hot.png")
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(317, 127)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 1
        Me.XtraProgressControl1.Value = 0
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC510010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 532)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC510010"
        Me.Text = "Pendientes por Enviar"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents bbtnPreview As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnEnviar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnExportar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents srcInformeInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents GridColumnBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents bbtnDescartar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents sbpVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ViewXMLBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents AddendaBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents GridColumnNoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaTimbradoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents barFiltro As DevExpress.XtraBars.Bar
    Friend WithEvents bbtnAutoFiltro As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents BarLargeButtonItemAyuda As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItemSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
