<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CTRL_MultiCompany
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CTRL_MultiCompany))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.DeleteGroupSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.NewGroupSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ProjectGroupsComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CodeTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RemoveProjectSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OkSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AddProjectSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.IdProjectLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.ProjectsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.CodeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IdProjectGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.repositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SplitterItem1 = New DevExpress.XtraLayout.SplitterItem()
        Me.ProjectsLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ProjectsLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProjectsButtonsLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.DeleteProjectLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.AddProjectLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DataCaptureLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.AgrupacionesLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.GroupCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectGroupsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdProjectLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitterItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsButtonsLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DeleteProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataCaptureLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AgrupacionesLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutControl2
        '
        Me.LayoutControl2.BackColor = System.Drawing.SystemColors.Control
        Me.LayoutControl2.Controls.Add(Me.DeleteGroupSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.NewGroupSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.GroupCheckEdit)
        Me.LayoutControl2.Controls.Add(Me.ProjectGroupsComboBoxEdit)
        Me.LayoutControl2.Controls.Add(Me.CodeTextEdit)
        Me.LayoutControl2.Controls.Add(Me.CancelSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.RemoveProjectSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.OkSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.AddProjectSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.IdProjectLookUpEdit)
        Me.LayoutControl2.Controls.Add(Me.ProjectsGridControl)
        Me.LayoutControl2.Controls.Add(Me.RFCTextEdit)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControl2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(447, 121, 650, 400)
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(400, 400)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'DeleteGroupSimpleButton
        '
        Me.DeleteGroupSimpleButton.Enabled = False
        Me.DeleteGroupSimpleButton.ImageOptions.Image = CType(resources.GetObject("DeleteGroupSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.DeleteGroupSimpleButton.Location = New System.Drawing.Point(293, 10)
        Me.DeleteGroupSimpleButton.Name = "DeleteGroupSimpleButton"
        Me.DeleteGroupSimpleButton.Size = New System.Drawing.Size(24, 22)
        Me.DeleteGroupSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem1.Text = "Borrar agrupación"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Borra la agrupación de proyectos seleccionada."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Grupo Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.DeleteGroupSimpleButton.SuperTip = SuperToolTip1
        Me.DeleteGroupSimpleButton.TabIndex = 14
        '
        'NewGroupSimpleButton
        '
        Me.NewGroupSimpleButton.Enabled = False
        Me.NewGroupSimpleButton.ImageOptions.Image = CType(resources.GetObject("NewGroupSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.NewGroupSimpleButton.Location = New System.Drawing.Point(265, 10)
        Me.NewGroupSimpleButton.Name = "NewGroupSimpleButton"
        Me.NewGroupSimpleButton.Size = New System.Drawing.Size(24, 22)
        Me.NewGroupSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem3.Text = "Nueva agrupación"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Agrega una nueva agrupación de proyectos."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Grupo Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.NewGroupSimpleButton.SuperTip = SuperToolTip2
        Me.NewGroupSimpleButton.TabIndex = 13
        '
        'GroupCheckEdit
        '
        Me.GroupCheckEdit.Location = New System.Drawing.Point(10, 10)
        Me.GroupCheckEdit.Name = "GroupCheckEdit"
        Me.GroupCheckEdit.Properties.Caption = "Agrupación:"
        Me.GroupCheckEdit.Size = New System.Drawing.Size(80, 19)
        Me.GroupCheckEdit.StyleController = Me.LayoutControl2
        Me.GroupCheckEdit.TabIndex = 12
        '
        'ProjectGroupsComboBoxEdit
        '
        Me.ProjectGroupsComboBoxEdit.Enabled = False
        Me.ProjectGroupsComboBoxEdit.Location = New System.Drawing.Point(94, 10)
        Me.ProjectGroupsComboBoxEdit.Name = "ProjectGroupsComboBoxEdit"
        Me.ProjectGroupsComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProjectGroupsComboBoxEdit.Properties.NullValuePrompt = "Nombre de agrupación"
        Me.ProjectGroupsComboBoxEdit.Properties.NullValuePromptShowForEmptyValue = True
        Me.ProjectGroupsComboBoxEdit.Size = New System.Drawing.Size(167, 20)
        Me.ProjectGroupsComboBoxEdit.StyleController = Me.LayoutControl2
        Me.ProjectGroupsComboBoxEdit.TabIndex = 11
        '
        'CodeTextEdit
        '
        Me.CodeTextEdit.Location = New System.Drawing.Point(84, 293)
        Me.CodeTextEdit.Name = "CodeTextEdit"
        Me.CodeTextEdit.Size = New System.Drawing.Size(303, 20)
        Me.CodeTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem5.Text = "Clave"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Clave única para esta configuración de proyecto."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Grupo Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CodeTextEdit.SuperTip = SuperToolTip3
        Me.CodeTextEdit.TabIndex = 6
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.ImageOptions.Image = CType(resources.GetObject("CancelSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.CancelSimpleButton.Location = New System.Drawing.Point(202, 365)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(185, 22)
        Me.CancelSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem7.Text = "Cancelar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Cancela la captura del proyecto."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Grupo Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.CancelSimpleButton.SuperTip = SuperToolTip4
        Me.CancelSimpleButton.TabIndex = 1
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'RemoveProjectSimpleButton
        '
        Me.RemoveProjectSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveProjectSimpleButton.Appearance.ForeColor = System.Drawing.Color.Maroon
        Me.RemoveProjectSimpleButton.Appearance.Options.UseFont = True
        Me.RemoveProjectSimpleButton.Appearance.Options.UseForeColor = True
        Me.RemoveProjectSimpleButton.ImageOptions.Image = CType(resources.GetObject("RemoveProjectSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.RemoveProjectSimpleButton.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.RemoveProjectSimpleButton.Location = New System.Drawing.Point(347, 87)
        Me.RemoveProjectSimpleButton.Name = "RemoveProjectSimpleButton"
        Me.RemoveProjectSimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.RemoveProjectSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem9.Text = "Borrar proyecto"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Borra la configuración de proyecto seleccionada."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Grupo Ejemplo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.RemoveProjectSimpleButton.SuperTip = SuperToolTip5
        Me.RemoveProjectSimpleButton.TabIndex = 4
        '
        'OkSimpleButton
        '
        Me.OkSimpleButton.ImageOptions.Image = CType(resources.GetObject("OkSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.OkSimpleButton.Location = New System.Drawing.Point(13, 365)
        Me.OkSimpleButton.Name = "OkSimpleButton"
        Me.OkSimpleButton.Size = New System.Drawing.Size(185, 22)
        Me.OkSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem11.Text = "Aceptar"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Agrega en al lista el proyecto capturado."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Grupo Ejemplo"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.OkSimpleButton.SuperTip = SuperToolTip6
        Me.OkSimpleButton.TabIndex = 0
        Me.OkSimpleButton.Text = "Aceptar"
        '
        'AddProjectSimpleButton
        '
        Me.AddProjectSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddProjectSimpleButton.Appearance.ForeColor = System.Drawing.Color.RoyalBlue
        Me.AddProjectSimpleButton.Appearance.Options.UseFont = True
        Me.AddProjectSimpleButton.Appearance.Options.UseForeColor = True
        Me.AddProjectSimpleButton.ImageOptions.Image = CType(resources.GetObject("AddProjectSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.AddProjectSimpleButton.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.AddProjectSimpleButton.Location = New System.Drawing.Point(347, 45)
        Me.AddProjectSimpleButton.Name = "AddProjectSimpleButton"
        Me.AddProjectSimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.AddProjectSimpleButton.StyleController = Me.LayoutControl2
        ToolTipTitleItem13.Text = "Nuevo proyecto"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Agrega una nueva configuración de proyecto."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Grupo Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.AddProjectSimpleButton.SuperTip = SuperToolTip7
        Me.AddProjectSimpleButton.TabIndex = 3
        '
        'IdProjectLookUpEdit
        '
        Me.IdProjectLookUpEdit.Location = New System.Drawing.Point(84, 341)
        Me.IdProjectLookUpEdit.Name = "IdProjectLookUpEdit"
        Me.IdProjectLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.IdProjectLookUpEdit.Size = New System.Drawing.Size(303, 20)
        Me.IdProjectLookUpEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem15.Text = "Id Proyecto"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Seleccione el Id del proyecto correspondiente al RFC capturado."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Grupo Ejemplo"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.IdProjectLookUpEdit.SuperTip = SuperToolTip8
        Me.IdProjectLookUpEdit.TabIndex = 8
        '
        'ProjectsGridControl
        '
        Me.ProjectsGridControl.Location = New System.Drawing.Point(10, 42)
        Me.ProjectsGridControl.MainView = Me.ProjectsGridView
        Me.ProjectsGridControl.Name = "ProjectsGridControl"
        Me.ProjectsGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repositoryItemLookUpEdit1, Me.repositoryItemTextEdit1})
        Me.ProjectsGridControl.Size = New System.Drawing.Size(330, 215)
        Me.ProjectsGridControl.TabIndex = 2
        Me.ProjectsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView})
        '
        'ProjectsGridView
        '
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.CodeGridColumn, Me.RFCGridColumn, Me.IdProjectGridColumn})
        Me.ProjectsGridView.GridControl = Me.ProjectsGridControl
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.NewItemRowText = "Nuevo Proyecto"
        Me.ProjectsGridView.OptionsEditForm.EditFormColumnCount = 1
        Me.ProjectsGridView.OptionsNavigation.EnterMoveNextColumn = True
        Me.ProjectsGridView.OptionsSelection.CheckBoxSelectorColumnWidth = 30
        Me.ProjectsGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.ProjectsGridView.OptionsView.ShowGroupPanel = False
        Me.ProjectsGridView.OptionsView.ShowViewCaption = True
        Me.ProjectsGridView.ViewCaption = "Proyectos configurados"
        '
        'CodeGridColumn
        '
        Me.CodeGridColumn.Caption = "Clave"
        Me.CodeGridColumn.FieldName = "Code"
        Me.CodeGridColumn.Name = "CodeGridColumn"
        Me.CodeGridColumn.OptionsColumn.AllowEdit = False
        Me.CodeGridColumn.OptionsColumn.ReadOnly = True
        Me.CodeGridColumn.Visible = True
        Me.CodeGridColumn.VisibleIndex = 0
        '
        'RFCGridColumn
        '
        Me.RFCGridColumn.Caption = "RFC Empresa"
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.OptionsColumn.AllowEdit = False
        Me.RFCGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCGridColumn.Visible = True
        Me.RFCGridColumn.VisibleIndex = 1
        '
        'IdProjectGridColumn
        '
        Me.IdProjectGridColumn.Caption = "Id Proyecto"
        Me.IdProjectGridColumn.FieldName = "ProjectId"
        Me.IdProjectGridColumn.Name = "IdProjectGridColumn"
        Me.IdProjectGridColumn.OptionsColumn.AllowEdit = False
        Me.IdProjectGridColumn.Visible = True
        Me.IdProjectGridColumn.VisibleIndex = 2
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
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(84, 317)
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(303, 20)
        Me.RFCTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem17.Text = "RFC Empresa"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Capture el RFC correspondiente de la empresa."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Grupo Ejemplo"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.RFCTextEdit.SuperTip = SuperToolTip9
        Me.RFCTextEdit.TabIndex = 7
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SplitterItem1, Me.ProjectsLayoutControlGroup, Me.DataCaptureLayoutControlGroup, Me.AgrupacionesLayoutControlGroup})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(400, 400)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'SplitterItem1
        '
        Me.SplitterItem1.AllowHotTrack = True
        Me.SplitterItem1.Inverted = True
        Me.SplitterItem1.IsCollapsed = True
        Me.SplitterItem1.IsCollapsible = DevExpress.Utils.DefaultBoolean.[True]
        Me.SplitterItem1.Location = New System.Drawing.Point(0, 257)
        Me.SplitterItem1.Name = "SplitterItem1"
        Me.SplitterItem1.Size = New System.Drawing.Size(390, 5)
        '
        'ProjectsLayoutControlGroup
        '
        Me.ProjectsLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ProjectsLayoutControlItem, Me.ProjectsButtonsLayoutControlGroup})
        Me.ProjectsLayoutControlGroup.Location = New System.Drawing.Point(0, 32)
        Me.ProjectsLayoutControlGroup.Name = "ProjectsLayoutControlGroup"
        Me.ProjectsLayoutControlGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.ProjectsLayoutControlGroup.Size = New System.Drawing.Size(390, 225)
        Me.ProjectsLayoutControlGroup.Text = "Proyectos"
        Me.ProjectsLayoutControlGroup.TextVisible = False
        '
        'ProjectsLayoutControlItem
        '
        Me.ProjectsLayoutControlItem.Control = Me.ProjectsGridControl
        Me.ProjectsLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ProjectsLayoutControlItem.Name = "ProjectsLayoutControlItem"
        Me.ProjectsLayoutControlItem.Size = New System.Drawing.Size(334, 219)
        Me.ProjectsLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ProjectsLayoutControlItem.TextVisible = False
        '
        'ProjectsButtonsLayoutControlGroup
        '
        Me.ProjectsButtonsLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.DeleteProjectLayoutControlItem, Me.AddProjectLayoutControlItem, Me.EmptySpaceItem1})
        Me.ProjectsButtonsLayoutControlGroup.Location = New System.Drawing.Point(334, 0)
        Me.ProjectsButtonsLayoutControlGroup.Name = "ProjectsButtonsLayoutControlGroup"
        Me.ProjectsButtonsLayoutControlGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.ProjectsButtonsLayoutControlGroup.Size = New System.Drawing.Size(50, 219)
        Me.ProjectsButtonsLayoutControlGroup.TextVisible = False
        '
        'DeleteProjectLayoutControlItem
        '
        Me.DeleteProjectLayoutControlItem.Control = Me.RemoveProjectSimpleButton
        Me.DeleteProjectLayoutControlItem.Location = New System.Drawing.Point(0, 42)
        Me.DeleteProjectLayoutControlItem.MaxSize = New System.Drawing.Size(44, 42)
        Me.DeleteProjectLayoutControlItem.MinSize = New System.Drawing.Size(44, 42)
        Me.DeleteProjectLayoutControlItem.Name = "DeleteProjectLayoutControlItem"
        Me.DeleteProjectLayoutControlItem.Size = New System.Drawing.Size(44, 42)
        Me.DeleteProjectLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.DeleteProjectLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.DeleteProjectLayoutControlItem.TextVisible = False
        '
        'AddProjectLayoutControlItem
        '
        Me.AddProjectLayoutControlItem.Control = Me.AddProjectSimpleButton
        Me.AddProjectLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.AddProjectLayoutControlItem.MaxSize = New System.Drawing.Size(44, 42)
        Me.AddProjectLayoutControlItem.MinSize = New System.Drawing.Size(44, 42)
        Me.AddProjectLayoutControlItem.Name = "AddProjectLayoutControlItem"
        Me.AddProjectLayoutControlItem.Size = New System.Drawing.Size(44, 42)
        Me.AddProjectLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.AddProjectLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.AddProjectLayoutControlItem.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 84)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(44, 129)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'DataCaptureLayoutControlGroup
        '
        Me.DataCaptureLayoutControlGroup.AppearanceGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DataCaptureLayoutControlGroup.AppearanceGroup.Options.UseFont = True
        Me.DataCaptureLayoutControlGroup.AppearanceGroup.Options.UseTextOptions = True
        Me.DataCaptureLayoutControlGroup.AppearanceGroup.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.DataCaptureLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem8, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6})
        Me.DataCaptureLayoutControlGroup.Location = New System.Drawing.Point(0, 262)
        Me.DataCaptureLayoutControlGroup.Name = "DataCaptureLayoutControlGroup"
        Me.DataCaptureLayoutControlGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(3, 3, 3, 3)
        Me.DataCaptureLayoutControlGroup.Size = New System.Drawing.Size(390, 128)
        Me.DataCaptureLayoutControlGroup.Text = "Captura de datos"
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem8.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem8.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem8.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem8.Control = Me.CodeTextEdit
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(378, 24)
        Me.LayoutControlItem8.Text = "Clave:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem3.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem3.Control = Me.RFCTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(378, 24)
        Me.LayoutControlItem3.Text = "RFC Empresa:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem4.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem4.Control = Me.IdProjectLookUpEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(378, 24)
        Me.LayoutControlItem4.Text = "Id Proyecto:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.OkSimpleButton
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(189, 26)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CancelSimpleButton
        Me.LayoutControlItem6.Location = New System.Drawing.Point(189, 72)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(189, 26)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'AgrupacionesLayoutControlGroup
        '
        Me.AgrupacionesLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem7, Me.LayoutControlItem2, Me.LayoutControlItem1, Me.LayoutControlItem9, Me.EmptySpaceItem2})
        Me.AgrupacionesLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.AgrupacionesLayoutControlGroup.Name = "AgrupacionesLayoutControlGroup"
        Me.AgrupacionesLayoutControlGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.AgrupacionesLayoutControlGroup.Size = New System.Drawing.Size(390, 32)
        Me.AgrupacionesLayoutControlGroup.Text = "Agrupaciones de proyectos"
        Me.AgrupacionesLayoutControlGroup.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.DeleteGroupSimpleButton
        Me.LayoutControlItem7.Location = New System.Drawing.Point(283, 0)
        Me.LayoutControlItem7.MaxSize = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem7.MinSize = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem7.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.NewGroupSimpleButton
        Me.LayoutControlItem2.Location = New System.Drawing.Point(255, 0)
        Me.LayoutControlItem2.MaxSize = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(28, 26)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ProjectGroupsComboBoxEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(84, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(171, 26)
        Me.LayoutControlItem1.Text = "Grupo:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.GroupCheckEdit
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(84, 26)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(311, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(73, 26)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'CTRL_MultiCompany
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LayoutControl2)
        Me.Name = "CTRL_MultiCompany"
        Me.Size = New System.Drawing.Size(400, 400)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.GroupCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectGroupsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdProjectLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitterItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsButtonsLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DeleteProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataCaptureLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AgrupacionesLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CodeTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RemoveProjectSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OkSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddProjectSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents IdProjectLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Private WithEvents ProjectsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProjectsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents CodeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents RFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents IdProjectGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents repositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private WithEvents repositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ProjectsLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AddProjectLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DeleteProjectLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SplitterItem1 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectGroupsComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GroupCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectsLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents DataCaptureLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents NewGroupSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectsButtonsLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents DeleteGroupSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AgrupacionesLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup

End Class
