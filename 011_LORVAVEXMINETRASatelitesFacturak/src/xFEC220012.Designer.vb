<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC220012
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC220012))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.components = New System.ComponentModel.Container()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.OptionsRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PrincipalRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PrintPreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EmailTemplatesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.EmailTemplatesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationTypeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationTypeRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.DisplayNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmailGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BodyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTemplatesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTemplatesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTypeRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AddBarButtonItem, Me.EditBarButtonItem, Me.DeleteBarButtonItem, Me.PrintPreviewBarButtonItem, Me.ExportBarButtonItem, Me.SearchBarButtonItem, Me.BarButtonItem1})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 14
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OptionsRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.EmailTemplatesGridControl)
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
        Me.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "Mail Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(17, "Mail.png")
        Me.LargeImageCollection.Images.SetKeyName(18, "Email Edit.png")
        Me.LargeImageCollection.Images.SetKeyName(19, "Help.png")
        Me.LargeImageCollection.Images.SetKeyName(20, "Excel.png")
        Me.LargeImageCollection.Images.SetKeyName(21, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(22, "Search.png")
        Me.LargeImageCollection.Images.SetKeyName(23, "Eng.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'OptionsRibbonPage
        '
        Me.OptionsRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PrincipalRibbonPageGroup, Me.RibbonPageGroup2, Me.RibbonPageGroup1})
        Me.OptionsRibbonPage.Name = "OptionsRibbonPage"
        Me.OptionsRibbonPage.Text = "Configuracion de plantillas de correo"
        '
        'PrincipalRibbonPageGroup
        '
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.AddBarButtonItem)
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.EditBarButtonItem)
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.DeleteBarButtonItem)
        Me.PrincipalRibbonPageGroup.Name = "PrincipalRibbonPageGroup"
        Me.PrincipalRibbonPageGroup.Text = "Principal"
        '
        'AddBarButtonItem
        '
        Me.AddBarButtonItem.Caption = "Agregar"
        Me.AddBarButtonItem.Id = 7
        Me.AddBarButtonItem.LargeImageIndex = 17
        Me.AddBarButtonItem.Name = "AddBarButtonItem"
        ToolTipTitleItem1.Text = "Agregar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Configure una nueva plantilla de correo que el cliente recibirá al mandar una fac" &
    "tura electrónica."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.AddBarButtonItem.SuperTip = SuperToolTip1
        '
        'EditBarButtonItem
        '
        Me.EditBarButtonItem.Caption = "Editar"
        Me.EditBarButtonItem.Id = 8
        Me.EditBarButtonItem.LargeImageIndex = 18
        Me.EditBarButtonItem.Name = "EditBarButtonItem"
        ToolTipTitleItem3.Text = "Editar plantilla de correo"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Edición de la plantilla de correo seleccionada. Doble clic en la fila del element" &
    "o a modificar."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.EditBarButtonItem.SuperTip = SuperToolTip2
        '
        'DeleteBarButtonItem
        '
        Me.DeleteBarButtonItem.Caption = "Borrar"
        Me.DeleteBarButtonItem.Id = 9
        Me.DeleteBarButtonItem.LargeImageIndex = 16
        Me.DeleteBarButtonItem.Name = "DeleteBarButtonItem"
        ToolTipTitleItem5.Text = "Eliminar Plantilla de Correo"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Elimine la plantilla de correo seleccionada del listado."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.DeleteBarButtonItem.SuperTip = SuperToolTip3
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Configuracion de reglas"
        Me.RibbonPageGroup2.Visible = False
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Reglas de envio de Correo"
        Me.BarButtonItem1.Id = 13
        Me.BarButtonItem1.LargeImageIndex = 23
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PrintPreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExportBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PrintPreviewBarButtonItem
        '
        Me.PrintPreviewBarButtonItem.Caption = "Vista Previa"
        Me.PrintPreviewBarButtonItem.Id = 10
        Me.PrintPreviewBarButtonItem.LargeImageIndex = 21
        Me.PrintPreviewBarButtonItem.Name = "PrintPreviewBarButtonItem"
        '
        'ExportBarButtonItem
        '
        Me.ExportBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportBarButtonItem.Id = 11
        Me.ExportBarButtonItem.LargeImageIndex = 20
        Me.ExportBarButtonItem.Name = "ExportBarButtonItem"
        ToolTipTitleItem7.Text = "Exportar a excel"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Mande la vista actual hacia excel."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Rallenia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.ExportBarButtonItem.SuperTip = SuperToolTip4
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 12
        Me.SearchBarButtonItem.LargeImageIndex = 22
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'EmailTemplatesGridControl
        '
        Me.EmailTemplatesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailTemplatesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.EmailTemplatesGridControl.MainView = Me.EmailTemplatesGridView
        Me.EmailTemplatesGridControl.MenuManager = Me.RibbonControl
        Me.EmailTemplatesGridControl.Name = "EmailTemplatesGridControl"
        Me.EmailTemplatesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.OperationTypeRepositoryItemLookUpEdit})
        Me.EmailTemplatesGridControl.Size = New System.Drawing.Size(782, 417)
        Me.EmailTemplatesGridControl.TabIndex = 0
        Me.EmailTemplatesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.EmailTemplatesGridView})
        '
        'EmailTemplatesGridView
        '
        Me.EmailTemplatesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.OperationTypeGridColumn, Me.DisplayNameGridColumn, Me.EmailGridColumn, Me.BodyGridColumn})
        Me.EmailTemplatesGridView.GridControl = Me.EmailTemplatesGridControl
        Me.EmailTemplatesGridView.Name = "EmailTemplatesGridView"
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        '
        'OperationTypeGridColumn
        '
        Me.OperationTypeGridColumn.Caption = "Tipo de Operación"
        Me.OperationTypeGridColumn.ColumnEdit = Me.OperationTypeRepositoryItemLookUpEdit
        Me.OperationTypeGridColumn.FieldName = "OperationType"
        Me.OperationTypeGridColumn.Name = "OperationTypeGridColumn"
        Me.OperationTypeGridColumn.OptionsColumn.AllowEdit = False
        Me.OperationTypeGridColumn.OptionsColumn.ReadOnly = True
        Me.OperationTypeGridColumn.Visible = True
        Me.OperationTypeGridColumn.VisibleIndex = 1
        '
        'OperationTypeRepositoryItemLookUpEdit
        '
        Me.OperationTypeRepositoryItemLookUpEdit.AutoHeight = False
        Me.OperationTypeRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.OperationTypeRepositoryItemLookUpEdit.Name = "OperationTypeRepositoryItemLookUpEdit"
        '
        'DisplayNameGridColumn
        '
        Me.DisplayNameGridColumn.Caption = "Nombre a desplegar"
        Me.DisplayNameGridColumn.FieldName = "DisplayName"
        Me.DisplayNameGridColumn.Name = "DisplayNameGridColumn"
        Me.DisplayNameGridColumn.OptionsColumn.AllowEdit = False
        Me.DisplayNameGridColumn.OptionsColumn.ReadOnly = True
        Me.DisplayNameGridColumn.Visible = True
        Me.DisplayNameGridColumn.VisibleIndex = 2
        '
        'EmailGridColumn
        '
        Me.EmailGridColumn.Caption = "Email del Receptor"
        Me.EmailGridColumn.FieldName = "Email"
        Me.EmailGridColumn.Name = "EmailGridColumn"
        Me.EmailGridColumn.OptionsColumn.AllowEdit = False
        Me.EmailGridColumn.OptionsColumn.ReadOnly = True
        Me.EmailGridColumn.Visible = True
        Me.EmailGridColumn.VisibleIndex = 3
        '
        'BodyGridColumn
        '
        Me.BodyGridColumn.Caption = "Cuerpo del Correo"
        Me.BodyGridColumn.FieldName = "Body"
        Me.BodyGridColumn.Name = "BodyGridColumn"
        Me.BodyGridColumn.OptionsColumn.AllowEdit = False
        Me.BodyGridColumn.OptionsColumn.ReadOnly = True
        Me.BodyGridColumn.Visible = True
        Me.BodyGridColumn.VisibleIndex = 4
        '
        'xFEC220012
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC220012"
        Me.Text = "Configuración Plantillas de Correo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTemplatesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTemplatesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTypeRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AddBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintPreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents OptionsRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents EmailTemplatesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents EmailTemplatesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationTypeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DisplayNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmailGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BodyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationTypeRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
