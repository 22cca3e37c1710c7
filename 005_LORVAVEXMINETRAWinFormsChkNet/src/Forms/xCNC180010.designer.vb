Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC180010
    Inherits eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC180010))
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
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.ProjetsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectKeyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CreationDateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductVersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ProjectsRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.ProjectsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SelectProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ConsultProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CreateProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CopyProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RestoreDatabaseBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ToolsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PluginsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BackupProjectBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjetsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SelectProjectBarButtonItem, Me.ConsultProjectBarButtonItem, Me.CreateProjectBarButtonItem, Me.DeleteProjectBarButtonItem, Me.BackupProjectBarButtonItem, Me.PluginsBarButtonItem, Me.CopyProjectBarButtonItem, Me.RestoreDatabaseBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.ProjectsRibbonPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl.Size = New System.Drawing.Size(776, 132)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ProjetsGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 132)
        Me.ClientPanel.Size = New System.Drawing.Size(776, 420)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'ProjetsGridControl
        '
        Me.ProjetsGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProjetsGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ProjetsGridControl.MainView = Me.ProjectsGridView
        Me.ProjetsGridControl.MenuManager = Me.RibbonControl
        Me.ProjetsGridControl.Name = "ProjetsGridControl"
        Me.ProjetsGridControl.Size = New System.Drawing.Size(776, 420)
        Me.ProjetsGridControl.TabIndex = 0
        Me.ProjetsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView})
        '
        'ProjectsGridView
        '
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.ProjectKeyGridColumn, Me.ProjectNameGridColumn, Me.CreationDateGridColumn, Me.ProductVersionGridColumn})
        Me.ProjectsGridView.GridControl = Me.ProjetsGridControl
        Me.ProjectsGridView.GroupPanelText = "Arrastre una columna aqui para agrupar en base a esa columna"
        Me.ProjectsGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "ConfigurationName", Me.ProjectNameGridColumn, "Proyectos: {0}")})
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ProjectsGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ProjectsGridView.OptionsBehavior.Editable = False
        Me.ProjectsGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.ProjectsGridView.OptionsView.ShowFooter = True
        Me.ProjectsGridView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.ProjectNameGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.ToolTip = "Id del proyecto"
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        '
        'ProjectKeyGridColumn
        '
        Me.ProjectKeyGridColumn.Caption = "Clave"
        Me.ProjectKeyGridColumn.FieldName = "ProjectKey"
        Me.ProjectKeyGridColumn.Name = "ProjectKeyGridColumn"
        Me.ProjectKeyGridColumn.ToolTip = "Clave del Proyecto"
        Me.ProjectKeyGridColumn.Visible = True
        Me.ProjectKeyGridColumn.VisibleIndex = 1
        '
        'ProjectNameGridColumn
        '
        Me.ProjectNameGridColumn.Caption = "Nombre Proyecto"
        Me.ProjectNameGridColumn.FieldName = "ConfigurationName"
        Me.ProjectNameGridColumn.Name = "ProjectNameGridColumn"
        Me.ProjectNameGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ConfigurationName", "Proyectos: {0}")})
        Me.ProjectNameGridColumn.ToolTip = "Nombre del proyecto de minetra"
        Me.ProjectNameGridColumn.Visible = True
        Me.ProjectNameGridColumn.VisibleIndex = 2
        '
        'CreationDateGridColumn
        '
        Me.CreationDateGridColumn.Caption = "Fecha Creación"
        Me.CreationDateGridColumn.FieldName = "CreationDate"
        Me.CreationDateGridColumn.Name = "CreationDateGridColumn"
        Me.CreationDateGridColumn.ToolTip = "Fecha de creación del proyecto"
        Me.CreationDateGridColumn.Visible = True
        Me.CreationDateGridColumn.VisibleIndex = 3
        '
        'ProductVersionGridColumn
        '
        Me.ProductVersionGridColumn.Caption = "Version"
        Me.ProductVersionGridColumn.FieldName = "Exe_Version"
        Me.ProductVersionGridColumn.Name = "ProductVersionGridColumn"
        Me.ProductVersionGridColumn.ToolTip = "Version del producto"
        Me.ProductVersionGridColumn.Visible = True
        Me.ProductVersionGridColumn.VisibleIndex = 4
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Cabinet 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Cabinet 2 Check.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Cabinet 2 Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Cabinet 2 Information.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 1 Process 1.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Help Index Results.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Cabinet 2 Storage.png")
        '
        'ProjectsRibbonPage
        '
        Me.ProjectsRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.ProjectsRibbonPageGroup, Me.ToolsRibbonPageGroup})
        Me.ProjectsRibbonPage.Name = "ProjectsRibbonPage"
        Me.ProjectsRibbonPage.Text = "Proyectos"
        '
        'ProjectsRibbonPageGroup
        '
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.SelectProjectBarButtonItem)
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.ConsultProjectBarButtonItem)
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.CreateProjectBarButtonItem)
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.DeleteProjectBarButtonItem)
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.CopyProjectBarButtonItem)
        Me.ProjectsRibbonPageGroup.ItemLinks.Add(Me.RestoreDatabaseBarButtonItem)
        Me.ProjectsRibbonPageGroup.Name = "ProjectsRibbonPageGroup"
        Me.ProjectsRibbonPageGroup.Text = "Administracion de Proyectos"
        '
        'SelectProjectBarButtonItem
        '
        Me.SelectProjectBarButtonItem.Caption = "Seleccionar Proyecto"
        Me.SelectProjectBarButtonItem.Id = 7
        Me.SelectProjectBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.SelectProjectBarButtonItem.Name = "SelectProjectBarButtonItem"
        ToolTipTitleItem1.Text = "Seleccionar Proyecto"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Seleccione el proyecto para que el minetra trabaje con esa area de datos."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SelectProjectBarButtonItem.SuperTip = SuperToolTip1
        '
        'ConsultProjectBarButtonItem
        '
        Me.ConsultProjectBarButtonItem.Caption = "Consultar Proyecto"
        Me.ConsultProjectBarButtonItem.Id = 8
        Me.ConsultProjectBarButtonItem.ImageOptions.LargeImageIndex = 3
        Me.ConsultProjectBarButtonItem.Name = "ConsultProjectBarButtonItem"
        ToolTipTitleItem3.Text = "Consultar Proyecto"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Consulte los datos de conexión al proyecto."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ConsultProjectBarButtonItem.SuperTip = SuperToolTip2
        '
        'CreateProjectBarButtonItem
        '
        Me.CreateProjectBarButtonItem.Caption = "Crear Proyecto"
        Me.CreateProjectBarButtonItem.Id = 9
        Me.CreateProjectBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.CreateProjectBarButtonItem.Name = "CreateProjectBarButtonItem"
        ToolTipTitleItem5.Text = "Crear Proyecto"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Crear un nuevo proyecto de minetra."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CreateProjectBarButtonItem.SuperTip = SuperToolTip3
        '
        'DeleteProjectBarButtonItem
        '
        Me.DeleteProjectBarButtonItem.Caption = "Borrar Proyecto"
        Me.DeleteProjectBarButtonItem.Id = 10
        Me.DeleteProjectBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.DeleteProjectBarButtonItem.Name = "DeleteProjectBarButtonItem"
        ToolTipTitleItem7.Text = "Borrar Proyecto"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Borra el proyecto especificado y todos los datos que este contiene."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.DeleteProjectBarButtonItem.SuperTip = SuperToolTip4
        '
        'CopyProjectBarButtonItem
        '
        Me.CopyProjectBarButtonItem.Caption = "Copiar Proyecto"
        Me.CopyProjectBarButtonItem.Id = 13
        Me.CopyProjectBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.CopyProjectBarButtonItem.Name = "CopyProjectBarButtonItem"
        ToolTipTitleItem9.Text = "Copiar Proyecto"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Copia la base de datos del proyecto seleccionado a una nueva base de datos y gen" &
    "era un nuevo proyecto."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.CopyProjectBarButtonItem.SuperTip = SuperToolTip5
        '
        'RestoreDatabaseBarButtonItem
        '
        Me.RestoreDatabaseBarButtonItem.Caption = "Restaurar Proyecto"
        Me.RestoreDatabaseBarButtonItem.Id = 14
        Me.RestoreDatabaseBarButtonItem.ImageOptions.LargeImageIndex = 6
        Me.RestoreDatabaseBarButtonItem.Name = "RestoreDatabaseBarButtonItem"
        ToolTipTitleItem11.Text = "Restaurar Proyecto"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Esta opción le permite restaurar un proyecto en base a archivos de respaldo .bak"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.RestoreDatabaseBarButtonItem.SuperTip = SuperToolTip6
        '
        'ToolsRibbonPageGroup
        '
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.PluginsBarButtonItem)
        Me.ToolsRibbonPageGroup.ItemLinks.Add(Me.BackupProjectBarButtonItem)
        Me.ToolsRibbonPageGroup.Name = "ToolsRibbonPageGroup"
        Me.ToolsRibbonPageGroup.Text = "Otras Herramientas"
        '
        'PluginsBarButtonItem
        '
        Me.PluginsBarButtonItem.Caption = "Programas Prefabricados"
        Me.PluginsBarButtonItem.Id = 12
        Me.PluginsBarButtonItem.ImageOptions.LargeImageIndex = 5
        Me.PluginsBarButtonItem.Name = "PluginsBarButtonItem"
        ToolTipTitleItem13.Text = "Programas prefabricados"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Puedes instalar en tu proyecto alguno de nuestros sistemas que hemos desarrollado" &
    " para que unicamente lo instales y empieces a utilizarlo."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.PluginsBarButtonItem.SuperTip = SuperToolTip7
        '
        'BackupProjectBarButtonItem
        '
        Me.BackupProjectBarButtonItem.Caption = "Respaldar Proyecto"
        Me.BackupProjectBarButtonItem.Id = 11
        Me.BackupProjectBarButtonItem.ImageOptions.LargeImageIndex = 4
        Me.BackupProjectBarButtonItem.Name = "BackupProjectBarButtonItem"
        ToolTipTitleItem15.Text = "Respaldar Proyecto"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Respaldar las bases de datos de un proyecto, en el directorio especificado en la " &
    "configuración general del mismo. Esta opcion solo se puede ejecutar en el mismo " &
    "servidor de la base de datos."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.BackupProjectBarButtonItem.SuperTip = SuperToolTip8
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Blue"
        '
        'xCNC180010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.IconOptions.Icon = CType(resources.GetObject("xCNC180010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xCNC180010"
        Me.Text = "ADMINISTRACIÓN DE PROYECTOS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjetsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ProjetsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProjectsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectKeyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CreationDateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductVersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SelectProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProjectsRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ProjectsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ConsultProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CreateProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DeleteProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BackupProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PluginsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ToolsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CopyProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RestoreDatabaseBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
