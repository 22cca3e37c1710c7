<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC550010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC550010))
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.srcInformeInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.RibbonPageOptions = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnVistaPrevia = New DevExpress.XtraBars.BarButtonItem()
        Me.CopyOperationBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PdtesCancelSATBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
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
        Me.GridColumnMotivoSAT = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MotivoCancelacionRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.GridColumnFolioSutitucion = New DevExpress.XtraGrid.Columns.GridColumn()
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
        CType(Me.MotivoCancelacionRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnVistaPrevia, Me.CopyOperationBarLargeButtonItem, Me.bbtnExportarExcel, Me.PreviewBarButtonItem, Me.BuscarBarButtonItem, Me.PdtesCancelSATBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageOptions})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Far
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(782, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 414)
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
        Me.LargeImage.Images.SetKeyName(10, "Document 2 Stop.png")
        Me.LargeImage.Images.SetKeyName(11, "Document 2 Error.png")
        Me.LargeImage.Images.SetKeyName(12, "Documents Error.png")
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
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.CopyOperationBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.PdtesCancelSATBarButtonItem)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'bbtnVistaPrevia
        '
        Me.bbtnVistaPrevia.Caption = "Visualizar Factura"
        Me.bbtnVistaPrevia.Id = 7
        Me.bbtnVistaPrevia.ImageOptions.LargeImageIndex = 0
        Me.bbtnVistaPrevia.Name = "bbtnVistaPrevia"
        ToolTipTitleItem3.Text = "Visualizar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Visualiza en pantalla la factura seleccionada."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Ejemplosoft"
        SuperToolTip3.Items.Add(ToolTipTitleItem3)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        Me.bbtnVistaPrevia.SuperTip = SuperToolTip3
        '
        'CopyOperationBarLargeButtonItem
        '
        Me.CopyOperationBarLargeButtonItem.Caption = "Copiar Prefactura"
        Me.CopyOperationBarLargeButtonItem.Enabled = False
        Me.CopyOperationBarLargeButtonItem.Id = 8
        Me.CopyOperationBarLargeButtonItem.ImageOptions.LargeImageIndex = 4
        Me.CopyOperationBarLargeButtonItem.Name = "CopyOperationBarLargeButtonItem"
        ToolTipTitleItem5.Text = "Copiar Prefactura"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Copia el documento seleccionado a uno nuevo, el cual estará en la opción de factu" & _
    "ras pendientes por emitir con los mismos datos que la original."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Ejemplosoft"
        SuperToolTip4.Items.Add(ToolTipTitleItem5)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip4.Items.Add(ToolTipTitleItem6)
        Me.CopyOperationBarLargeButtonItem.SuperTip = SuperToolTip4
        Me.CopyOperationBarLargeButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'PdtesCancelSATBarButtonItem
        '
        Me.PdtesCancelSATBarButtonItem.Caption = "Ver CFDIs Cancelados Pdtes. envío SAT"
        Me.PdtesCancelSATBarButtonItem.Id = 12
        Me.PdtesCancelSATBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.PdtesCancelSATBarButtonItem.Name = "PdtesCancelSATBarButtonItem"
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
        Me.PreviewBarButtonItem.ImageOptions.LargeImageIndex = 8
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar"
        Me.bbtnExportarExcel.Id = 9
        Me.bbtnExportarExcel.ImageOptions.LargeImageIndex = 7
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        ToolTipTitleItem1.Text = "Exportar"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Manda a excel la vista actual."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Ejemplosoft"
        SuperToolTip5.Items.Add(ToolTipTitleItem1)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip5.Items.Add(ToolTipTitleItem2)
        Me.bbtnExportarExcel.SuperTip = SuperToolTip5
        '
        'BuscarBarButtonItem
        '
        Me.BuscarBarButtonItem.Caption = "Buscar"
        Me.BuscarBarButtonItem.Id = 11
        Me.BuscarBarButtonItem.ImageOptions.LargeImageIndex = 9
        Me.BuscarBarButtonItem.Name = "BuscarBarButtonItem"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.MotivoCancelacionRepositoryItemLookUpEdit})
        Me.GridControl1.Size = New System.Drawing.Size(782, 414)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnSerie, Me.GridColumnFolio, Me.UUIDGridColumn, Me.GridColumnFecha, Me.FechaTimbradoGridColumn, Me.GridColumnRfc, Me.GridColumnNombre, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancel, Me.GridColumnFechaCancel, Me.GridColumnId, Me.GridColumnBookId, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnCurrency, Me.GridColumnCash, Me.IsCancelledSATGridColumn, Me.CancelledOnSATGridColumn2, Me.GridColumnMotivoSAT, Me.GridColumnFolioSutitucion})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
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
        Me.GridColumnFolio.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 1
        Me.GridColumnFolio.Width = 54
        '
        'UUIDGridColumn
        '
        Me.UUIDGridColumn.Caption = "UUID"
        Me.UUIDGridColumn.FieldName = "UUID"
        Me.UUIDGridColumn.Name = "UUIDGridColumn"
        Me.UUIDGridColumn.OptionsColumn.AllowFocus = False
        Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.UUIDGridColumn.Visible = True
        Me.UUIDGridColumn.VisibleIndex = 2
        Me.UUIDGridColumn.Width = 54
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
        Me.GridColumnFecha.Width = 54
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
        Me.FechaTimbradoGridColumn.Width = 54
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
        Me.GridColumnRfc.Width = 65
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
        Me.GridColumnNombre.Width = 51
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
        Me.GridColumnSubtotal.Width = 51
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
        Me.GridColumnIva.Width = 51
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
        Me.GridColumnTotal.Width = 51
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
        Me.GridColumnCancel.Width = 51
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
        Me.GridColumnFechaCancel.Width = 54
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
        Me.IsCancelledSATGridColumn.Caption = "CanceladoSAT"
        Me.IsCancelledSATGridColumn.FieldName = "IsCancelledSAT"
        Me.IsCancelledSATGridColumn.Name = "IsCancelledSATGridColumn"
        Me.IsCancelledSATGridColumn.OptionsColumn.AllowEdit = False
        Me.IsCancelledSATGridColumn.OptionsColumn.AllowFocus = False
        Me.IsCancelledSATGridColumn.OptionsColumn.ReadOnly = True
        Me.IsCancelledSATGridColumn.Visible = True
        Me.IsCancelledSATGridColumn.VisibleIndex = 12
        Me.IsCancelledSATGridColumn.Width = 51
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
        Me.CancelledOnSATGridColumn2.Width = 69
        '
        'GridColumnMotivoSAT
        '
        Me.GridColumnMotivoSAT.Caption = "Motivo Cancelación SAT"
        Me.GridColumnMotivoSAT.ColumnEdit = Me.MotivoCancelacionRepositoryItemLookUpEdit
        Me.GridColumnMotivoSAT.FieldName = "MotivoSAT"
        Me.GridColumnMotivoSAT.Name = "GridColumnMotivoSAT"
        Me.GridColumnMotivoSAT.Visible = True
        Me.GridColumnMotivoSAT.VisibleIndex = 14
        '
        'MotivoCancelacionRepositoryItemLookUpEdit
        '
        Me.MotivoCancelacionRepositoryItemLookUpEdit.AutoHeight = False
        Me.MotivoCancelacionRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MotivoCancelacionRepositoryItemLookUpEdit.Name = "MotivoCancelacionRepositoryItemLookUpEdit"
        Me.MotivoCancelacionRepositoryItemLookUpEdit.NullText = " "
        '
        'GridColumnFolioSutitucion
        '
        Me.GridColumnFolioSutitucion.Caption = "Folio Sustitución"
        Me.GridColumnFolioSutitucion.FieldName = "FolioSustitucion"
        Me.GridColumnFolioSutitucion.Name = "GridColumnFolioSutitucion"
        Me.GridColumnFolioSutitucion.Visible = True
        Me.GridColumnFolioSutitucion.VisibleIndex = 15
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
        'xFEC550010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC550010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC550010"
        Me.Text = "Facturas Canceladas"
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
        CType(Me.MotivoCancelacionRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents srcInformeInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents bbtnVistaPrevia As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CopyOperationBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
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
    Friend WithEvents PdtesCancelSATBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents IsCancelledSATGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelledOnSATGridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMotivoSAT As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolioSutitucion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MotivoCancelacionRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
End Class
