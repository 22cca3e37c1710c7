<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC710010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC710010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PrintRulesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.PrintRulesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRuleName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReordenarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AddBarButtonItem, Me.EditBarButtonItem, Me.DeleteBarButtonItem, Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem, Me.SearchBarButtonItem, Me.ReordenarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PrintRulesGridControl)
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
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Configuracion de reglas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AddBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.DeleteBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ReordenarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "ABC"
        '
        'AddBarButtonItem
        '
        Me.AddBarButtonItem.Caption = "Agregar"
        Me.AddBarButtonItem.Id = 8
        Me.AddBarButtonItem.LargeImageIndex = 0
        Me.AddBarButtonItem.Name = "AddBarButtonItem"
        '
        'EditBarButtonItem
        '
        Me.EditBarButtonItem.Caption = "Editar"
        Me.EditBarButtonItem.Id = 9
        Me.EditBarButtonItem.LargeImageIndex = 2
        Me.EditBarButtonItem.Name = "EditBarButtonItem"
        '
        'DeleteBarButtonItem
        '
        Me.DeleteBarButtonItem.Caption = "Eliminar"
        Me.DeleteBarButtonItem.Id = 10
        Me.DeleteBarButtonItem.LargeImageIndex = 1
        Me.DeleteBarButtonItem.Name = "DeleteBarButtonItem"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.Export2ExcelBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 11
        Me.PreviewBarButtonItem.LargeImageIndex = 6
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 12
        Me.Export2ExcelBarButtonItem.LargeImageIndex = 5
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 13
        Me.SearchBarButtonItem.LargeImageIndex = 7
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Printer Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Printer Restricted.png")
        Me.LargeImage.Images.SetKeyName(2, "Printer Configuration.png")
        Me.LargeImage.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(4, "Help.png")
        Me.LargeImage.Images.SetKeyName(5, "Excel.png")
        Me.LargeImage.Images.SetKeyName(6, "Printer.png")
        Me.LargeImage.Images.SetKeyName(7, "Search.png")
        '
        'PrintRulesGridControl
        '
        Me.PrintRulesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintRulesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.PrintRulesGridControl.MainView = Me.PrintRulesGridView
        Me.PrintRulesGridControl.Name = "PrintRulesGridControl"
        Me.PrintRulesGridControl.Size = New System.Drawing.Size(782, 417)
        Me.PrintRulesGridControl.TabIndex = 2
        Me.PrintRulesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.PrintRulesGridView})
        '
        'PrintRulesGridView
        '
        Me.PrintRulesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId1, Me.GridColumnRuleName})
        Me.PrintRulesGridView.GridControl = Me.PrintRulesGridControl
        Me.PrintRulesGridView.Name = "PrintRulesGridView"
        Me.PrintRulesGridView.OptionsBehavior.Editable = False
        Me.PrintRulesGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.PrintRulesGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId1
        '
        Me.GridColumnId1.Caption = "Id"
        Me.GridColumnId1.FieldName = "NUM_DOC"
        Me.GridColumnId1.Name = "GridColumnId1"
        Me.GridColumnId1.OptionsColumn.AllowEdit = False
        Me.GridColumnId1.OptionsColumn.ReadOnly = True
        Me.GridColumnId1.Visible = True
        Me.GridColumnId1.VisibleIndex = 0
        Me.GridColumnId1.Width = 101
        '
        'GridColumnRuleName
        '
        Me.GridColumnRuleName.Caption = "Nombre [Regla]"
        Me.GridColumnRuleName.FieldName = "RuleName"
        Me.GridColumnRuleName.Name = "GridColumnRuleName"
        Me.GridColumnRuleName.OptionsColumn.AllowEdit = False
        Me.GridColumnRuleName.OptionsColumn.ReadOnly = True
        Me.GridColumnRuleName.Visible = True
        Me.GridColumnRuleName.VisibleIndex = 1
        Me.GridColumnRuleName.Width = 663
        '
        'ReordenarBarButtonItem
        '
        Me.ReordenarBarButtonItem.Caption = "Reordenar"
        Me.ReordenarBarButtonItem.Id = 14
        Me.ReordenarBarButtonItem.LargeGlyph = CType(resources.GetObject("ReordenarBarButtonItem.LargeGlyph"), System.Drawing.Image)
        Me.ReordenarBarButtonItem.Name = "ReordenarBarButtonItem"
        '
        'xFEC710010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC710010"
        Me.Text = "Configuracion de reglas de impresión"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents AddBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents PrintRulesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PrintRulesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRuleName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReordenarBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
