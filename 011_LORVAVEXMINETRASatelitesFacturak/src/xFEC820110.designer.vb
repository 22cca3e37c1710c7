<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC820110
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC820110))
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnGenerarArchivo = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExportarExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.dtpFechaFinal = New DevExpress.XtraEditors.DateEdit()
        Me.dtpFechaInicio = New DevExpress.XtraEditors.DateEdit()
        Me.bbtnConsultar = New DevExpress.XtraEditors.SimpleButton()
        Me.MonthLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.YearLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnRfcEmisor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocialEmisor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnDescuento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIVAtrasladado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIVAretenido = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnISRretenido = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfcReceptor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocialReceptor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BarStaticItem1111 = New DevExpress.XtraBars.BarStaticItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.dtpFechaFinal.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpFechaFinal.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpFechaInicio.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpFechaInicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnGenerarArchivo, Me.bbtnExportarExcel})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 9
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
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
        Me.LargeImage.Images.SetKeyName(4, "Drive USB Connected_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Help.png")
        Me.LargeImage.Images.SetKeyName(6, "exit_32_hot.png")
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        '
        'PrincipalRibbonPage
        '
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.bbtnGenerarArchivo)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.bbtnExportarExcel)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciones"
        '
        'bbtnGenerarArchivo
        '
        Me.bbtnGenerarArchivo.Caption = "Generar Archivo"
        Me.bbtnGenerarArchivo.Id = 7
        Me.bbtnGenerarArchivo.LargeImageIndex = 4
        Me.bbtnGenerarArchivo.Name = "bbtnGenerarArchivo"
        ToolTipTitleItem3.Text = "Generar Reporte Mensual"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Opción para generar el formato para el reporte mensual del SAT. No aplica para C" & _
    "FDi."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem3)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.bbtnGenerarArchivo.SuperTip = SuperToolTip2
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar"
        Me.bbtnExportarExcel.Id = 8
        Me.bbtnExportarExcel.LargeImageIndex = 3
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        ToolTipTitleItem5.Text = "Exportar a excel"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Manda a excel la pantalla actual."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem4)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.bbtnExportarExcel.SuperTip = SuperToolTip3
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.dtpFechaFinal)
        Me.PanelControl1.Controls.Add(Me.dtpFechaInicio)
        Me.PanelControl1.Controls.Add(Me.bbtnConsultar)
        Me.PanelControl1.Controls.Add(Me.MonthLabelControl)
        Me.PanelControl1.Controls.Add(Me.YearLabelControl)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(782, 42)
        Me.PanelControl1.TabIndex = 0
        '
        'dtpFechaFinal
        '
        Me.dtpFechaFinal.EditValue = Nothing
        Me.dtpFechaFinal.Location = New System.Drawing.Point(242, 9)
        Me.dtpFechaFinal.MenuManager = Me.RibbonControl
        Me.dtpFechaFinal.Name = "dtpFechaFinal"
        Me.dtpFechaFinal.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpFechaFinal.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtpFechaFinal.Size = New System.Drawing.Size(100, 20)
        Me.dtpFechaFinal.TabIndex = 6
        '
        'dtpFechaInicio
        '
        Me.dtpFechaInicio.EditValue = Nothing
        Me.dtpFechaInicio.Location = New System.Drawing.Point(72, 9)
        Me.dtpFechaInicio.MenuManager = Me.RibbonControl
        Me.dtpFechaInicio.Name = "dtpFechaInicio"
        Me.dtpFechaInicio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpFechaInicio.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtpFechaInicio.Size = New System.Drawing.Size(100, 20)
        Me.dtpFechaInicio.TabIndex = 5
        '
        'bbtnConsultar
        '
        Me.bbtnConsultar.Location = New System.Drawing.Point(348, 8)
        Me.bbtnConsultar.Name = "bbtnConsultar"
        Me.bbtnConsultar.Size = New System.Drawing.Size(75, 23)
        Me.bbtnConsultar.TabIndex = 4
        Me.bbtnConsultar.Text = "Consultar"
        '
        'MonthLabelControl
        '
        Me.MonthLabelControl.Location = New System.Drawing.Point(178, 12)
        Me.MonthLabelControl.Name = "MonthLabelControl"
        Me.MonthLabelControl.Size = New System.Drawing.Size(58, 13)
        Me.MonthLabelControl.TabIndex = 2
        Me.MonthLabelControl.Text = "Fecha Final:"
        '
        'YearLabelControl
        '
        Me.YearLabelControl.Location = New System.Drawing.Point(5, 12)
        Me.YearLabelControl.Name = "YearLabelControl"
        Me.YearLabelControl.Size = New System.Drawing.Size(61, 13)
        Me.YearLabelControl.TabIndex = 0
        Me.YearLabelControl.Text = "Fecha Inicio:"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 42)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(782, 375)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnRfcEmisor, Me.GridColumnRazonSocialEmisor, Me.GridColumnUUID, Me.GridColumnFecha, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnSubtotal, Me.GridColumnDescuento, Me.GridColumnIVAtrasladado, Me.GridColumnIVAretenido, Me.GridColumnISRretenido, Me.GridColumnTotal, Me.GridColumnRfcReceptor, Me.GridColumnRazonSocialReceptor})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnRfcEmisor
        '
        Me.GridColumnRfcEmisor.Caption = "RFC [Emisor]"
        Me.GridColumnRfcEmisor.FieldName = "EmisorRFC"
        Me.GridColumnRfcEmisor.Name = "GridColumnRfcEmisor"
        Me.GridColumnRfcEmisor.OptionsColumn.AllowEdit = False
        Me.GridColumnRfcEmisor.OptionsColumn.ReadOnly = True
        Me.GridColumnRfcEmisor.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "EmisorRFC", "{0}")})
        Me.GridColumnRfcEmisor.Visible = True
        Me.GridColumnRfcEmisor.VisibleIndex = 0
        '
        'GridColumnRazonSocialEmisor
        '
        Me.GridColumnRazonSocialEmisor.Caption = "Razón Social [Emisor]"
        Me.GridColumnRazonSocialEmisor.FieldName = "EmisorName"
        Me.GridColumnRazonSocialEmisor.Name = "GridColumnRazonSocialEmisor"
        Me.GridColumnRazonSocialEmisor.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocialEmisor.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocialEmisor.Visible = True
        Me.GridColumnRazonSocialEmisor.VisibleIndex = 1
        '
        'GridColumnUUID
        '
        Me.GridColumnUUID.Caption = "UUID"
        Me.GridColumnUUID.FieldName = "UUID"
        Me.GridColumnUUID.Name = "GridColumnUUID"
        Me.GridColumnUUID.OptionsColumn.AllowEdit = False
        Me.GridColumnUUID.OptionsColumn.ReadOnly = True
        Me.GridColumnUUID.Visible = True
        Me.GridColumnUUID.VisibleIndex = 2
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "Fecha"
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 4
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 5
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "c2"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 6
        '
        'GridColumnDescuento
        '
        Me.GridColumnDescuento.Caption = "Descuento"
        Me.GridColumnDescuento.DisplayFormat.FormatString = "c2"
        Me.GridColumnDescuento.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnDescuento.FieldName = "Descuento"
        Me.GridColumnDescuento.Name = "GridColumnDescuento"
        Me.GridColumnDescuento.OptionsColumn.AllowEdit = False
        Me.GridColumnDescuento.OptionsColumn.ReadOnly = True
        Me.GridColumnDescuento.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descuento", "{0:c2}")})
        Me.GridColumnDescuento.Visible = True
        Me.GridColumnDescuento.VisibleIndex = 7
        '
        'GridColumnIVAtrasladado
        '
        Me.GridColumnIVAtrasladado.Caption = "IVA [Trasladado]"
        Me.GridColumnIVAtrasladado.DisplayFormat.FormatString = "c2"
        Me.GridColumnIVAtrasladado.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIVAtrasladado.FieldName = "IVA"
        Me.GridColumnIVAtrasladado.Name = "GridColumnIVAtrasladado"
        Me.GridColumnIVAtrasladado.OptionsColumn.AllowEdit = False
        Me.GridColumnIVAtrasladado.OptionsColumn.ReadOnly = True
        Me.GridColumnIVAtrasladado.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIVAtrasladado.Visible = True
        Me.GridColumnIVAtrasladado.VisibleIndex = 8
        '
        'GridColumnIVAretenido
        '
        Me.GridColumnIVAretenido.Caption = "IVA [Retenido]"
        Me.GridColumnIVAretenido.DisplayFormat.FormatString = "c2"
        Me.GridColumnIVAretenido.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIVAretenido.FieldName = "IvaRetenido"
        Me.GridColumnIVAretenido.Name = "GridColumnIVAretenido"
        Me.GridColumnIVAretenido.OptionsColumn.AllowEdit = False
        Me.GridColumnIVAretenido.OptionsColumn.ReadOnly = True
        Me.GridColumnIVAretenido.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IvaRetenido", "{0:c2}")})
        Me.GridColumnIVAretenido.Visible = True
        Me.GridColumnIVAretenido.VisibleIndex = 9
        '
        'GridColumnISRretenido
        '
        Me.GridColumnISRretenido.Caption = "ISR [Retenido]"
        Me.GridColumnISRretenido.DisplayFormat.FormatString = "c2"
        Me.GridColumnISRretenido.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnISRretenido.FieldName = "IsrRetenido"
        Me.GridColumnISRretenido.Name = "GridColumnISRretenido"
        Me.GridColumnISRretenido.OptionsColumn.AllowEdit = False
        Me.GridColumnISRretenido.OptionsColumn.ReadOnly = True
        Me.GridColumnISRretenido.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsrRetenido", "{0:c2}")})
        Me.GridColumnISRretenido.Visible = True
        Me.GridColumnISRretenido.VisibleIndex = 10
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "c2"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 11
        '
        'GridColumnRfcReceptor
        '
        Me.GridColumnRfcReceptor.Caption = "RFC [Receptor]"
        Me.GridColumnRfcReceptor.FieldName = "ReceptorRFC"
        Me.GridColumnRfcReceptor.Name = "GridColumnRfcReceptor"
        Me.GridColumnRfcReceptor.OptionsColumn.AllowEdit = False
        Me.GridColumnRfcReceptor.OptionsColumn.ReadOnly = True
        Me.GridColumnRfcReceptor.Visible = True
        Me.GridColumnRfcReceptor.VisibleIndex = 12
        '
        'GridColumnRazonSocialReceptor
        '
        Me.GridColumnRazonSocialReceptor.Caption = "Razón Social [Receptor]"
        Me.GridColumnRazonSocialReceptor.FieldName = "ReceptorName"
        Me.GridColumnRazonSocialReceptor.Name = "GridColumnRazonSocialReceptor"
        Me.GridColumnRazonSocialReceptor.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocialReceptor.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocialReceptor.Visible = True
        Me.GridColumnRazonSocialReceptor.VisibleIndex = 13
        '
        'BarStaticItem1111
        '
        Me.BarStaticItem1111.Caption = "Año:"
        Me.BarStaticItem1111.Id = 5
        Me.BarStaticItem1111.Name = "BarStaticItem1111"
        Me.BarStaticItem1111.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'xFEC820110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC820110"
        Me.Text = "Conector Valida.NET-[ALBEDOR]"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.dtpFechaFinal.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpFechaFinal.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpFechaInicio.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpFechaInicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents bbtnGenerarArchivo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnExportarExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents YearLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarStaticItem1111 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents MonthLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents bbtnConsultar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents dtpFechaFinal As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dtpFechaInicio As DevExpress.XtraEditors.DateEdit
    Friend WithEvents GridColumnRfcEmisor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocialEmisor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnDescuento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIVAtrasladado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIVAretenido As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnISRretenido As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfcReceptor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocialReceptor As DevExpress.XtraGrid.Columns.GridColumn
End Class
