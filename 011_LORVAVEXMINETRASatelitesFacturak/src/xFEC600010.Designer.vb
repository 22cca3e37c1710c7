<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC600010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC600010))
        Dim SuperToolTip128 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem128 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem128 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem256 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem129 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip129 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem130 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip130 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem131 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem132 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem258 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem132 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.srcInformeInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.RibbonPageOptions = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnVistaPrevia = New DevExpress.XtraBars.BarButtonItem()
        Me.RetryCancelBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExportarExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.BuscarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaTimbradoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNombre = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFechaCancel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCurrency = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCash = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsCancelledSATGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancelledOnSATGridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnVistaPrevia, Me.RetryCancelBarLargeButtonItem, Me.bbtnExportarExcel, Me.PreviewBarButtonItem, Me.BuscarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageOptions})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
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
        Me.LargeImage.Images.SetKeyName(7, "Excel.png")
        Me.LargeImage.Images.SetKeyName(8, "Printer.png")
        Me.LargeImage.Images.SetKeyName(9, "Search.png")
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        '
        'srcInformeInfoBindingSource
        '
        Me.srcInformeInfoBindingSource.DataSource = GetType(CLS_InformeInfo)
        '
        'RibbonPageOptions
        '
        Me.RibbonPageOptions.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupPrincipal, Me.RibbonPageGroup1})
        Me.RibbonPageOptions.Name = "RibbonPageOptions"
        Me.RibbonPageOptions.Text = "Opciones"
        '
        'RibbonPageGroupPrincipal
        '
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.bbtnVistaPrevia)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.RetryCancelBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'bbtnVistaPrevia
        '
        Me.bbtnVistaPrevia.Caption = "Visualizar"
        Me.bbtnVistaPrevia.Id = 7
        Me.bbtnVistaPrevia.LargeImageIndex = 0
        Me.bbtnVistaPrevia.Name = "bbtnVistaPrevia"
        ToolTipTitleItem128.Text = "Visualizar"
        ToolTipItem128.LeftIndent = 6
        ToolTipItem128.Text = "Visualiza en pantalla la factura seleccionada."
        ToolTipTitleItem129.LeftIndent = 6
        ToolTipTitleItem129.Text = "Rallenia"
        SuperToolTip128.Items.Add(ToolTipTitleItem128)
        SuperToolTip128.Items.Add(ToolTipItem128)
        SuperToolTip128.Items.Add(ToolTipSeparatorItem256)
        SuperToolTip128.Items.Add(ToolTipTitleItem129)
        Me.bbtnVistaPrevia.SuperTip = SuperToolTip128
        '
        'RetryCancelBarLargeButtonItem
        '
        Me.RetryCancelBarLargeButtonItem.Caption = "Reintentar Envío de Cancelación"
        Me.RetryCancelBarLargeButtonItem.Id = 8
        Me.RetryCancelBarLargeButtonItem.LargeImageIndex = 1
        Me.RetryCancelBarLargeButtonItem.Name = "RetryCancelBarLargeButtonItem"
        ToolTipTitleItem13.Text = "Copiar Prefactura"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Copia el documento seleccionado a uno nuevo, el cual estará en la opción de factu" & _
    "ras pendientes por emitir con los mismos datos que la original."
        ToolTipTitleItem130.LeftIndent = 6
        ToolTipTitleItem130.Text = "Rallenia"
        SuperToolTip129.Items.Add(ToolTipTitleItem13)
        SuperToolTip129.Items.Add(ToolTipItem14)
        SuperToolTip129.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip129.Items.Add(ToolTipTitleItem130)
        Me.RetryCancelBarLargeButtonItem.SuperTip = SuperToolTip129
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbtnExportarExcel)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BuscarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 10
        Me.PreviewBarButtonItem.LargeImageIndex = 8
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar"
        Me.bbtnExportarExcel.Id = 9
        Me.bbtnExportarExcel.LargeImageIndex = 7
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        ToolTipTitleItem131.Text = "Exportar"
        ToolTipItem132.LeftIndent = 6
        ToolTipItem132.Text = "Manda a excel la vista actual."
        ToolTipTitleItem132.LeftIndent = 6
        ToolTipTitleItem132.Text = "Rallenia"
        SuperToolTip130.Items.Add(ToolTipTitleItem131)
        SuperToolTip130.Items.Add(ToolTipItem132)
        SuperToolTip130.Items.Add(ToolTipSeparatorItem258)
        SuperToolTip130.Items.Add(ToolTipTitleItem132)
        Me.bbtnExportarExcel.SuperTip = SuperToolTip130
        '
        'BuscarBarButtonItem
        '
        Me.BuscarBarButtonItem.Caption = "Buscar"
        Me.BuscarBarButtonItem.Id = 11
        Me.BuscarBarButtonItem.LargeImageIndex = 9
        Me.BuscarBarButtonItem.Name = "BuscarBarButtonItem"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(782, 417)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnNombre, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancel, Me.GridColumnFechaCancel, Me.GridColumnId, Me.GridColumnBookId, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnCurrency, Me.GridColumnCash, Me.IsCancelledSATGridColumn, Me.CancelledOnSATGridColumn2})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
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
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.AllowFocus = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 1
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
        Me.GridColumnFecha.Caption = "F. Facturación"
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.AllowFocus = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        '
        'FechaTimbradoGridColumn
        '
        Me.FechaTimbradoGridColumn.Caption = "F. Timbrado"
        Me.FechaTimbradoGridColumn.FieldName = "FechaTimbrado"
        Me.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn"
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaTimbradoGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaTimbradoGridColumn.Visible = True
        Me.FechaTimbradoGridColumn.VisibleIndex = 4
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "R.F.C."
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.AllowFocus = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 6
        '
        'GridColumnNombre
        '
        Me.GridColumnNombre.Caption = "Razón Social"
        Me.GridColumnNombre.FieldName = "ReceptorName"
        Me.GridColumnNombre.Name = "GridColumnNombre"
        Me.GridColumnNombre.OptionsColumn.AllowEdit = False
        Me.GridColumnNombre.OptionsColumn.AllowFocus = False
        Me.GridColumnNombre.OptionsColumn.ReadOnly = True
        Me.GridColumnNombre.Visible = True
        Me.GridColumnNombre.VisibleIndex = 7
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "SubTotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.AllowFocus = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 8
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "I.V.A."
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.AllowFocus = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 9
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
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 10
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
        Me.GridColumnCancel.VisibleIndex = 11
        '
        'GridColumnFechaCancel
        '
        Me.GridColumnFechaCancel.Caption = "F. Cancelación"
        Me.GridColumnFechaCancel.FieldName = "CancelledOn"
        Me.GridColumnFechaCancel.Name = "GridColumnFechaCancel"
        Me.GridColumnFechaCancel.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaCancel.OptionsColumn.AllowFocus = False
        Me.GridColumnFechaCancel.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaCancel.Visible = True
        Me.GridColumnFechaCancel.VisibleIndex = 5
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
        'GridColumnBookId
        '
        Me.GridColumnBookId.Caption = "Book Id"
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
        Me.GridColumnNoControl.OptionsColumn.AllowFocus = False
        Me.GridColumnNoControl.OptionsColumn.ReadOnly = True
        '
        'GridColumnCurrency
        '
        Me.GridColumnCurrency.Caption = "Moneda"
        Me.GridColumnCurrency.FieldName = "Moneda"
        Me.GridColumnCurrency.Name = "GridColumnCurrency"
        '
        'GridColumnCash
        '
        Me.GridColumnCash.Caption = "Tipo de Cambio"
        Me.GridColumnCash.FieldName = "Paridad"
        Me.GridColumnCash.GroupFormat.FormatString = "{0:c2}"
        Me.GridColumnCash.GroupFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnCash.Name = "GridColumnCash"
        '
        'IsCancelledSATGridColumn
        '
        Me.IsCancelledSATGridColumn.Caption = "Cancela SAT"
        Me.IsCancelledSATGridColumn.FieldName = "IsCancelledSAT"
        Me.IsCancelledSATGridColumn.Name = "IsCancelledSATGridColumn"
        Me.IsCancelledSATGridColumn.OptionsColumn.AllowEdit = False
        Me.IsCancelledSATGridColumn.OptionsColumn.AllowFocus = False
        Me.IsCancelledSATGridColumn.OptionsColumn.ReadOnly = True
        Me.IsCancelledSATGridColumn.Visible = True
        Me.IsCancelledSATGridColumn.VisibleIndex = 12
        '
        'CancelledOnSATGridColumn2
        '
        Me.CancelledOnSATGridColumn2.Caption = "Fha.Cancela SAT"
        Me.CancelledOnSATGridColumn2.FieldName = "CancelledOnSAT"
        Me.CancelledOnSATGridColumn2.Name = "CancelledOnSATGridColumn2"
        Me.CancelledOnSATGridColumn2.OptionsColumn.AllowEdit = False
        Me.CancelledOnSATGridColumn2.OptionsColumn.AllowFocus = False
        Me.CancelledOnSATGridColumn2.OptionsColumn.ReadOnly = True
        Me.CancelledOnSATGridColumn2.Visible = True
        Me.CancelledOnSATGridColumn2.VisibleIndex = 13
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(316, 124)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 7
        Me.XtraProgressControl1.Value = 0
        '
        'xFEC600010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC600010"
        Me.ShowInTaskbar = True
        Me.Text = "CFDIs Cancelados Pdtes. Envio SAT"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents srcInformeInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents bbtnVistaPrevia As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RetryCancelBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnExportarExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageOptions As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupPrincipal As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaTimbradoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNombre As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFechaCancel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNoControl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents GridColumnCurrency As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCash As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BuscarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents IsCancelledSATGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelledOnSATGridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
End Class
