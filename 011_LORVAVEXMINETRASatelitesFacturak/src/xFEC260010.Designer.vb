<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC260010
    Inherits WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC260010))
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ofdFile = New System.Windows.Forms.OpenFileDialog()
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.DescargarFoliosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DevolverFoliosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ComprarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.CompradosTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DisponiblesTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ConsumidosTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnFechaCompra = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCantidad = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerialKeyDET = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FoliosRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnApprovalYear = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnApprovalNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFirstFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnLastFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.CompradosTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisponiblesTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConsumidosTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem, Me.SearchBarButtonItem, Me.DescargarFoliosBarButtonItem, Me.ComprarBarButtonItem, Me.DevolverFoliosBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 20
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(703, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl2)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(703, 216)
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
        Me.LargeImage.Images.SetKeyName(0, "Documents Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "File Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Cabinet Insert.png")
        Me.LargeImage.Images.SetKeyName(5, "Logout.png")
        Me.LargeImage.Images.SetKeyName(6, "Server List.png")
        Me.LargeImage.Images.SetKeyName(7, "Data 3 List 4.png")
        Me.LargeImage.Images.SetKeyName(8, "Help.png")
        Me.LargeImage.Images.SetKeyName(9, "Symbol Configuration 3.png")
        Me.LargeImage.Images.SetKeyName(10, "Excel.png")
        Me.LargeImage.Images.SetKeyName(11, "Printer.png")
        Me.LargeImage.Images.SetKeyName(12, "Search.png")
        Me.LargeImage.Images.SetKeyName(13, "Document 2 Add.png")
        Me.LargeImage.Images.SetKeyName(14, "Document 2 Delete.png")
        Me.LargeImage.Images.SetKeyName(15, "Document 2 Edit.png")
        Me.LargeImage.Images.SetKeyName(16, "Document 2 Up.png")
        Me.LargeImage.Images.SetKeyName(17, "Document Down.png")
        '
        'ofdFile
        '
        Me.ofdFile.FileName = "OpenFileDialog1"
        '
        'PrincipalRibbonPage
        '
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup, Me.RibbonPageGroup1})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.DescargarFoliosBarButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.DevolverFoliosBarButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.ComprarBarButtonItem)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciones"
        '
        'DescargarFoliosBarButtonItem
        '
        Me.DescargarFoliosBarButtonItem.Caption = "Descargar Folios"
        Me.DescargarFoliosBarButtonItem.Id = 16
        Me.DescargarFoliosBarButtonItem.ImageOptions.LargeImageIndex = 17
        Me.DescargarFoliosBarButtonItem.Name = "DescargarFoliosBarButtonItem"
        '
        'DevolverFoliosBarButtonItem
        '
        Me.DevolverFoliosBarButtonItem.Caption = "Devolver Folios"
        Me.DevolverFoliosBarButtonItem.Id = 19
        Me.DevolverFoliosBarButtonItem.ImageOptions.LargeImageIndex = 16
        Me.DevolverFoliosBarButtonItem.Name = "DevolverFoliosBarButtonItem"
        '
        'ComprarBarButtonItem
        '
        Me.ComprarBarButtonItem.Caption = "Comprar Folios"
        Me.ComprarBarButtonItem.Id = 17
        Me.ComprarBarButtonItem.ImageOptions.LargeImageIndex = 15
        Me.ComprarBarButtonItem.Name = "ComprarBarButtonItem"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.Export2ExcelBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista previa"
        Me.PreviewBarButtonItem.Id = 13
        Me.PreviewBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 14
        Me.Export2ExcelBarButtonItem.ImageOptions.LargeImageIndex = 10
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 15
        Me.SearchBarButtonItem.ImageOptions.LargeImageIndex = 12
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.CompradosTextEdit)
        Me.PanelControl1.Controls.Add(Me.DisponiblesTextEdit)
        Me.PanelControl1.Controls.Add(Me.ConsumidosTextEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(703, 74)
        Me.PanelControl1.TabIndex = 1
        '
        'CompradosTextEdit
        '
        Me.CompradosTextEdit.EditValue = "100000"
        Me.CompradosTextEdit.Enabled = False
        Me.CompradosTextEdit.Location = New System.Drawing.Point(12, 33)
        Me.CompradosTextEdit.MenuManager = Me.RibbonControl
        Me.CompradosTextEdit.Name = "CompradosTextEdit"
        Me.CompradosTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompradosTextEdit.Properties.Appearance.Options.UseFont = True
        Me.CompradosTextEdit.Properties.DisplayFormat.FormatString = "###,##0"
        Me.CompradosTextEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.CompradosTextEdit.Properties.EditFormat.FormatString = "###,##0"
        Me.CompradosTextEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.CompradosTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.CompradosTextEdit.TabIndex = 5
        '
        'DisponiblesTextEdit
        '
        Me.DisponiblesTextEdit.Enabled = False
        Me.DisponiblesTextEdit.Location = New System.Drawing.Point(504, 31)
        Me.DisponiblesTextEdit.MenuManager = Me.RibbonControl
        Me.DisponiblesTextEdit.Name = "DisponiblesTextEdit"
        Me.DisponiblesTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisponiblesTextEdit.Properties.Appearance.Options.UseFont = True
        Me.DisponiblesTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.DisponiblesTextEdit.TabIndex = 4
        '
        'ConsumidosTextEdit
        '
        Me.ConsumidosTextEdit.Enabled = False
        Me.ConsumidosTextEdit.Location = New System.Drawing.Point(277, 33)
        Me.ConsumidosTextEdit.MenuManager = Me.RibbonControl
        Me.ConsumidosTextEdit.Name = "ConsumidosTextEdit"
        Me.ConsumidosTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsumidosTextEdit.Properties.Appearance.Options.UseFont = True
        Me.ConsumidosTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.ConsumidosTextEdit.TabIndex = 3
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(528, 0)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(120, 25)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Disponibles"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(294, 0)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(127, 25)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "Consumidos"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 0)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(152, 25)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Total de Folios"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 74)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(703, 142)
        Me.PanelControl2.TabIndex = 2
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.FoliosRepositoryItemProgressBar, Me.RepositoryItemTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(699, 138)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnFechaCompra, Me.GridColumnCantidad, Me.GridColumnSerialKeyDET})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnFechaCompra
        '
        Me.GridColumnFechaCompra.Caption = "Fecha"
        Me.GridColumnFechaCompra.DisplayFormat.FormatString = "d"
        Me.GridColumnFechaCompra.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFechaCompra.FieldName = "FechaCompra"
        Me.GridColumnFechaCompra.Name = "GridColumnFechaCompra"
        Me.GridColumnFechaCompra.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaCompra.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaCompra.Visible = True
        Me.GridColumnFechaCompra.VisibleIndex = 0
        Me.GridColumnFechaCompra.Width = 20
        '
        'GridColumnCantidad
        '
        Me.GridColumnCantidad.Caption = "Cantidad"
        Me.GridColumnCantidad.FieldName = "Cantidad"
        Me.GridColumnCantidad.Name = "GridColumnCantidad"
        Me.GridColumnCantidad.OptionsColumn.AllowEdit = False
        Me.GridColumnCantidad.OptionsColumn.ReadOnly = True
        Me.GridColumnCantidad.Visible = True
        Me.GridColumnCantidad.VisibleIndex = 1
        Me.GridColumnCantidad.Width = 20
        '
        'GridColumnSerialKeyDET
        '
        Me.GridColumnSerialKeyDET.Caption = "SerialKey"
        Me.GridColumnSerialKeyDET.FieldName = "SerialKeyDET"
        Me.GridColumnSerialKeyDET.Name = "GridColumnSerialKeyDET"
        Me.GridColumnSerialKeyDET.OptionsColumn.AllowEdit = False
        Me.GridColumnSerialKeyDET.OptionsColumn.ReadOnly = True
        Me.GridColumnSerialKeyDET.Width = 20
        '
        'FoliosRepositoryItemProgressBar
        '
        Me.FoliosRepositoryItemProgressBar.Name = "FoliosRepositoryItemProgressBar"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnApprovalYear, Me.GridColumnApprovalNumber, Me.GridColumnFirstFolio, Me.GridColumnLastFolio})
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.Editable = False
        Me.GridView2.OptionsView.ShowGroupPanel = False
        '
        'GridColumnApprovalYear
        '
        Me.GridColumnApprovalYear.Caption = "Año de Aprobación"
        Me.GridColumnApprovalYear.FieldName = "ApprovalYear"
        Me.GridColumnApprovalYear.Name = "GridColumnApprovalYear"
        Me.GridColumnApprovalYear.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalYear.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalYear.Visible = True
        Me.GridColumnApprovalYear.VisibleIndex = 1
        '
        'GridColumnApprovalNumber
        '
        Me.GridColumnApprovalNumber.Caption = "No. de Aprobación"
        Me.GridColumnApprovalNumber.FieldName = "ApprovalNumber"
        Me.GridColumnApprovalNumber.Name = "GridColumnApprovalNumber"
        Me.GridColumnApprovalNumber.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalNumber.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalNumber.Visible = True
        Me.GridColumnApprovalNumber.VisibleIndex = 0
        '
        'GridColumnFirstFolio
        '
        Me.GridColumnFirstFolio.Caption = "Folio Inicial"
        Me.GridColumnFirstFolio.FieldName = "FirstFolio"
        Me.GridColumnFirstFolio.Name = "GridColumnFirstFolio"
        Me.GridColumnFirstFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFirstFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFirstFolio.Visible = True
        Me.GridColumnFirstFolio.VisibleIndex = 2
        '
        'GridColumnLastFolio
        '
        Me.GridColumnLastFolio.Caption = "Folio Final"
        Me.GridColumnLastFolio.FieldName = "LastFolio"
        Me.GridColumnLastFolio.Name = "GridColumnLastFolio"
        Me.GridColumnLastFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnLastFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnLastFolio.Visible = True
        Me.GridColumnLastFolio.VisibleIndex = 3
        '
        'xFEC260010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(703, 377)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC260010"
        Me.Text = "Control de Folios"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.CompradosTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisponiblesTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConsumidosTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents ofdFile As OpenFileDialog
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents DescargarFoliosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ComprarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnFechaCompra As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCantidad As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerialKeyDET As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FoliosRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnApprovalYear As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnApprovalNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFirstFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnLastFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents CompradosTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DisponiblesTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ConsumidosTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DevolverFoliosBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
