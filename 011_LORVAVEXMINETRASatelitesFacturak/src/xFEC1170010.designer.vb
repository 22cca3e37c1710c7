<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEC1170010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1170010))
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.BindingFieldsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.BindingFieldsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TableNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FieldNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BindingFieldNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BindingRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RecargarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DescartarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.FirstRowTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.InputButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.CodeFieldComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.GeneralConfigXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.SearchInImagesCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.EnableValInternaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AdjustMessagesCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportSuppliersXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.MultiCompanyXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingFieldsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingFieldsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.FirstRowTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodeFieldComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.GeneralConfigXtraTabPage.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.SearchInImagesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EnableValInternaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdjustMessagesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportSuppliersXtraTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem, Me.RecargarBarButtonItem, Me.DescartarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(390, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(390, 407)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'BindingFieldsGridControl
        '
        Me.BindingFieldsGridControl.Location = New System.Drawing.Point(12, 84)
        Me.BindingFieldsGridControl.MainView = Me.BindingFieldsGridView
        Me.BindingFieldsGridControl.MenuManager = Me.RibbonControl
        Me.BindingFieldsGridControl.Name = "BindingFieldsGridControl"
        Me.BindingFieldsGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.BindingRepositoryItemComboBox})
        Me.BindingFieldsGridControl.Size = New System.Drawing.Size(748, 297)
        Me.BindingFieldsGridControl.TabIndex = 0
        Me.BindingFieldsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.BindingFieldsGridView})
        '
        'BindingFieldsGridView
        '
        Me.BindingFieldsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.TableNameGridColumn, Me.FieldNameGridColumn, Me.BindingFieldNameGridColumn})
        Me.BindingFieldsGridView.GridControl = Me.BindingFieldsGridControl
        Me.BindingFieldsGridView.Name = "BindingFieldsGridView"
        Me.BindingFieldsGridView.OptionsCustomization.AllowGroup = False
        Me.BindingFieldsGridView.OptionsFind.AlwaysVisible = True
        Me.BindingFieldsGridView.OptionsSelection.CheckBoxSelectorColumnWidth = 50
        Me.BindingFieldsGridView.OptionsView.ShowGroupPanel = False
        Me.BindingFieldsGridView.OptionsView.ShowViewCaption = True
        Me.BindingFieldsGridView.ViewCaption = "..."
        '
        'TableNameGridColumn
        '
        Me.TableNameGridColumn.Caption = "TableName"
        Me.TableNameGridColumn.FieldName = "TableName"
        Me.TableNameGridColumn.Name = "TableNameGridColumn"
        Me.TableNameGridColumn.OptionsColumn.AllowEdit = False
        '
        'FieldNameGridColumn
        '
        Me.FieldNameGridColumn.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.FieldNameGridColumn.AppearanceCell.Options.UseFont = True
        Me.FieldNameGridColumn.Caption = "Campo"
        Me.FieldNameGridColumn.FieldName = "FieldName"
        Me.FieldNameGridColumn.Name = "FieldNameGridColumn"
        Me.FieldNameGridColumn.OptionsColumn.AllowEdit = False
        Me.FieldNameGridColumn.Visible = True
        Me.FieldNameGridColumn.VisibleIndex = 0
        '
        'BindingFieldNameGridColumn
        '
        Me.BindingFieldNameGridColumn.Caption = "Campo Vínculo"
        Me.BindingFieldNameGridColumn.ColumnEdit = Me.BindingRepositoryItemComboBox
        Me.BindingFieldNameGridColumn.FieldName = "BindingFieldName"
        Me.BindingFieldNameGridColumn.Name = "BindingFieldNameGridColumn"
        Me.BindingFieldNameGridColumn.Visible = True
        Me.BindingFieldNameGridColumn.VisibleIndex = 1
        '
        'BindingRepositoryItemComboBox
        '
        Me.BindingRepositoryItemComboBox.AutoHeight = False
        Me.BindingRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.BindingRepositoryItemComboBox.Name = "BindingRepositoryItemComboBox"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.RecargarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.DescartarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        ToolTipTitleItem6.Text = "Guardar"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Guarda la configuración actual en un archivo Xml."
        ToolTipTitleItem7.LeftIndent = 6
        ToolTipTitleItem7.Text = "Soluciones Ejemplo"
        SuperToolTip6.Items.Add(ToolTipTitleItem6)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem7)
        Me.GuardarBarButtonItem.SuperTip = SuperToolTip6
        '
        'RecargarBarButtonItem
        '
        Me.RecargarBarButtonItem.Caption = "Recargar Campos"
        Me.RecargarBarButtonItem.Id = 10
        Me.RecargarBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.RecargarBarButtonItem.Name = "RecargarBarButtonItem"
        Me.RecargarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'DescartarBarButtonItem
        '
        Me.DescartarBarButtonItem.Caption = "Descartar Campos"
        Me.DescartarBarButtonItem.Id = 11
        Me.DescartarBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.DescartarBarButtonItem.Name = "DescartarBarButtonItem"
        Me.DescartarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Ribbon_Save_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Refresh-icon.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "DelIcon24x24.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.BackColor = System.Drawing.SystemColors.Control
        Me.LayoutControl1.Controls.Add(Me.FirstRowTextEdit)
        Me.LayoutControl1.Controls.Add(Me.BindingFieldsGridControl)
        Me.LayoutControl1.Controls.Add(Me.InputButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.CodeFieldComboBoxEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControl1.TabIndex = 2
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'FirstRowTextEdit
        '
        Me.FirstRowTextEdit.EditValue = ""
        Me.FirstRowTextEdit.Location = New System.Drawing.Point(121, 36)
        Me.FirstRowTextEdit.MenuManager = Me.RibbonControl
        Me.FirstRowTextEdit.Name = "FirstRowTextEdit"
        Me.FirstRowTextEdit.Properties.Mask.EditMask = "d"
        Me.FirstRowTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.FirstRowTextEdit.Size = New System.Drawing.Size(639, 20)
        Me.FirstRowTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem8.Text = "Excel primera fila"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Fila donde inicia la tabla en el archivo de Excel, es decir el número de fila don" & _
    "de se encuentran las columnas de la tabla"
        ToolTipTitleItem9.LeftIndent = 6
        ToolTipTitleItem9.Text = "Soluciones Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem8)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem9)
        Me.FirstRowTextEdit.SuperTip = SuperToolTip7
        Me.FirstRowTextEdit.TabIndex = 5
        '
        'InputButtonEdit
        '
        Me.InputButtonEdit.Location = New System.Drawing.Point(121, 12)
        Me.InputButtonEdit.MenuManager = Me.RibbonControl
        Me.InputButtonEdit.Name = "InputButtonEdit"
        Me.InputButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.InputButtonEdit.Size = New System.Drawing.Size(639, 20)
        Me.InputButtonEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem10.Text = "Directorio de entrada"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Directorio donde se buscarán los archivos de Excel que serán importados al catálo" & _
    "go de proveedores."
        ToolTipTitleItem11.LeftIndent = 6
        ToolTipTitleItem11.Text = "Soluciones Ejemplo"
        SuperToolTip8.Items.Add(ToolTipTitleItem10)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem11)
        Me.InputButtonEdit.SuperTip = SuperToolTip8
        Me.InputButtonEdit.TabIndex = 1
        '
        'CodeFieldComboBoxEdit
        '
        Me.CodeFieldComboBoxEdit.Location = New System.Drawing.Point(121, 60)
        Me.CodeFieldComboBoxEdit.MenuManager = Me.RibbonControl
        Me.CodeFieldComboBoxEdit.Name = "CodeFieldComboBoxEdit"
        Me.CodeFieldComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CodeFieldComboBoxEdit.Size = New System.Drawing.Size(639, 20)
        Me.CodeFieldComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem12.Text = "Campo Clave"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Campo que será utilizado como clave para identificar a la compañia." & vbCrLf & _
    "Si este campo esta vacío se usará como campo clave el campo RFC vinculado."
        ToolTipTitleItem13.LeftIndent = 6
        ToolTipTitleItem13.Text = "Soluciones Ejemplo"
        SuperToolTip9.Items.Add(ToolTipTitleItem12)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem13)
        Me.CodeFieldComboBoxEdit.SuperTip = SuperToolTip9
        Me.CodeFieldComboBoxEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem9, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.InputButtonEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem1.Text = "Directorio de entrada:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(106, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.BindingFieldsGridControl
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(752, 301)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.CodeFieldComboBoxEdit
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem9.Text = "Campo Clave:"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(106, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.FirstRowTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem3.Text = "Fila encabezado:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(106, 13)
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.GeneralConfigXtraTabPage
        Me.XtraTabControl1.Size = New System.Drawing.Size(390, 407)
        Me.XtraTabControl1.TabIndex = 4
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.GeneralConfigXtraTabPage, Me.ImportSuppliersXtraTabPage, Me.MultiCompanyXtraTabPage})
        '
        'GeneralConfigXtraTabPage
        '
        Me.GeneralConfigXtraTabPage.Controls.Add(Me.LayoutControl2)
        Me.GeneralConfigXtraTabPage.Name = "GeneralConfigXtraTabPage"
        Me.GeneralConfigXtraTabPage.Size = New System.Drawing.Size(384, 379)
        Me.GeneralConfigXtraTabPage.Text = "General"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.BackColor = System.Drawing.SystemColors.Control
        Me.LayoutControl2.Controls.Add(Me.SearchInImagesCheckEdit)
        Me.LayoutControl2.Controls.Add(Me.EnableValInternaCheckEdit)
        Me.LayoutControl2.Controls.Add(Me.AdjustMessagesCheckEdit)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(384, 379)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'SearchInImagesCheckEdit
        '
        Me.SearchInImagesCheckEdit.Location = New System.Drawing.Point(12, 58)
        Me.SearchInImagesCheckEdit.MenuManager = Me.RibbonControl
        Me.SearchInImagesCheckEdit.Name = "SearchInImagesCheckEdit"
        Me.SearchInImagesCheckEdit.Properties.Caption = "Buscar orden de compra en imágenes del PDF"
        Me.SearchInImagesCheckEdit.Size = New System.Drawing.Size(360, 19)
        Me.SearchInImagesCheckEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem14.Text = "Buscar orden de compra en imágenes del PDF"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Si se activa esta opción al validar las reglas de negocio buscará en las imagenes" & _
    " contenidas en los PDF's"
        ToolTipTitleItem15.LeftIndent = 6
        ToolTipTitleItem15.Text = "Soluciones Ejemplo"
        SuperToolTip10.Items.Add(ToolTipTitleItem14)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem15)
        Me.SearchInImagesCheckEdit.SuperTip = SuperToolTip10
        Me.SearchInImagesCheckEdit.TabIndex = 6
        '
        'EnableValInternaCheckEdit
        '
        Me.EnableValInternaCheckEdit.Location = New System.Drawing.Point(12, 12)
        Me.EnableValInternaCheckEdit.MenuManager = Me.RibbonControl
        Me.EnableValInternaCheckEdit.Name = "EnableValInternaCheckEdit"
        Me.EnableValInternaCheckEdit.Properties.Caption = "Habilitar Reglas de Negocio"
        Me.EnableValInternaCheckEdit.Size = New System.Drawing.Size(360, 19)
        Me.EnableValInternaCheckEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem16.Text = "Habilitar Reglas de Negocio"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Si se activa esta opción, se aplicarán las reglas de negocio de orden de compra " & _
    "de Cadena Ejemplo."
        ToolTipTitleItem17.LeftIndent = 6
        ToolTipTitleItem17.Text = "Soluciones Ejemplo"
        SuperToolTip11.Items.Add(ToolTipTitleItem16)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem17)
        Me.EnableValInternaCheckEdit.SuperTip = SuperToolTip11
        Me.EnableValInternaCheckEdit.TabIndex = 5
        '
        'AdjustMessagesCheckEdit
        '
        Me.AdjustMessagesCheckEdit.Location = New System.Drawing.Point(12, 35)
        Me.AdjustMessagesCheckEdit.MenuManager = Me.RibbonControl
        Me.AdjustMessagesCheckEdit.Name = "AdjustMessagesCheckEdit"
        Me.AdjustMessagesCheckEdit.Properties.Caption = "Ajustar Respuesta a Proveedores"
        Me.AdjustMessagesCheckEdit.Size = New System.Drawing.Size(360, 19)
        Me.AdjustMessagesCheckEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem18.Text = "Ajustar Respuesta a Proveedor"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Cambia los mensajes default de respuesta a proveedores por mensajes personalizado" & _
    "s de Cadena Ejemplo, esta configuración se aplica automáticamente si están habilitadas las r" & _
    "eglas de negocio."
        ToolTipTitleItem19.LeftIndent = 6
        ToolTipTitleItem19.Text = "Soluciones Ejemplo"
        SuperToolTip12.Items.Add(ToolTipTitleItem18)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem19)
        Me.AdjustMessagesCheckEdit.SuperTip = SuperToolTip12
        Me.AdjustMessagesCheckEdit.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem4, Me.EmptySpaceItem1, Me.LayoutControlItem5, Me.LayoutControlItem6})
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(384, 379)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.AdjustMessagesCheckEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 23)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(364, 23)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 69)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(364, 290)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.EnableValInternaCheckEdit
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(364, 23)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.SearchInImagesCheckEdit
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 46)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(364, 23)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'ImportSuppliersXtraTabPage
        '
        Me.ImportSuppliersXtraTabPage.Controls.Add(Me.LayoutControl1)
        Me.ImportSuppliersXtraTabPage.Name = "ImportSuppliersXtraTabPage"
        Me.ImportSuppliersXtraTabPage.Size = New System.Drawing.Size(772, 393)
        Me.ImportSuppliersXtraTabPage.Text = "Importación de proveedores"
        '
        'MultiCompanyXtraTabPage
        '
        Me.MultiCompanyXtraTabPage.Name = "MultiCompanyXtraTabPage"
        Me.MultiCompanyXtraTabPage.Size = New System.Drawing.Size(772, 393)
        Me.MultiCompanyXtraTabPage.Text = "Empresas"
        '
        'xFEC1170010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 568)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC1170010"
        Me.ShowIcon = False
        Me.Text = "CONFIGURACIÓN"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingFieldsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingFieldsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.FirstRowTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodeFieldComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.GeneralConfigXtraTabPage.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.SearchInImagesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EnableValInternaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdjustMessagesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportSuppliersXtraTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BindingFieldsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents BindingFieldsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents TableNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FieldNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BindingFieldNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RecargarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DescartarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BindingRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents InputButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents MultiCompanyXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ImportSuppliersXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CodeFieldComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents FirstRowTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GeneralConfigXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EnableValInternaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AdjustMessagesCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SearchInImagesCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem

End Class
