Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTab
Imports LORVAVEX.MINETRA.WinForms


Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC140010
    Inherits eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC140010))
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
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.RemoveProjectSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AddProjectSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ProjectsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FacturakDbGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.repositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OkSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.IdProjectLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.IdProjectLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(519, 160)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 160)
        Me.ClientPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.ClientPanel.Size = New System.Drawing.Size(519, 484)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Configuración"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        Me.GuardarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.XtraTabControl1.Appearance.Options.UseBackColor = True
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage2
        Me.XtraTabControl1.Size = New System.Drawing.Size(519, 484)
        Me.XtraTabControl1.TabIndex = 1
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage2})
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Appearance.PageClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.XtraTabPage2.Appearance.PageClient.Options.UseBackColor = True
        Me.XtraTabPage2.Controls.Add(Me.SplitContainerControl1)
        Me.XtraTabPage2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(512, 450)
        Me.XtraTabPage2.Text = "Proyectos"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.SplitContainerControl1.Appearance.Options.UseBackColor = True
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Horizontal = False
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LayoutControl2)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.LayoutControl3)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(427, 375)
        Me.SplitContainerControl1.SplitterPosition = 331
        Me.SplitContainerControl1.TabIndex = 0
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.RemoveProjectSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.AddProjectSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.ProjectsGridControl)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControl2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(427, 331)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'RemoveProjectSimpleButton
        '
        Me.RemoveProjectSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveProjectSimpleButton.Appearance.ForeColor = System.Drawing.Color.Maroon
        Me.RemoveProjectSimpleButton.Appearance.Options.UseFont = True
        Me.RemoveProjectSimpleButton.Appearance.Options.UseForeColor = True
        Me.RemoveProjectSimpleButton.ImageOptions.Image = My.Resources.Resources.DelIcon24x24
        Me.RemoveProjectSimpleButton.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.RemoveProjectSimpleButton.Location = New System.Drawing.Point(376, 46)
        Me.RemoveProjectSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RemoveProjectSimpleButton.Name = "RemoveProjectSimpleButton"
        Me.RemoveProjectSimpleButton.Size = New System.Drawing.Size(39, 30)
        Me.RemoveProjectSimpleButton.StyleController = Me.LayoutControl2
        Me.RemoveProjectSimpleButton.TabIndex = 7
        '
        'AddProjectSimpleButton
        '
        Me.AddProjectSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddProjectSimpleButton.Appearance.ForeColor = System.Drawing.Color.RoyalBlue
        Me.AddProjectSimpleButton.Appearance.Options.UseFont = True
        Me.AddProjectSimpleButton.Appearance.Options.UseForeColor = True
        Me.AddProjectSimpleButton.ImageOptions.Image = My.Resources.Resources.AddIcon24x24
        Me.AddProjectSimpleButton.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.AddProjectSimpleButton.Location = New System.Drawing.Point(376, 12)
        Me.AddProjectSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AddProjectSimpleButton.Name = "AddProjectSimpleButton"
        Me.AddProjectSimpleButton.Size = New System.Drawing.Size(39, 30)
        Me.AddProjectSimpleButton.StyleController = Me.LayoutControl2
        Me.AddProjectSimpleButton.TabIndex = 6
        '
        'ProjectsGridControl
        '
        Me.ProjectsGridControl.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProjectsGridControl.Location = New System.Drawing.Point(12, 12)
        Me.ProjectsGridControl.MainView = Me.ProjectsGridView
        Me.ProjectsGridControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProjectsGridControl.Name = "ProjectsGridControl"
        Me.ProjectsGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repositoryItemLookUpEdit1, Me.repositoryItemTextEdit1})
        Me.ProjectsGridControl.Size = New System.Drawing.Size(360, 307)
        Me.ProjectsGridControl.TabIndex = 5
        Me.ProjectsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView})
        '
        'ProjectsGridView
        '
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.RFCGridColumn, Me.FacturakDbGridColumn})
        Me.ProjectsGridView.DetailHeight = 431
        Me.ProjectsGridView.GridControl = Me.ProjectsGridControl
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.NewItemRowText = "Nuevo Proyecto"
        Me.ProjectsGridView.OptionsEditForm.EditFormColumnCount = 1
        Me.ProjectsGridView.OptionsNavigation.EnterMoveNextColumn = True
        Me.ProjectsGridView.OptionsView.ShowGroupPanel = False
        Me.ProjectsGridView.OptionsView.ShowViewCaption = True
        Me.ProjectsGridView.ViewCaption = "Proyectos configurados"
        '
        'RFCGridColumn
        '
        Me.RFCGridColumn.Caption = "RFC Empresa"
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.MinWidth = 23
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.OptionsColumn.AllowEdit = False
        Me.RFCGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCGridColumn.Visible = True
        Me.RFCGridColumn.VisibleIndex = 0
        Me.RFCGridColumn.Width = 87
        '
        'FacturakDbGridColumn
        '
        Me.FacturakDbGridColumn.Caption = "Base de Datos"
        Me.FacturakDbGridColumn.FieldName = "FacturakDb"
        Me.FacturakDbGridColumn.MinWidth = 23
        Me.FacturakDbGridColumn.Name = "FacturakDbGridColumn"
        Me.FacturakDbGridColumn.OptionsColumn.AllowEdit = False
        Me.FacturakDbGridColumn.Visible = True
        Me.FacturakDbGridColumn.VisibleIndex = 1
        Me.FacturakDbGridColumn.Width = 87
        '
        'repositoryItemLookUpEdit1
        '
        Me.repositoryItemLookUpEdit1.AutoHeight = False
        Me.repositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.repositoryItemLookUpEdit1.Name = "repositoryItemLookUpEdit1"
        '
        'repositoryItemTextEdit1
        '
        Me.repositoryItemTextEdit1.AutoHeight = False
        Me.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1"
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem11, Me.LayoutControlItem17, Me.LayoutControlItem18})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(427, 331)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.ProjectsGridControl
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(364, 311)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.AddProjectSimpleButton
        Me.LayoutControlItem17.Location = New System.Drawing.Point(364, 0)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(43, 34)
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem17.TextVisible = False
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.RemoveProjectSimpleButton
        Me.LayoutControlItem18.Location = New System.Drawing.Point(364, 34)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(43, 277)
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem18.TextVisible = False
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.CancelSimpleButton)
        Me.LayoutControl3.Controls.Add(Me.OkSimpleButton)
        Me.LayoutControl3.Controls.Add(Me.IdProjectLookUpEdit)
        Me.LayoutControl3.Controls.Add(Me.RFCTextEdit)
        Me.LayoutControl3.Controls.Add(Me.LabelControl2)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(837, 284, 650, 400))
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(427, 38)
        Me.LayoutControl3.TabIndex = 0
        Me.LayoutControl3.Text = "LayoutControl3"
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.ImageOptions.Image = My.Resources.Resources.Deleted
        Me.CancelSimpleButton.Location = New System.Drawing.Point(205, 86)
        Me.CancelSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(189, 27)
        Me.CancelSimpleButton.StyleController = Me.LayoutControl3
        ToolTipTitleItem1.Text = "Cancelar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Cancela la captura del proyecto."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CancelSimpleButton.SuperTip = SuperToolTip1
        Me.CancelSimpleButton.TabIndex = 8
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'OkSimpleButton
        '
        Me.OkSimpleButton.ImageOptions.Image = My.Resources.Resources.Check
        Me.OkSimpleButton.Location = New System.Drawing.Point(12, 86)
        Me.OkSimpleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OkSimpleButton.Name = "OkSimpleButton"
        Me.OkSimpleButton.Size = New System.Drawing.Size(189, 27)
        Me.OkSimpleButton.StyleController = Me.LayoutControl3
        ToolTipTitleItem3.Text = "Aceptar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Agrega en al lista el proyecto capturado."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.OkSimpleButton.SuperTip = SuperToolTip2
        Me.OkSimpleButton.TabIndex = 7
        Me.OkSimpleButton.Text = "Aceptar"
        '
        'IdProjectLookUpEdit
        '
        Me.IdProjectLookUpEdit.Location = New System.Drawing.Point(92, 34)
        Me.IdProjectLookUpEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.IdProjectLookUpEdit.MenuManager = Me.RibbonControl
        Me.IdProjectLookUpEdit.Name = "IdProjectLookUpEdit"
        Me.IdProjectLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.IdProjectLookUpEdit.Size = New System.Drawing.Size(302, 22)
        Me.IdProjectLookUpEdit.StyleController = Me.LayoutControl3
        ToolTipTitleItem5.Text = "Id Proyecto"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Seleccione el Id del proyecto correspondiente al RFC capturado."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.IdProjectLookUpEdit.SuperTip = SuperToolTip3
        Me.IdProjectLookUpEdit.TabIndex = 6
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(92, 60)
        Me.RFCTextEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RFCTextEdit.MenuManager = Me.RibbonControl
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(302, 22)
        Me.RFCTextEdit.StyleController = Me.LayoutControl3
        ToolTipTitleItem7.Text = "RFC Empresa"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Capture el RFC correspondiente de la empresa."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.RFCTextEdit.SuperTip = SuperToolTip4
        Me.RFCTextEdit.TabIndex = 5
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(126, 18)
        Me.LabelControl2.StyleController = Me.LayoutControl3
        Me.LabelControl2.TabIndex = 4
        Me.LabelControl2.Text = "Captura de datos"
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem13, Me.LayoutControlItem12, Me.LayoutControlItem15, Me.LayoutControlItem16, Me.LayoutControlItem14})
        Me.LayoutControlGroup3.Name = "Root"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(406, 125)
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.LabelControl2
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(386, 22)
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextVisible = False
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.RFCTextEdit
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(386, 26)
        Me.LayoutControlItem12.Text = "RFC Empresa"
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(77, 16)
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.OkSimpleButton
        Me.LayoutControlItem15.Location = New System.Drawing.Point(0, 74)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(193, 31)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = False
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.CancelSimpleButton
        Me.LayoutControlItem16.Location = New System.Drawing.Point(193, 74)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(193, 31)
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextVisible = False
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.IdProjectLookUpEdit
        Me.LayoutControlItem14.Location = New System.Drawing.Point(0, 22)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(386, 26)
        Me.LayoutControlItem14.Text = "Id Proyecto"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(77, 16)
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Ribbon_Save_32x32.png")
        '
        'xFEC140010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 681)
        Me.DescripcionFormulario = "Formulario que permite generar el archivo de configuración para multiempresas"
        Me.FechaCreacionFormulario = New Date(2019, 5, 22, 10, 59, 11, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC140010.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.ShowIcon = False
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC140010"
        Me.ProgramadorAutor = "Ing. Carlos Ramírez"
        Me.ShowInTaskbar = False
        Me.Text = "Configuración Multiempresa"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage2.ResumeLayout(False)
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.IdProjectLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GuardarBarButtonItem As BarButtonItem
    Friend WithEvents RibbonPage1 As RibbonPage
    Friend WithEvents RibbonPageGroup1 As RibbonPageGroup
    Friend WithEvents XtraTabControl1 As XtraTabControl
    Friend WithEvents XtraTabPage2 As XtraTabPage
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LayoutControl2 As LayoutControl
    Friend WithEvents RemoveProjectSimpleButton As SimpleButton
    Friend WithEvents AddProjectSimpleButton As SimpleButton
    Private WithEvents ProjectsGridControl As GridControl
    Friend WithEvents ProjectsGridView As GridView
    Private WithEvents RFCGridColumn As GridColumn
    Private WithEvents FacturakDbGridColumn As GridColumn
    Private WithEvents repositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private WithEvents repositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents LayoutControlGroup2 As LayoutControlGroup
    Friend WithEvents LayoutControlItem11 As LayoutControlItem
    Friend WithEvents LayoutControlItem17 As LayoutControlItem
    Friend WithEvents LayoutControlItem18 As LayoutControlItem
    Friend WithEvents LayoutControl3 As LayoutControl
    Friend WithEvents CancelSimpleButton As SimpleButton
    Friend WithEvents OkSimpleButton As SimpleButton
    Friend WithEvents IdProjectLookUpEdit As LookUpEdit
    Friend WithEvents RFCTextEdit As TextEdit
    Friend WithEvents LabelControl2 As LabelControl
    Friend WithEvents LayoutControlGroup3 As LayoutControlGroup
    Friend WithEvents LayoutControlItem13 As LayoutControlItem
    Friend WithEvents LayoutControlItem12 As LayoutControlItem
    Friend WithEvents LayoutControlItem14 As LayoutControlItem
    Friend WithEvents LayoutControlItem15 As LayoutControlItem
    Friend WithEvents LayoutControlItem16 As LayoutControlItem
    Friend WithEvents LargeImageCollection As ImageCollection
End Class
End Namespace
