Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateProductsXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateProductsXtraUserControl))
        Me.ProductsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProductIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductLicenseGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductExpirationGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductVersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductStatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductStatusLicenseGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProjectIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectKeyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectVersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectStatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductsLicenseGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemImageComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.StatusImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RepositoryItemImageComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        CType(Me.ProductsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProductsGridView
        '
        Me.ProductsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ProductIdGridColumn, Me.ProductNameGridColumn, Me.ProductLicenseGridColumn, Me.ProductExpirationGridColumn, Me.ProductVersionGridColumn, Me.ProductStatusGridColumn, Me.ProductStatusLicenseGridColumn})
        Me.ProductsGridView.GridControl = Me.ProjectsGridControl
        Me.ProductsGridView.Name = "ProductsGridView"
        Me.ProductsGridView.OptionsBehavior.AutoExpandAllGroups = True
        Me.ProductsGridView.OptionsView.ShowGroupPanel = False
        Me.ProductsGridView.OptionsView.ShowIndicator = False
        '
        'ProductIdGridColumn
        '
        Me.ProductIdGridColumn.Caption = "Id"
        Me.ProductIdGridColumn.FieldName = "NUM_DOC"
        Me.ProductIdGridColumn.Name = "ProductIdGridColumn"
        '
        'ProductNameGridColumn
        '
        Me.ProductNameGridColumn.Caption = "Producto"
        Me.ProductNameGridColumn.FieldName = "Name"
        Me.ProductNameGridColumn.Name = "ProductNameGridColumn"
        Me.ProductNameGridColumn.Visible = True
        Me.ProductNameGridColumn.VisibleIndex = 0
        Me.ProductNameGridColumn.Width = 107
        '
        'ProductLicenseGridColumn
        '
        Me.ProductLicenseGridColumn.Caption = "Licencia"
        Me.ProductLicenseGridColumn.FieldName = "ProductLicense"
        Me.ProductLicenseGridColumn.Name = "ProductLicenseGridColumn"
        '
        'ProductExpirationGridColumn
        '
        Me.ProductExpirationGridColumn.Caption = "Expiración"
        Me.ProductExpirationGridColumn.FieldName = "ExpirationDate"
        Me.ProductExpirationGridColumn.Name = "ProductExpirationGridColumn"
        Me.ProductExpirationGridColumn.Visible = True
        Me.ProductExpirationGridColumn.VisibleIndex = 1
        Me.ProductExpirationGridColumn.Width = 60
        '
        'ProductVersionGridColumn
        '
        Me.ProductVersionGridColumn.Caption = "Versión"
        Me.ProductVersionGridColumn.FieldName = "Version"
        Me.ProductVersionGridColumn.Name = "ProductVersionGridColumn"
        Me.ProductVersionGridColumn.Visible = True
        Me.ProductVersionGridColumn.VisibleIndex = 2
        Me.ProductVersionGridColumn.Width = 60
        '
        'ProductStatusGridColumn
        '
        Me.ProductStatusGridColumn.Caption = "Estado"
        Me.ProductStatusGridColumn.FieldName = "ProductStatus"
        Me.ProductStatusGridColumn.Name = "ProductStatusGridColumn"
        Me.ProductStatusGridColumn.Visible = True
        Me.ProductStatusGridColumn.VisibleIndex = 3
        Me.ProductStatusGridColumn.Width = 125
        '
        'ProductStatusLicenseGridColumn
        '
        Me.ProductStatusLicenseGridColumn.Caption = "Estado Licencia"
        Me.ProductStatusLicenseGridColumn.FieldName = "StatusLicense"
        Me.ProductStatusLicenseGridColumn.Name = "ProductStatusLicenseGridColumn"
        Me.ProductStatusLicenseGridColumn.Visible = True
        Me.ProductStatusLicenseGridColumn.VisibleIndex = 4
        Me.ProductStatusLicenseGridColumn.Width = 130
        '
        'ProjectsGridControl
        '
        Me.ProjectsGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.ProductsGridView
        GridLevelNode1.RelationName = "Productos"
        Me.ProjectsGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.ProjectsGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ProjectsGridControl.MainView = Me.ProjectsGridView
        Me.ProjectsGridControl.Name = "ProjectsGridControl"
        Me.ProjectsGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemImageComboBox1, Me.RepositoryItemImageComboBox2})
        Me.ProjectsGridControl.ShowOnlyPredefinedDetails = True
        Me.ProjectsGridControl.Size = New System.Drawing.Size(472, 281)
        Me.ProjectsGridControl.TabIndex = 0
        Me.ProjectsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView, Me.ProductsGridView})
        '
        'ProjectsGridView
        '
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ProjectIdGridColumn, Me.ProjectKeyGridColumn, Me.ProjectNameGridColumn, Me.ProjectVersionGridColumn, Me.ProjectStatusGridColumn, Me.ProductsLicenseGridColumn})
        Me.ProjectsGridView.GridControl = Me.ProjectsGridControl
        Me.ProjectsGridView.GroupCount = 1
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.OptionsBehavior.AutoExpandAllGroups = True
        Me.ProjectsGridView.OptionsDetail.ShowDetailTabs = False
        Me.ProjectsGridView.OptionsSelection.MultiSelect = True
        Me.ProjectsGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.ProjectsGridView.OptionsView.ShowGroupPanel = False
        Me.ProjectsGridView.OptionsView.ShowIndicator = False
        Me.ProjectsGridView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.ProjectNameGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'ProjectIdGridColumn
        '
        Me.ProjectIdGridColumn.Caption = "Id"
        Me.ProjectIdGridColumn.FieldName = "CONSECUTIVO"
        Me.ProjectIdGridColumn.Name = "ProjectIdGridColumn"
        '
        'ProjectKeyGridColumn
        '
        Me.ProjectKeyGridColumn.Caption = "Clave"
        Me.ProjectKeyGridColumn.FieldName = "PROJECTKEY"
        Me.ProjectKeyGridColumn.Name = "ProjectKeyGridColumn"
        Me.ProjectKeyGridColumn.Visible = True
        Me.ProjectKeyGridColumn.VisibleIndex = 1
        Me.ProjectKeyGridColumn.Width = 100
        '
        'ProjectNameGridColumn
        '
        Me.ProjectNameGridColumn.Caption = "Proyecto"
        Me.ProjectNameGridColumn.FieldName = "PROJECTNAME"
        Me.ProjectNameGridColumn.Name = "ProjectNameGridColumn"
        Me.ProjectNameGridColumn.Visible = True
        Me.ProjectNameGridColumn.VisibleIndex = 2
        '
        'ProjectVersionGridColumn
        '
        Me.ProjectVersionGridColumn.Caption = "Versión"
        Me.ProjectVersionGridColumn.FieldName = "EXE_VERSION"
        Me.ProjectVersionGridColumn.Name = "ProjectVersionGridColumn"
        Me.ProjectVersionGridColumn.Visible = True
        Me.ProjectVersionGridColumn.VisibleIndex = 2
        Me.ProjectVersionGridColumn.Width = 80
        '
        'ProjectStatusGridColumn
        '
        Me.ProjectStatusGridColumn.Caption = "Estado"
        Me.ProjectStatusGridColumn.FieldName = "ProjectStatus"
        Me.ProjectStatusGridColumn.Name = "ProjectStatusGridColumn"
        Me.ProjectStatusGridColumn.Visible = True
        Me.ProjectStatusGridColumn.VisibleIndex = 3
        Me.ProjectStatusGridColumn.Width = 110
        '
        'ProductsLicenseGridColumn
        '
        Me.ProductsLicenseGridColumn.Caption = "Licencias de productos"
        Me.ProductsLicenseGridColumn.FieldName = "ProductsLicense"
        Me.ProductsLicenseGridColumn.Name = "ProductsLicenseGridColumn"
        Me.ProductsLicenseGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer
        Me.ProductsLicenseGridColumn.Visible = True
        Me.ProductsLicenseGridColumn.VisibleIndex = 4
        Me.ProductsLicenseGridColumn.Width = 105
        '
        'RepositoryItemImageComboBox1
        '
        Me.RepositoryItemImageComboBox1.AutoHeight = False
        Me.RepositoryItemImageComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageComboBox1.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.RepositoryItemImageComboBox1.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, 0), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 1, 1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 2, 2), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 3, 3), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 4, 4)})
        Me.RepositoryItemImageComboBox1.LargeImages = Me.StatusImageCollection
        Me.RepositoryItemImageComboBox1.Name = "RepositoryItemImageComboBox1"
        Me.RepositoryItemImageComboBox1.SmallImages = Me.StatusImageCollection
        '
        'StatusImageCollection
        '
        Me.StatusImageCollection.ImageStream = CType(resources.GetObject("StatusImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.StatusImageCollection.Images.SetKeyName(0, "if_None.png")
        Me.StatusImageCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.wait_16px, "wait_16px", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 1)
        Me.StatusImageCollection.Images.SetKeyName(1, "wait_16px")
        Me.StatusImageCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.accept_16px, "accept_16px", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 2)
        Me.StatusImageCollection.Images.SetKeyName(2, "accept_16px")
        Me.StatusImageCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.error_16px, "error_16px", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 3)
        Me.StatusImageCollection.Images.SetKeyName(3, "error_16px")
        Me.StatusImageCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.info_16px, "info_16px", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 4)
        Me.StatusImageCollection.Images.SetKeyName(4, "info_16px")
        '
        'RepositoryItemImageComboBox2
        '
        Me.RepositoryItemImageComboBox2.AutoHeight = False
        Me.RepositoryItemImageComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageComboBox2.Name = "RepositoryItemImageComboBox2"
        '
        'UpdateProductsXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProjectsGridControl)
        Me.Name = "UpdateProductsXtraUserControl"
        Me.Size = New System.Drawing.Size(472, 281)
        CType(Me.ProductsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProjectsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProjectsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProjectIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProductIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductLicenseGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductExpirationGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductVersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectKeyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectVersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductStatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectStatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents StatusImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents ProductStatusLicenseGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents ProductsLicenseGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
