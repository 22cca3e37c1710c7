Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC120011
    Inherits eBookGeneralRibbonForm

    'Descartar reemplazos de formulario para limpiar la lista de componentes.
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
        Dim LicenseServiceProxy1 As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC120011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.ValidateLicenseXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateLicenseXtraUserControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProjetsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectKeyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CreationDateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductVersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LicenseLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProjectsLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection()
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.SelectionRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SelectionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ProjetsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'RibbonControl
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SelectionBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(599, 132)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        'ClientPanel
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 132)
        Me.ClientPanel.Size = New System.Drawing.Size(599, 424)
        'GeneralSmallImageCollection
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        'ValidateLicenseXtraUserControl1
        Me.ValidateLicenseXtraUserControl1.ErrorMessage = "La licencia aun no ha sido validada."
        Me.ValidateLicenseXtraUserControl1.IsValid = False
        Me.ValidateLicenseXtraUserControl1.LicenseInfo = Nothing
        LicenseServiceProxy1.ActiveService = CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.[Public]
        Me.ValidateLicenseXtraUserControl1.LicenseServiceProxy = LicenseServiceProxy1
        Me.ValidateLicenseXtraUserControl1.Location = New System.Drawing.Point(24, 43)
        Me.ValidateLicenseXtraUserControl1.Name = "ValidateLicenseXtraUserControl1"
        Me.ValidateLicenseXtraUserControl1.Size = New System.Drawing.Size(551, 64)
        Me.ValidateLicenseXtraUserControl1.TabIndex = 0
        'LayoutControl1
        Me.LayoutControl1.Controls.Add(Me.ProjetsGridControl)
        Me.LayoutControl1.Controls.Add(Me.ValidateLicenseXtraUserControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(599, 424)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "LayoutControl1"
        'ProjetsGridControl
        Me.ProjetsGridControl.Location = New System.Drawing.Point(24, 154)
        Me.ProjetsGridControl.MainView = Me.ProjectsGridView
        Me.ProjetsGridControl.MenuManager = Me.RibbonControl
        Me.ProjetsGridControl.Name = "ProjetsGridControl"
        Me.ProjetsGridControl.Size = New System.Drawing.Size(551, 246)
        Me.ProjetsGridControl.TabIndex = 2
        Me.ProjetsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView})
        'ProjectsGridView
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.ProjectKeyGridColumn, Me.ProjectNameGridColumn, Me.CreationDateGridColumn, Me.ProductVersionGridColumn})
        Me.ProjectsGridView.GridControl = Me.ProjetsGridControl
        Me.ProjectsGridView.GroupPanelText = "Arrastre una columna aqui para agrupar en base a esa columna"
        Me.ProjectsGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "ConfigurationName", Me.ProjectNameGridColumn, "Proyectos: {0}")})
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ProjectsGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ProjectsGridView.OptionsBehavior.Editable = False
        Me.ProjectsGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.ProjectsGridView.OptionsView.ShowFooter = True
        'IdGridColumn
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.ToolTip = "Id del proyecto"
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        'ProjectKeyGridColumn
        Me.ProjectKeyGridColumn.Caption = "Clave"
        Me.ProjectKeyGridColumn.FieldName = "ProjectKey"
        Me.ProjectKeyGridColumn.Name = "ProjectKeyGridColumn"
        Me.ProjectKeyGridColumn.ToolTip = "Clave del Proyecto"
        Me.ProjectKeyGridColumn.Visible = True
        Me.ProjectKeyGridColumn.VisibleIndex = 1
        'ProjectNameGridColumn
        Me.ProjectNameGridColumn.Caption = "Nombre Proyecto"
        Me.ProjectNameGridColumn.FieldName = "ConfigurationName"
        Me.ProjectNameGridColumn.Name = "ProjectNameGridColumn"
        Me.ProjectNameGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ConfigurationName", "Proyectos: {0}")})
        Me.ProjectNameGridColumn.ToolTip = "Nombre del proyecto de minetra"
        Me.ProjectNameGridColumn.Visible = True
        Me.ProjectNameGridColumn.VisibleIndex = 2
        'CreationDateGridColumn
        Me.CreationDateGridColumn.Caption = "Fecha Creación"
        Me.CreationDateGridColumn.FieldName = "CreationDate"
        Me.CreationDateGridColumn.Name = "CreationDateGridColumn"
        Me.CreationDateGridColumn.ToolTip = "Fecha de creación del proyecto"
        Me.CreationDateGridColumn.Visible = True
        Me.CreationDateGridColumn.VisibleIndex = 3
        'ProductVersionGridColumn
        Me.ProductVersionGridColumn.Caption = "Version"
        Me.ProductVersionGridColumn.FieldName = "Exe_Version"
        Me.ProductVersionGridColumn.Name = "ProductVersionGridColumn"
        Me.ProductVersionGridColumn.ToolTip = "Version del producto"
        Me.ProductVersionGridColumn.Visible = True
        Me.ProductVersionGridColumn.VisibleIndex = 4
        'LayoutControlGroup1
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LicenseLayoutControlGroup, Me.ProjectsLayoutControlGroup})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(599, 424)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        'LicenseLayoutControlGroup
        Me.LicenseLayoutControlGroup.CustomizationFormText = "Licencia"
        Me.LicenseLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LicenseLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.LicenseLayoutControlGroup.Name = "LicenseLayoutControlGroup"
        Me.LicenseLayoutControlGroup.Size = New System.Drawing.Size(579, 111)
        Me.LicenseLayoutControlGroup.Text = "Licencia"
        'LayoutControlItem1
        Me.LayoutControlItem1.Control = Me.ValidateLicenseXtraUserControl1
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(555, 68)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        'ProjectsLayoutControlGroup
        Me.ProjectsLayoutControlGroup.CustomizationFormText = "Proyectos"
        Me.ProjectsLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2})
        Me.ProjectsLayoutControlGroup.Location = New System.Drawing.Point(0, 111)
        Me.ProjectsLayoutControlGroup.Name = "ProjectsLayoutControlGroup"
        Me.ProjectsLayoutControlGroup.Size = New System.Drawing.Size(579, 293)
        Me.ProjectsLayoutControlGroup.Text = "Proyectos"
        Me.ProjectsLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        'LayoutControlItem2
        Me.LayoutControlItem2.Control = Me.ProjetsGridControl
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(555, 250)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        'LargeImageCollection
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Symbol Check 2.png")
        'PrincipalRibbonPage
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.SelectionRibbonPageGroup})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        'SelectionRibbonPageGroup
        Me.SelectionRibbonPageGroup.ItemLinks.Add(Me.SelectionBarButtonItem)
        Me.SelectionRibbonPageGroup.Name = "SelectionRibbonPageGroup"
        Me.SelectionRibbonPageGroup.Text = "Selección"
        'SelectionBarButtonItem
        Me.SelectionBarButtonItem.Caption = "Seleccionar"
        Me.SelectionBarButtonItem.Id = 9
        Me.SelectionBarButtonItem.LargeImageIndex = 0
        Me.SelectionBarButtonItem.Name = "SelectionBarButtonItem"
        ToolTipTitleItem1.Text = "Seleccionar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Seleccion el proyecto."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SelectionBarButtonItem.SuperTip = SuperToolTip1
        'xCNC120011
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(599, 579)
        Me.Name = "xCNC120011"
        Me.Text = "Selección de Proyecto"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ProjetsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ValidateLicenseXtraUserControl1 As Controls.ValidateLicenseXtraUserControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjetsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProjectsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectKeyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CreationDateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductVersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LicenseLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ProjectsLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SelectionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents SelectionRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
End Namespace
