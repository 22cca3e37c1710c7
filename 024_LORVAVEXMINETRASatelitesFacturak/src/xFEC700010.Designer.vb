<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC700010
    Inherits DevExpress.XtraEditors.XtraForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC700010))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbtnNuevo = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.EditBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnBorrar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemAyuda = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.BarLargeButtonItemSalida = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.NewRuleGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.CreateTemplateSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.lupePlantilla = New DevExpress.XtraEditors.LookUpEdit()
        Me.btnGuardar = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.FieldsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.FieldsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnField = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.spinCopias = New DevExpress.XtraEditors.SpinEdit()
        Me.cmbPrinterList = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtNombre = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SplitterControl2 = New DevExpress.XtraEditors.SplitterControl()
        Me.lstFields = New DevExpress.XtraEditors.ListBoxControl()
        Me.HorizontalSplitterControl = New DevExpress.XtraEditors.SplitterControl()
        Me.PrintRulesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.PrintRulesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRuleName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SplitterControl1 = New DevExpress.XtraEditors.SplitterControl()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewRuleGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NewRuleGroupControl.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.lupePlantilla.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinCopias.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbPrinterList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNombre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnNuevo, Me.bbtnBorrar, Me.EditBarLargeButtonItem, Me.BarLargeButtonItemAyuda, Me.BarLargeButtonItemSalida})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MaxItemId = 5
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar1
        '
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnNuevo), New DevExpress.XtraBars.LinkPersistInfo(Me.EditBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnBorrar), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemAyuda), New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemSalida)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Tools"
        '
        'bbtnNuevo
        '
        Me.bbtnNuevo.Caption = "Nuevo"
        Me.bbtnNuevo.Id = 1
        Me.bbtnNuevo.LargeImageIndex = 0
        Me.bbtnNuevo.Name = "bbtnNuevo"
        '
        'EditBarLargeButtonItem
        '
        Me.EditBarLargeButtonItem.Caption = "Editar"
        Me.EditBarLargeButtonItem.Id = 2
        Me.EditBarLargeButtonItem.LargeImageIndex = 2
        Me.EditBarLargeButtonItem.Name = "EditBarLargeButtonItem"
        '
        'bbtnBorrar
        '
        Me.bbtnBorrar.Caption = "Eliminar"
        Me.bbtnBorrar.Id = 1
        Me.bbtnBorrar.LargeImageIndex = 1
        Me.bbtnBorrar.Name = "bbtnBorrar"
        '
        'BarLargeButtonItemAyuda
        '
        Me.BarLargeButtonItemAyuda.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemAyuda.Caption = "Ayuda"
        Me.BarLargeButtonItemAyuda.Id = 3
        Me.BarLargeButtonItemAyuda.LargeImageIndex = 4
        Me.BarLargeButtonItemAyuda.Name = "BarLargeButtonItemAyuda"
        Me.BarLargeButtonItemAyuda.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarLargeButtonItemSalida
        '
        Me.BarLargeButtonItemSalida.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.BarLargeButtonItemSalida.Caption = "Salir"
        Me.BarLargeButtonItemSalida.Id = 4
        Me.BarLargeButtonItemSalida.LargeImageIndex = 3
        Me.BarLargeButtonItemSalida.Name = "BarLargeButtonItemSalida"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(737, 63)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 468)
        Me.barDockControlBottom.Size = New System.Drawing.Size(737, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 63)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 405)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(737, 63)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 405)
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
        '
        'NewRuleGroupControl
        '
        Me.NewRuleGroupControl.Controls.Add(Me.LayoutControl1)
        Me.NewRuleGroupControl.Controls.Add(Me.SplitterControl2)
        Me.NewRuleGroupControl.Controls.Add(Me.lstFields)
        Me.NewRuleGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewRuleGroupControl.Location = New System.Drawing.Point(0, 63)
        Me.NewRuleGroupControl.Name = "NewRuleGroupControl"
        Me.NewRuleGroupControl.Size = New System.Drawing.Size(737, 245)
        Me.NewRuleGroupControl.TabIndex = 4
        Me.NewRuleGroupControl.Text = "Nuevo Filtro"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.CreateTemplateSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.lupePlantilla)
        Me.LayoutControl1.Controls.Add(Me.btnGuardar)
        Me.LayoutControl1.Controls.Add(Me.btnCancelar)
        Me.LayoutControl1.Controls.Add(Me.FieldsGridControl)
        Me.LayoutControl1.Controls.Add(Me.spinCopias)
        Me.LayoutControl1.Controls.Add(Me.cmbPrinterList)
        Me.LayoutControl1.Controls.Add(Me.txtNombre)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(162, 26)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(573, 217)
        Me.LayoutControl1.TabIndex = 2
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'CreateTemplateSimpleButton
        '
        Me.CreateTemplateSimpleButton.Location = New System.Drawing.Point(335, 36)
        Me.CreateTemplateSimpleButton.Name = "CreateTemplateSimpleButton"
        Me.CreateTemplateSimpleButton.Size = New System.Drawing.Size(75, 22)
        Me.CreateTemplateSimpleButton.StyleController = Me.LayoutControl1
        Me.CreateTemplateSimpleButton.TabIndex = 12
        Me.CreateTemplateSimpleButton.Text = "Crear"
        '
        'lupePlantilla
        '
        Me.lupePlantilla.Location = New System.Drawing.Point(93, 36)
        Me.lupePlantilla.MenuManager = Me.BarManager1
        Me.lupePlantilla.Name = "lupePlantilla"
        Me.lupePlantilla.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.lupePlantilla.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("TemplateName", "Plantilla")})
        Me.lupePlantilla.Size = New System.Drawing.Size(238, 20)
        Me.lupePlantilla.StyleController = Me.LayoutControl1
        Me.lupePlantilla.TabIndex = 11
        '
        'btnGuardar
        '
        Me.btnGuardar.Image = CType(resources.GetObject("btnGuardar.Image"), System.Drawing.Image)
        Me.btnGuardar.Location = New System.Drawing.Point(424, 183)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(65, 22)
        Me.btnGuardar.StyleController = Me.LayoutControl1
        Me.btnGuardar.TabIndex = 10
        Me.btnGuardar.Text = "Guardar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.Location = New System.Drawing.Point(493, 183)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(68, 22)
        Me.btnCancelar.StyleController = Me.LayoutControl1
        Me.btnCancelar.TabIndex = 9
        Me.btnCancelar.Text = "Cancelar"
        '
        'FieldsGridControl
        '
        Me.FieldsGridControl.Location = New System.Drawing.Point(12, 86)
        Me.FieldsGridControl.MainView = Me.FieldsGridView
        Me.FieldsGridControl.MenuManager = Me.BarManager1
        Me.FieldsGridControl.Name = "FieldsGridControl"
        Me.FieldsGridControl.Size = New System.Drawing.Size(549, 71)
        Me.FieldsGridControl.TabIndex = 8
        Me.FieldsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.FieldsGridView})
        '
        'FieldsGridView
        '
        Me.FieldsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnField, Me.GridColumnValue})
        Me.FieldsGridView.GridControl = Me.FieldsGridControl
        Me.FieldsGridView.Name = "FieldsGridView"
        Me.FieldsGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.FieldsGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "ID"
        Me.GridColumnId.Name = "GridColumnId"
        '
        'GridColumnField
        '
        Me.GridColumnField.Caption = "Campo"
        Me.GridColumnField.FieldName = "RuleFieldName"
        Me.GridColumnField.Name = "GridColumnField"
        Me.GridColumnField.OptionsColumn.AllowEdit = False
        Me.GridColumnField.OptionsColumn.ReadOnly = True
        Me.GridColumnField.Visible = True
        Me.GridColumnField.VisibleIndex = 0
        '
        'GridColumnValue
        '
        Me.GridColumnValue.Caption = "Valor"
        Me.GridColumnValue.FieldName = "RuleFieldValue"
        Me.GridColumnValue.Name = "GridColumnValue"
        Me.GridColumnValue.Visible = True
        Me.GridColumnValue.VisibleIndex = 1
        '
        'spinCopias
        '
        Me.spinCopias.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spinCopias.Location = New System.Drawing.Point(495, 36)
        Me.spinCopias.MenuManager = Me.BarManager1
        Me.spinCopias.Name = "spinCopias"
        Me.spinCopias.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spinCopias.Properties.DisplayFormat.FormatString = "##"
        Me.spinCopias.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spinCopias.Properties.EditFormat.FormatString = "##"
        Me.spinCopias.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spinCopias.Properties.IsFloatValue = False
        Me.spinCopias.Properties.Mask.EditMask = "##"
        Me.spinCopias.Properties.MaxLength = 2
        Me.spinCopias.Properties.MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.spinCopias.Properties.NullText = "1"
        Me.spinCopias.Size = New System.Drawing.Size(66, 20)
        Me.spinCopias.StyleController = Me.LayoutControl1
        Me.spinCopias.TabIndex = 7
        '
        'cmbPrinterList
        '
        Me.cmbPrinterList.Location = New System.Drawing.Point(93, 62)
        Me.cmbPrinterList.MenuManager = Me.BarManager1
        Me.cmbPrinterList.Name = "cmbPrinterList"
        Me.cmbPrinterList.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbPrinterList.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbPrinterList.Size = New System.Drawing.Size(318, 20)
        Me.cmbPrinterList.StyleController = Me.LayoutControl1
        Me.cmbPrinterList.TabIndex = 6
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(93, 12)
        Me.txtNombre.MenuManager = Me.BarManager1
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(468, 20)
        Me.txtNombre.StyleController = Me.LayoutControl1
        Me.txtNombre.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem2, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.EmptySpaceItem3, Me.EmptySpaceItem4, Me.LayoutControlItem2, Me.LayoutControlItem8})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(573, 217)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.txtNombre
        Me.LayoutControlItem1.CustomizationFormText = "Nombre [Filtro] :"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(553, 24)
        Me.LayoutControlItem1.Text = "Nombre [Filtro] :"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(79, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.cmbPrinterList
        Me.LayoutControlItem3.CustomizationFormText = "Impresora :"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 50)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(403, 24)
        Me.LayoutControlItem3.Text = "Impresora :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(79, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.spinCopias
        Me.LayoutControlItem4.CustomizationFormText = "Copias :"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(402, 24)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(151, 26)
        Me.LayoutControlItem4.Text = "Copias :"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(79, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(403, 50)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(150, 24)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.FieldsGridControl
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 74)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(553, 75)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.btnCancelar
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(481, 171)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(72, 26)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.btnGuardar
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(412, 171)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(69, 26)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 149)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(553, 22)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 171)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(412, 26)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.lupePlantilla
        Me.LayoutControlItem2.CustomizationFormText = "Plantilla :"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(323, 26)
        Me.LayoutControlItem2.Text = "Plantilla :"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(79, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.CreateTemplateSimpleButton
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(323, 24)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(79, 26)
        Me.LayoutControlItem8.Text = "LayoutControlItem8"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextToControlDistance = 0
        Me.LayoutControlItem8.TextVisible = False
        '
        'SplitterControl2
        '
        Me.SplitterControl2.Location = New System.Drawing.Point(157, 26)
        Me.SplitterControl2.Name = "SplitterControl2"
        Me.SplitterControl2.Size = New System.Drawing.Size(5, 217)
        Me.SplitterControl2.TabIndex = 1
        Me.SplitterControl2.TabStop = False
        '
        'lstFields
        '
        Me.lstFields.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstFields.Location = New System.Drawing.Point(2, 26)
        Me.lstFields.LookAndFeel.SkinName = "DevExpress Style"
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(155, 217)
        Me.lstFields.TabIndex = 0
        '
        'HorizontalSplitterControl
        '
        Me.HorizontalSplitterControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.HorizontalSplitterControl.Location = New System.Drawing.Point(0, 308)
        Me.HorizontalSplitterControl.Name = "HorizontalSplitterControl"
        Me.HorizontalSplitterControl.Size = New System.Drawing.Size(737, 5)
        Me.HorizontalSplitterControl.TabIndex = 5
        Me.HorizontalSplitterControl.TabStop = False
        '
        'PrintRulesGridControl
        '
        Me.PrintRulesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintRulesGridControl.Location = New System.Drawing.Point(0, 313)
        Me.PrintRulesGridControl.MainView = Me.PrintRulesGridView
        Me.PrintRulesGridControl.MenuManager = Me.BarManager1
        Me.PrintRulesGridControl.Name = "PrintRulesGridControl"
        Me.PrintRulesGridControl.Size = New System.Drawing.Size(737, 155)
        Me.PrintRulesGridControl.TabIndex = 6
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
        Me.GridColumnId1.Visible = True
        Me.GridColumnId1.VisibleIndex = 0
        '
        'GridColumnRuleName
        '
        Me.GridColumnRuleName.Caption = "Nombre [Regla]"
        Me.GridColumnRuleName.FieldName = "RuleName"
        Me.GridColumnRuleName.Name = "GridColumnRuleName"
        Me.GridColumnRuleName.Visible = True
        Me.GridColumnRuleName.VisibleIndex = 1
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'SplitterControl1
        '
        Me.SplitterControl1.Location = New System.Drawing.Point(0, 313)
        Me.SplitterControl1.Name = "SplitterControl1"
        Me.SplitterControl1.Size = New System.Drawing.Size(5, 155)
        Me.SplitterControl1.TabIndex = 11
        Me.SplitterControl1.TabStop = False
        '
        'xFEC700010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 497)
        Me.Controls.Add(Me.SplitterControl1)
        Me.Controls.Add(Me.PrintRulesGridControl)
        Me.Controls.Add(Me.HorizontalSplitterControl)
        Me.Controls.Add(Me.NewRuleGroupControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC700010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filtros de impresion"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewRuleGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NewRuleGroupControl.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.lupePlantilla.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinCopias.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbPrinterList.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNombre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents HorizontalSplitterControl As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents NewRuleGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PrintRulesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PrintRulesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lstFields As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents SplitterControl2 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents bbtnNuevo As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnBorrar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents txtNombre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents spinCopias As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmbPrinterList As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents FieldsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents FieldsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnField As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnGuardar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents lupePlantilla As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridColumnId1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRuleName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CreateTemplateSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EditBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItemAyuda As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarLargeButtonItemSalida As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SplitterControl1 As DevExpress.XtraEditors.SplitterControl
End Class
