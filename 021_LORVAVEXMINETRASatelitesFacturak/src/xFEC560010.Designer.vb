<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC560010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC560010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection()
        Me.SmallImage = New DevExpress.Utils.ImageCollection()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel()
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnGenerarArchivo = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExportarExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.bbtnConsultar = New DevExpress.XtraEditors.SimpleButton()
        Me.becmbMes = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MonthLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.benumAnio = New DevExpress.XtraEditors.SpinEdit()
        Me.YearLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoAprobacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnOperationType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BarStaticItem1111 = New DevExpress.XtraBars.BarStaticItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.becmbMes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.benumAnio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnGenerarArchivo, Me.bbtnExportarExcel, Me.PreviewBarButtonItem, Me.SearchBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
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
        Me.LargeImage.Images.SetKeyName(7, "Excel.png")
        Me.LargeImage.Images.SetKeyName(8, "Printer.png")
        Me.LargeImage.Images.SetKeyName(9, "Search.png")
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        '
        'PrincipalRibbonPage
        '
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup, Me.RibbonPageGroup1})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.bbtnGenerarArchivo)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciones"
        '
        'bbtnGenerarArchivo
        '
        Me.bbtnGenerarArchivo.Caption = "Generar Archivo"
        Me.bbtnGenerarArchivo.Id = 7
        Me.bbtnGenerarArchivo.LargeImageIndex = 4
        Me.bbtnGenerarArchivo.Name = "bbtnGenerarArchivo"
        ToolTipTitleItem7.Text = "Generar Reporte Mensual"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Opción para generar el formato para el reporte mensual del SAT. No aplica para CF" & _
    "Di."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Soluciones Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem7)
        SuperToolTip1.Items.Add(ToolTipItem7)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip1.Items.Add(ToolTipTitleItem8)
        Me.bbtnGenerarArchivo.SuperTip = SuperToolTip1
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar a Excel"
        Me.bbtnExportarExcel.Id = 8
        Me.bbtnExportarExcel.LargeImageIndex = 7
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        ToolTipTitleItem9.Text = "Exportar a excel"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Manda a excel la pantalla actual."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Soluciones Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem9)
        SuperToolTip2.Items.Add(ToolTipItem8)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip2.Items.Add(ToolTipTitleItem10)
        Me.bbtnExportarExcel.SuperTip = SuperToolTip2
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.bbtnConsultar)
        Me.PanelControl1.Controls.Add(Me.becmbMes)
        Me.PanelControl1.Controls.Add(Me.MonthLabelControl)
        Me.PanelControl1.Controls.Add(Me.benumAnio)
        Me.PanelControl1.Controls.Add(Me.YearLabelControl)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(782, 42)
        Me.PanelControl1.TabIndex = 0
        '
        'bbtnConsultar
        '
        Me.bbtnConsultar.Location = New System.Drawing.Point(267, 6)
        Me.bbtnConsultar.Name = "bbtnConsultar"
        Me.bbtnConsultar.Size = New System.Drawing.Size(75, 23)
        Me.bbtnConsultar.TabIndex = 4
        Me.bbtnConsultar.Text = "Consultar"
        '
        'becmbMes
        '
        Me.becmbMes.Location = New System.Drawing.Point(161, 9)
        Me.becmbMes.MenuManager = Me.RibbonControl
        Me.becmbMes.Name = "becmbMes"
        Me.becmbMes.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.becmbMes.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.becmbMes.Size = New System.Drawing.Size(100, 20)
        Me.becmbMes.TabIndex = 3
        '
        'MonthLabelControl
        '
        Me.MonthLabelControl.Location = New System.Drawing.Point(136, 12)
        Me.MonthLabelControl.Name = "MonthLabelControl"
        Me.MonthLabelControl.Size = New System.Drawing.Size(19, 13)
        Me.MonthLabelControl.TabIndex = 2
        Me.MonthLabelControl.Text = "Mes"
        '
        'benumAnio
        '
        Me.benumAnio.EditValue = New Decimal(New Integer() {2008, 0, 0, 0})
        Me.benumAnio.Location = New System.Drawing.Point(30, 9)
        Me.benumAnio.MenuManager = Me.RibbonControl
        Me.benumAnio.Name = "benumAnio"
        Me.benumAnio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.benumAnio.Properties.DisplayFormat.FormatString = "####"
        Me.benumAnio.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.benumAnio.Properties.EditFormat.FormatString = "####"
        Me.benumAnio.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.benumAnio.Properties.Mask.EditMask = "####"
        Me.benumAnio.Properties.MaxLength = 4
        Me.benumAnio.Properties.MaxValue = New Decimal(New Integer() {2050, 0, 0, 0})
        Me.benumAnio.Properties.MinValue = New Decimal(New Integer() {2008, 0, 0, 0})
        Me.benumAnio.Size = New System.Drawing.Size(100, 20)
        Me.benumAnio.TabIndex = 1
        '
        'YearLabelControl
        '
        Me.YearLabelControl.Location = New System.Drawing.Point(5, 16)
        Me.YearLabelControl.Name = "YearLabelControl"
        Me.YearLabelControl.Size = New System.Drawing.Size(19, 13)
        Me.YearLabelControl.TabIndex = 0
        Me.YearLabelControl.Text = "Año"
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
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnRfc, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnNoAprobacion, Me.GridColumnFecha, Me.GridColumnSubTotal, Me.GridColumnIVA, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnOperationType})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "R.F.C."
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 1
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 2
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "FolioNumber", "{0}")})
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 3
        '
        'GridColumnNoAprobacion
        '
        Me.GridColumnNoAprobacion.Caption = "No. Aprobación"
        Me.GridColumnNoAprobacion.FieldName = "FolioApprovalNumber"
        Me.GridColumnNoAprobacion.Name = "GridColumnNoAprobacion"
        Me.GridColumnNoAprobacion.Visible = True
        Me.GridColumnNoAprobacion.VisibleIndex = 4
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturación"
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 5
        '
        'GridColumnSubTotal
        '
        Me.GridColumnSubTotal.Caption = "SubTotal"
        Me.GridColumnSubTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubTotal.FieldName = "SubTotal"
        Me.GridColumnSubTotal.Name = "GridColumnSubTotal"
        Me.GridColumnSubTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubTotal.Visible = True
        Me.GridColumnSubTotal.VisibleIndex = 6
        '
        'GridColumnIVA
        '
        Me.GridColumnIVA.Caption = "IVA"
        Me.GridColumnIVA.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIVA.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIVA.FieldName = "IVA"
        Me.GridColumnIVA.Name = "GridColumnIVA"
        Me.GridColumnIVA.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIVA.Visible = True
        Me.GridColumnIVA.VisibleIndex = 7
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 8
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 9
        '
        'GridColumnOperationType
        '
        Me.GridColumnOperationType.Caption = "Tipo de Operación"
        Me.GridColumnOperationType.FieldName = "OperationType"
        Me.GridColumnOperationType.Name = "GridColumnOperationType"
        Me.GridColumnOperationType.Visible = True
        Me.GridColumnOperationType.VisibleIndex = 10
        '
        'BarStaticItem1111
        '
        Me.BarStaticItem1111.Caption = "Año:"
        Me.BarStaticItem1111.Id = 5
        Me.BarStaticItem1111.Name = "BarStaticItem1111"
        Me.BarStaticItem1111.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbtnExportarExcel)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 9
        Me.PreviewBarButtonItem.LargeImageIndex = 8
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 10
        Me.SearchBarButtonItem.LargeImageIndex = 9
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'xFEC560010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC560010"
        Me.ShowInTaskbar = True
        Me.Text = "Reporte mensual del SAT"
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
        CType(Me.becmbMes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.benumAnio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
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
    Friend WithEvents benumAnio As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents becmbMes As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents MonthLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents bbtnConsultar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNoAprobacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIVA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnOperationType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
