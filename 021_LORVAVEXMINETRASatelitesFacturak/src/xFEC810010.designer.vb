<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC810010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC810010))
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.InicioWelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.InicioTextBox = New System.Windows.Forms.TextBox()
        Me.Paso1WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.TipoCambioLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.ClientesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ClientesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NombreGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ChekRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.SucursalLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.SerieLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.Paso2WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.PreviewGridControl = New DevExpress.XtraGrid.GridControl()
        Me.PreviewGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.InicioWelcomeWizardPage.SuspendLayout()
        Me.Paso1WizardPage.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.TipoCambioLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChekRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SucursalLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SerieLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Paso2WizardPage.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.PreviewGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        resources.ApplyResources(Me.RibbonControl, "RibbonControl")
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl1)
        resources.ApplyResources(Me.ClientPanel, "ClientPanel")
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'WizardControl1
        '
        Me.WizardControl1.Controls.Add(Me.InicioWelcomeWizardPage)
        Me.WizardControl1.Controls.Add(Me.Paso1WizardPage)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Controls.Add(Me.Paso2WizardPage)
        resources.ApplyResources(Me.WizardControl1, "WizardControl1")
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.InicioWelcomeWizardPage, Me.Paso1WizardPage, Me.Paso2WizardPage, Me.CompletionWizardPage1})
        '
        'InicioWelcomeWizardPage
        '
        Me.InicioWelcomeWizardPage.Controls.Add(Me.InicioTextBox)
        resources.ApplyResources(Me.InicioWelcomeWizardPage, "InicioWelcomeWizardPage")
        Me.InicioWelcomeWizardPage.Name = "InicioWelcomeWizardPage"
        '
        'InicioTextBox
        '
        Me.InicioTextBox.BackColor = System.Drawing.Color.White
        Me.InicioTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.InicioTextBox, "InicioTextBox")
        Me.InicioTextBox.Name = "InicioTextBox"
        Me.InicioTextBox.ReadOnly = True
        '
        'Paso1WizardPage
        '
        Me.Paso1WizardPage.Controls.Add(Me.GroupControl1)
        resources.ApplyResources(Me.Paso1WizardPage, "Paso1WizardPage")
        Me.Paso1WizardPage.Name = "Paso1WizardPage"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.LayoutControl1)
        resources.ApplyResources(Me.GroupControl1, "GroupControl1")
        Me.GroupControl1.Name = "GroupControl1"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.TipoCambioLookUpEdit)
        Me.LayoutControl1.Controls.Add(Me.ClientesGridControl)
        Me.LayoutControl1.Controls.Add(Me.SucursalLookUpEdit)
        Me.LayoutControl1.Controls.Add(Me.SerieLookUpEdit)
        resources.ApplyResources(Me.LayoutControl1, "LayoutControl1")
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        '
        'TipoCambioLookUpEdit
        '
        resources.ApplyResources(Me.TipoCambioLookUpEdit, "TipoCambioLookUpEdit")
        Me.TipoCambioLookUpEdit.MenuManager = Me.RibbonControl
        Me.TipoCambioLookUpEdit.Name = "TipoCambioLookUpEdit"
        Me.TipoCambioLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("TipoCambioLookUpEdit.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.TipoCambioLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("TipoCambioLookUpEdit.Properties.Columns"), resources.GetString("TipoCambioLookUpEdit.Properties.Columns1")), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("TipoCambioLookUpEdit.Properties.Columns2"), resources.GetString("TipoCambioLookUpEdit.Properties.Columns3"))})
        Me.TipoCambioLookUpEdit.Properties.NullText = resources.GetString("TipoCambioLookUpEdit.Properties.NullText")
        Me.TipoCambioLookUpEdit.StyleController = Me.LayoutControl1
        '
        'ClientesGridControl
        '
        resources.ApplyResources(Me.ClientesGridControl, "ClientesGridControl")
        Me.ClientesGridControl.MainView = Me.ClientesGridView
        Me.ClientesGridControl.MenuManager = Me.RibbonControl
        Me.ClientesGridControl.Name = "ClientesGridControl"
        Me.ClientesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ChekRepositoryItemCheckEdit})
        Me.ClientesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ClientesGridView})
        '
        'ClientesGridView
        '
        Me.ClientesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.RFCGridColumn, Me.NombreGridColumn})
        Me.ClientesGridView.GridControl = Me.ClientesGridControl
        Me.ClientesGridView.Name = "ClientesGridView"
        Me.ClientesGridView.OptionsView.ShowGroupPanel = False
        '
        'IdGridColumn
        '
        resources.ApplyResources(Me.IdGridColumn, "IdGridColumn")
        Me.IdGridColumn.FieldName = "id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        '
        'RFCGridColumn
        '
        resources.ApplyResources(Me.RFCGridColumn, "RFCGridColumn")
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.OptionsColumn.AllowEdit = False
        Me.RFCGridColumn.OptionsColumn.ReadOnly = True
        '
        'NombreGridColumn
        '
        resources.ApplyResources(Me.NombreGridColumn, "NombreGridColumn")
        Me.NombreGridColumn.FieldName = "Name"
        Me.NombreGridColumn.Name = "NombreGridColumn"
        Me.NombreGridColumn.OptionsColumn.AllowEdit = False
        Me.NombreGridColumn.OptionsColumn.ReadOnly = True
        '
        'ChekRepositoryItemCheckEdit
        '
        resources.ApplyResources(Me.ChekRepositoryItemCheckEdit, "ChekRepositoryItemCheckEdit")
        Me.ChekRepositoryItemCheckEdit.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.ChekRepositoryItemCheckEdit.Name = "ChekRepositoryItemCheckEdit"
        '
        'SucursalLookUpEdit
        '
        resources.ApplyResources(Me.SucursalLookUpEdit, "SucursalLookUpEdit")
        Me.SucursalLookUpEdit.MenuManager = Me.RibbonControl
        Me.SucursalLookUpEdit.Name = "SucursalLookUpEdit"
        Me.SucursalLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SucursalLookUpEdit.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.SucursalLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("SucursalLookUpEdit.Properties.Columns"), resources.GetString("SucursalLookUpEdit.Properties.Columns1")), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("SucursalLookUpEdit.Properties.Columns2"), resources.GetString("SucursalLookUpEdit.Properties.Columns3"))})
        Me.SucursalLookUpEdit.Properties.NullText = resources.GetString("SucursalLookUpEdit.Properties.NullText")
        Me.SucursalLookUpEdit.StyleController = Me.LayoutControl1
        '
        'SerieLookUpEdit
        '
        resources.ApplyResources(Me.SerieLookUpEdit, "SerieLookUpEdit")
        Me.SerieLookUpEdit.MenuManager = Me.RibbonControl
        Me.SerieLookUpEdit.Name = "SerieLookUpEdit"
        Me.SerieLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SerieLookUpEdit.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.SerieLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("SerieLookUpEdit.Properties.Columns"), resources.GetString("SerieLookUpEdit.Properties.Columns1")), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("SerieLookUpEdit.Properties.Columns2"), resources.GetString("SerieLookUpEdit.Properties.Columns3"))})
        Me.SerieLookUpEdit.Properties.NullText = resources.GetString("SerieLookUpEdit.Properties.NullText")
        Me.SerieLookUpEdit.StyleController = Me.LayoutControl1
        '
        'LayoutControlGroup1
        '
        resources.ApplyResources(Me.LayoutControlGroup1, "LayoutControlGroup1")
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem, Me.EmptySpaceItem2, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(746, 331)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem
        '
        Me.LayoutControlItem.AppearanceItemCaption.Font = CType(resources.GetObject("LayoutControlItem.AppearanceItemCaption.Font"), System.Drawing.Font)
        Me.LayoutControlItem.AppearanceItemCaption.ForeColor = CType(resources.GetObject("LayoutControlItem.AppearanceItemCaption.ForeColor"), System.Drawing.Color)
        Me.LayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem.Control = Me.SerieLookUpEdit
        resources.ApplyResources(Me.LayoutControlItem, "LayoutControlItem")
        Me.LayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem.Name = "LayoutControlItem"
        Me.LayoutControlItem.Size = New System.Drawing.Size(242, 24)
        Me.LayoutControlItem.TextSize = New System.Drawing.Size(75, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        resources.ApplyResources(Me.EmptySpaceItem2, "EmptySpaceItem2")
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 48)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(726, 13)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = CType(resources.GetObject("LayoutControlItem2.AppearanceItemCaption.Font"), System.Drawing.Font)
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = CType(resources.GetObject("LayoutControlItem2.AppearanceItemCaption.ForeColor"), System.Drawing.Color)
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.ClientesGridControl
        resources.ApplyResources(Me.LayoutControlItem2, "LayoutControlItem2")
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 61)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(726, 250)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(75, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = CType(resources.GetObject("LayoutControlItem3.AppearanceItemCaption.Font"), System.Drawing.Font)
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = CType(resources.GetObject("LayoutControlItem3.AppearanceItemCaption.ForeColor"), System.Drawing.Color)
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.TipoCambioLookUpEdit
        resources.ApplyResources(Me.LayoutControlItem3, "LayoutControlItem3")
        Me.LayoutControlItem3.Location = New System.Drawing.Point(242, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(484, 24)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(75, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = CType(resources.GetObject("LayoutControlItem1.AppearanceItemCaption.Font"), System.Drawing.Font)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = CType(resources.GetObject("LayoutControlItem1.AppearanceItemCaption.ForeColor"), System.Drawing.Color)
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.SucursalLookUpEdit
        resources.ApplyResources(Me.LayoutControlItem1, "LayoutControlItem1")
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(726, 24)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(75, 13)
        '
        'CompletionWizardPage1
        '
        resources.ApplyResources(Me.CompletionWizardPage1, "CompletionWizardPage1")
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        '
        'Paso2WizardPage
        '
        Me.Paso2WizardPage.Controls.Add(Me.GroupControl3)
        resources.ApplyResources(Me.Paso2WizardPage, "Paso2WizardPage")
        Me.Paso2WizardPage.Name = "Paso2WizardPage"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.PreviewGridControl)
        resources.ApplyResources(Me.GroupControl3, "GroupControl3")
        Me.GroupControl3.Name = "GroupControl3"
        '
        'PreviewGridControl
        '
        resources.ApplyResources(Me.PreviewGridControl, "PreviewGridControl")
        Me.PreviewGridControl.MainView = Me.PreviewGridView
        Me.PreviewGridControl.Name = "PreviewGridControl"
        Me.PreviewGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.PreviewGridView})
        '
        'PreviewGridView
        '
        Me.PreviewGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnFolio})
        Me.PreviewGridView.GridControl = Me.PreviewGridControl
        Me.PreviewGridView.Name = "PreviewGridView"
        Me.PreviewGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnRfc
        '
        resources.ApplyResources(Me.GridColumnRfc, "GridColumnRfc")
        Me.GridColumnRfc.FieldName = "Rfc"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        '
        'GridColumnRazonSocial
        '
        resources.ApplyResources(Me.GridColumnRazonSocial, "GridColumnRazonSocial")
        Me.GridColumnRazonSocial.FieldName = "Name"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        '
        'GridColumnIva
        '
        resources.ApplyResources(Me.GridColumnIva, "GridColumnIva")
        Me.GridColumnIva.DisplayFormat.FormatString = "##,###,##0.00"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnIva.FieldName = "Iva"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        '
        'GridColumnTotal
        '
        resources.ApplyResources(Me.GridColumnTotal, "GridColumnTotal")
        Me.GridColumnTotal.DisplayFormat.FormatString = "##,###,##0.00"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        '
        'GridColumnFolio
        '
        resources.ApplyResources(Me.GridColumnFolio, "GridColumnFolio")
        Me.GridColumnFolio.FieldName = "Folio"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        '
        'xFEC810010
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "xFEC810010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.InicioWelcomeWizardPage.ResumeLayout(False)
        Me.InicioWelcomeWizardPage.PerformLayout()
        Me.Paso1WizardPage.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.TipoCambioLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChekRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SucursalLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SerieLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Paso2WizardPage.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.PreviewGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents InicioWelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents Paso1WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents Paso2WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SerieLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SucursalLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ClientesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ClientesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ChekRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents TipoCambioLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NombreGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents InicioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PreviewGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PreviewGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
End Class
