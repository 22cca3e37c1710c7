<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEP110010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP110010))
        Me.RibbonPageGeneral = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.Send2CustomerBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportExcelBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEmail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsSentGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.SearchBarButtonItem = New DevExpress.XtraEditors.SimpleButton()
        Me.MonthRepositoryItemComboBox = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControlMonth = New DevExpress.XtraEditors.LabelControl()
        Me.YearRepositoryItemSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControlYear = New DevExpress.XtraEditors.LabelControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.MonthRepositoryItemComboBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.Send2CustomerBarLargeButtonItem, Me.ExportExcelBarLargeButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 9
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageGeneral})
        Me.RibbonControl.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl.Size = New System.Drawing.Size(782, 144)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 180)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 368)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'RibbonPageGeneral
        '
        Me.RibbonPageGeneral.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupPrincipal})
        Me.RibbonPageGeneral.Name = "RibbonPageGeneral"
        Me.RibbonPageGeneral.Text = "General"
        '
        'RibbonPageGroupPrincipal
        '
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.Send2CustomerBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.ExportExcelBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'Send2CustomerBarLargeButtonItem
        '
        Me.Send2CustomerBarLargeButtonItem.Caption = "Enviar a cliente"
        Me.Send2CustomerBarLargeButtonItem.Id = 7
        Me.Send2CustomerBarLargeButtonItem.LargeImageIndex = 14
        Me.Send2CustomerBarLargeButtonItem.Name = "Send2CustomerBarLargeButtonItem"
        '
        'ExportExcelBarLargeButtonItem
        '
        Me.ExportExcelBarLargeButtonItem.Caption = "Exportar"
        Me.ExportExcelBarLargeButtonItem.Id = 8
        Me.ExportExcelBarLargeButtonItem.LargeImageIndex = 6
        Me.ExportExcelBarLargeButtonItem.Name = "ExportExcelBarLargeButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(782, 368)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnFecha, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubTotal, Me.GridColumnIVA, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnUsuario, Me.IsSentGridColumn})
        Me.GridView1.GridControl = Me.GridControl1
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
        'GridColumnEmail
        '
        Me.GridColumnEmail.Caption = "Email"
        Me.GridColumnEmail.FieldName = "Email"
        Me.GridColumnEmail.Name = "GridColumnEmail"
        Me.GridColumnEmail.OptionsColumn.AllowEdit = False
        Me.GridColumnEmail.OptionsColumn.AllowFocus = False
        Me.GridColumnEmail.OptionsColumn.ReadOnly = True
        Me.GridColumnEmail.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Email", "{0}")})
        Me.GridColumnEmail.Visible = True
        Me.GridColumnEmail.VisibleIndex = 0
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
        Me.GridColumnSerie.VisibleIndex = 1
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
        Me.GridColumnFolio.VisibleIndex = 2
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturación"
        Me.GridColumnFecha.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.AllowFocus = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "R.F.C."
        Me.GridColumnRfc.FieldName = "Receptor RFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.AllowFocus = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 4
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razón Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.AllowFocus = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 5
        '
        'GridColumnSubTotal
        '
        Me.GridColumnSubTotal.Caption = "SubTotal"
        Me.GridColumnSubTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubTotal.FieldName = "SubTotal"
        Me.GridColumnSubTotal.Name = "GridColumnSubTotal"
        Me.GridColumnSubTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubTotal.OptionsColumn.AllowFocus = False
        Me.GridColumnSubTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubTotal", "{0:c2}")})
        Me.GridColumnSubTotal.Visible = True
        Me.GridColumnSubTotal.VisibleIndex = 6
        '
        'GridColumnIVA
        '
        Me.GridColumnIVA.Caption = "IVA"
        Me.GridColumnIVA.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIVA.FieldName = "IVA"
        Me.GridColumnIVA.Name = "GridColumnIVA"
        Me.GridColumnIVA.OptionsColumn.AllowEdit = False
        Me.GridColumnIVA.OptionsColumn.AllowFocus = False
        Me.GridColumnIVA.OptionsColumn.ReadOnly = True
        Me.GridColumnIVA.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", "{0:c2}")})
        Me.GridColumnIVA.Visible = True
        Me.GridColumnIVA.VisibleIndex = 7
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.AllowFocus = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 8
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.AllowFocus = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 9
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
        'IsSentGridColumn
        '
        Me.IsSentGridColumn.Caption = "Enviado"
        Me.IsSentGridColumn.FieldName = "isSent"
        Me.IsSentGridColumn.Name = "IsSentGridColumn"
        Me.IsSentGridColumn.OptionsColumn.AllowEdit = False
        Me.IsSentGridColumn.OptionsColumn.AllowFocus = False
        Me.IsSentGridColumn.OptionsColumn.ReadOnly = True
        Me.IsSentGridColumn.Visible = True
        Me.IsSentGridColumn.VisibleIndex = 10
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = "GridView2"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.SearchBarButtonItem)
        Me.PanelControl1.Controls.Add(Me.MonthRepositoryItemComboBox)
        Me.PanelControl1.Controls.Add(Me.LabelControlMonth)
        Me.PanelControl1.Controls.Add(Me.YearRepositoryItemSpinEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControlYear)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 144)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(782, 36)
        Me.PanelControl1.TabIndex = 1
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Location = New System.Drawing.Point(267, 6)
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        Me.SearchBarButtonItem.Size = New System.Drawing.Size(74, 23)
        Me.SearchBarButtonItem.TabIndex = 4
        Me.SearchBarButtonItem.Text = "Buscar"
        '
        'MonthRepositoryItemComboBox
        '
        Me.MonthRepositoryItemComboBox.Location = New System.Drawing.Point(161, 9)
        Me.MonthRepositoryItemComboBox.MenuManager = Me.RibbonControl
        Me.MonthRepositoryItemComboBox.Name = "MonthRepositoryItemComboBox"
        Me.MonthRepositoryItemComboBox.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthRepositoryItemComboBox.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthRepositoryItemComboBox.Size = New System.Drawing.Size(100, 20)
        Me.MonthRepositoryItemComboBox.TabIndex = 3
        '
        'LabelControlMonth
        '
        Me.LabelControlMonth.Location = New System.Drawing.Point(129, 12)
        Me.LabelControlMonth.Name = "LabelControlMonth"
        Me.LabelControlMonth.Size = New System.Drawing.Size(26, 13)
        Me.LabelControlMonth.TabIndex = 2
        Me.LabelControlMonth.Text = "Mes :"
        '
        'YearRepositoryItemSpinEdit
        '
        Me.YearRepositoryItemSpinEdit.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearRepositoryItemSpinEdit.Location = New System.Drawing.Point(44, 9)
        Me.YearRepositoryItemSpinEdit.MenuManager = Me.RibbonControl
        Me.YearRepositoryItemSpinEdit.Name = "YearRepositoryItemSpinEdit"
        Me.YearRepositoryItemSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearRepositoryItemSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearRepositoryItemSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.YearRepositoryItemSpinEdit.Properties.Mask.EditMask = "N00"
        Me.YearRepositoryItemSpinEdit.Properties.MaxLength = 4
        Me.YearRepositoryItemSpinEdit.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.YearRepositoryItemSpinEdit.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.YearRepositoryItemSpinEdit.Size = New System.Drawing.Size(79, 20)
        Me.YearRepositoryItemSpinEdit.TabIndex = 1
        '
        'LabelControlYear
        '
        Me.LabelControlYear.Location = New System.Drawing.Point(12, 12)
        Me.LabelControlYear.Name = "LabelControlYear"
        Me.LabelControlYear.Size = New System.Drawing.Size(26, 13)
        Me.LabelControlYear.TabIndex = 0
        Me.LabelControlYear.Text = "Año :"
        '
        'xFEP110010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Controls.Add(Me.PanelControl1)
        Me.Name = "xFEP110010"
        Me.Text = "Envío de facturas a cliente"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.MonthRepositoryItemComboBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Send2CustomerBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportExcelBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGeneral As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupPrincipal As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControlMonth As DevExpress.XtraEditors.LabelControl
    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControlYear As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEmail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIVA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IsSentGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
