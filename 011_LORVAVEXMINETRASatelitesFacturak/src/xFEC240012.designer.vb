<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC240012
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC240012))
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnApprovalYear = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnApprovalNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFirstFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnLastFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnBook = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolioActual = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnActivo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FoliosRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ofdFile = New System.Windows.Forms.OpenFileDialog()
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem, Me.SearchBarButtonItem, Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 19
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(703, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(703, 215)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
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
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.FoliosRepositoryItemProgressBar, Me.RepositoryItemTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(703, 215)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnSerie, Me.GridColumnTipo, Me.GridColumnBook, Me.GridColumnFolioActual, Me.GridColumnActivo})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Series"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnTipo
        '
        Me.GridColumnTipo.Caption = "Tipo"
        Me.GridColumnTipo.FieldName = "OperationType"
        Me.GridColumnTipo.Name = "GridColumnTipo"
        Me.GridColumnTipo.OptionsColumn.AllowEdit = False
        Me.GridColumnTipo.OptionsColumn.ReadOnly = True
        Me.GridColumnTipo.Visible = True
        Me.GridColumnTipo.VisibleIndex = 2
        '
        'GridColumnBook
        '
        Me.GridColumnBook.Caption = "Id Book"
        Me.GridColumnBook.FieldName = "BookId"
        Me.GridColumnBook.Name = "GridColumnBook"
        Me.GridColumnBook.OptionsColumn.AllowEdit = False
        Me.GridColumnBook.OptionsColumn.ReadOnly = True
        Me.GridColumnBook.Visible = True
        Me.GridColumnBook.VisibleIndex = 3
        '
        'GridColumnFolioActual
        '
        Me.GridColumnFolioActual.Caption = "Folio Actual"
        Me.GridColumnFolioActual.FieldName = "NextFolio"
        Me.GridColumnFolioActual.Name = "GridColumnFolioActual"
        Me.GridColumnFolioActual.OptionsColumn.AllowEdit = False
        Me.GridColumnFolioActual.OptionsColumn.ReadOnly = True
        Me.GridColumnFolioActual.Visible = True
        Me.GridColumnFolioActual.VisibleIndex = 4
        '
        'GridColumnActivo
        '
        Me.GridColumnActivo.Caption = "Activo"
        Me.GridColumnActivo.FieldName = "Active"
        Me.GridColumnActivo.Name = "GridColumnActivo"
        Me.GridColumnActivo.OptionsColumn.AllowEdit = False
        Me.GridColumnActivo.OptionsColumn.ReadOnly = True
        Me.GridColumnActivo.Visible = True
        Me.GridColumnActivo.VisibleIndex = 5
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
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciones"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Agregar"
        Me.AgregarBarButtonItem.Id = 16
        Me.AgregarBarButtonItem.LargeImageIndex = 13
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 17
        Me.EditarBarButtonItem.LargeImageIndex = 15
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        Me.EditarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 18
        Me.BorrarBarButtonItem.LargeImageIndex = 14
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        Me.BorrarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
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
        Me.PreviewBarButtonItem.LargeImageIndex = 11
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 14
        Me.Export2ExcelBarButtonItem.LargeImageIndex = 10
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 15
        Me.SearchBarButtonItem.LargeImageIndex = 12
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'xFEC240012
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(703, 377)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC240012"
        Me.Text = "Configuración de Series de Sellos Digitales"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents ofdFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnApprovalNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnApprovalYear As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFirstFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnLastFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnBook As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolioActual As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnActivo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents FoliosRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
